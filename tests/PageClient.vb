Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Net

'Drives the started site as a browser would: opens the page and posts its form back'
Public Class PageClient
    Private Shared ReadOnly Http As New HttpClient()
    Public Shared ReadOnly SiteUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8081/")
    'The site's own connection string, from src/web.config'
    Public Shared ReadOnly ConnectionString As String = XDocument.Load(IO.Path.Combine(AppContext.BaseDirectory, "../../../../src/web.config")).
        Descendants("add").Single(Function(e) e.Attribute("name")?.Value = "EMR").Attribute("connectionString").Value
    Public Url As String
    Public Html As String
    Public Fields As New Dictionary(Of String, String)

    'A patient number of the test's own, so that runs never meet'
    Public Shared Function NewPatient() As String
        Return "T" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    Public Sub New(ByVal patientNo As String, Optional ByVal visitNo As String = "1", Optional ByVal extra As String = "")
        Url = SiteUrl & "Antenatalcourse.aspx?VisitNo=" & visitNo & "&pt_no=" & patientNo & "&DoCode=D1&VisitDate=15/12/2026" & extra
        Take(Http.GetStringAsync(Url).Result)
    End Sub

    Private Sub Take(ByVal response As String)
        Html = response
        Fields.Clear()
        For Each m As Match In Regex.Matches(Html, "<input ([^>]*)>")
            Dim name As String = Attr(m.Value, "name"), type As String = Attr(m.Value, "type")
            If name IsNot Nothing AndAlso type <> "image" AndAlso type <> "submit" AndAlso type <> "button" Then Fields(name) = If(Attr(m.Value, "value"), "")
        Next
        For Each m As Match In Regex.Matches(Html, "<select name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim opt As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not opt.Success Then opt = Regex.Match(m.Groups(2).Value, "<option value=""([^""]*)""")
            Fields(m.Groups(1).Value) = WebUtility.HtmlDecode(opt.Groups(1).Value)
        Next
    End Sub

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    'Sets the field whose name ends in $suffix (or is suffix), e.g. the entry row's txtfooterdate'
    Public Sub SetField(ByVal suffix As String, ByVal value As String)
        Fields(Fields.Keys.Single(Function(k) k = suffix OrElse k.EndsWith("$" & suffix))) = value
    End Sub

    'The value of each field named ...$suffix, in page order'
    Public Function Values(ByVal suffix As String) As List(Of String)
        Return Fields.Where(Function(f) f.Key.EndsWith("$" & suffix)).Select(Function(f) f.Value).ToList()
    End Function

    'Posts the form back: a control's event (btSave) or an image button of the grid (its name)'
    Public Sub Post(Optional ByVal eventTarget As String = "", Optional ByVal imageButton As String = Nothing)
        Dim form As New Dictionary(Of String, String)(Fields)
        form("__EVENTTARGET") = eventTarget
        If imageButton IsNot Nothing Then
            form(imageButton & ".x") = "5"
            form(imageButton & ".y") = "5"
        End If
        Take(Http.PostAsync(Url, New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result)
    End Sub

    'Fills the entry row's dates and clicks its tick'
    Public Sub AddRow(ByVal courseDate As String, ByVal returnVisit As String)
        SetField("txtfooterdate", courseDate)
        SetField("txtFooterReturnVisit", returnVisit)
        Post(imageButton:=Button("imgAdd"))
    End Sub

    'Clicks Save as the browser's script manager does, as a partial postback of the buttons' panel; returns the delta'
    Public Function SavePartial() As String
        Dim form As New Dictionary(Of String, String)(Fields)
        form("__EVENTTARGET") = "btSave"
        form("ScriptManager1") = "updButtons|btSave"
        form("__ASYNCPOST") = "true"
        Dim request As New HttpRequestMessage(HttpMethod.Post, Url) With {.Content = New FormUrlEncodedContent(form)}
        request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        Return Http.SendAsync(request).Result.Content.ReadAsStringAsync().Result
    End Function

    'Asks the page method GetGestAge as the date picker does; returns its answer, Nothing for none'
    Public Shared Function GetGestAge(ByVal patientNo As String, ByVal courseDate As String) As String
        Dim json As String = "{""PatientNo"":""" & patientNo & """,""Coursedate"":""" & courseDate & """}"
        Dim response As String = Http.PostAsync(SiteUrl & "Antenatalcourse.aspx/GetGestAge", New StringContent(json, Text.Encoding.UTF8, "application/json")).Result.Content.ReadAsStringAsync().Result
        Return Text.Json.JsonDocument.Parse(response).RootElement.GetProperty("d").GetString()
    End Function

    'The name of the row's image button (imgEdit, imgDelete) in the n-th grid row, or the entry row's imgAdd'
    Public Function Button(ByVal id As String, Optional ByVal row As Integer = 0) As String
        Return Regex.Matches(Html, "name=""([^""]*\$" & id & ")""").Cast(Of Match)().ElementAt(row).Groups(1).Value
    End Function
End Class
