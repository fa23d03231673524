Imports Xunit
Imports Npgsql

'Opening a visit, hidden columns, Save and the gestational age page method'
Public Class PageTests

    <Fact>
    Public Sub NewVisitOpensWithEmptyGridAndEntryRow()
        ' A new patient opens with no course rows, with the entry row and gestational age column
        ' shown and with no previous course section.
        Dim page As New PageClient(PageClient.NewPatient())
        Assert.Empty(page.Values("hidItemSlno"))
        Assert.Contains("txtfooterdate", page.Html)
        Assert.Contains("txtfootergestageD", page.Html)
        Assert.Contains("thGestAgeD", page.Html)
        Assert.DoesNotContain("Started on", page.Html)
    End Sub

    'Saves visit 1 of a new patient with its antenatal details and one course row'
    Private Shared Function SaveFirstVisit(ByVal patientNo As String) As PageClient
        ' Every caller passes a fresh patient number, so this is always the patient's first visit
        ' and first pregnancy.
        Dim page As New PageClient(patientNo)
        page.SetField("txtGravida", "G2")
        page.SetField("txtlivebirth", "1")
        page.SetField("txtfooterBP", "120/80")
        page.SetField("txtfooterdate", "01/12/2026")
        page.SetField("txtFooterReturnVisit", "15/12/2026")
        ' Only the entry row is filled, and the save takes it as the single course row.
        page.Post("btSave")
        Return page
    End Function

    <Fact>
    Public Sub SaveWritesDetailsAndRowsAndShowsThem()
        Dim page As PageClient = SaveFirstVisit(PageClient.NewPatient())
        Assert.Contains("ShowError('Info','Data saved successfully');", page.Html)
        Assert.Equal({"T"}, page.Values("hidSaved"))
        ' The entry row is cleared once its row is saved.
        Assert.Equal("", page.Values("txtfooterdate").Single())

        Dim empty As New PageClient(PageClient.NewPatient())
        ' With nothing entered, the save is refused with a warning.
        empty.Post("btSave")
        Assert.Contains("ShowError('Warning','Add details for saving.');", empty.Html)
    End Sub

    <Fact>
    Public Sub SavedVisitReopensAndShowsUnderPreviousCourseOfLaterVisit()
        Dim patientNo As String = PageClient.NewPatient()
        SaveFirstVisit(patientNo)
        Dim reopened As New PageClient(patientNo)
        Assert.Equal("G2", reopened.Fields("txtGravida"))
        Assert.Equal("1", reopened.Fields("txtlivebirth"))
        Assert.Equal({"01/12/2026"}, reopened.Values("hidDate"))
        Assert.Equal({"120/80"}, reopened.Values("hidBP"))

        ' Visit 2 has no course rows of its own. Its notes are expected to fall under the
        ' pregnancy started at visit 1, so the previous course shows that visit's date and BP.
        Dim later As New PageClient(patientNo, "2")
        Assert.Empty(later.Values("hidItemSlno"))
        Assert.Matches("Started on\s*<label id=""lblPrevDate"">01/12/2026</label>", later.Html)
        Assert.Contains(">120/80</td>", later.Html)
    End Sub

    <Fact>
    Public Sub HideColumnsLeavesThemOutOfBothGrids()
        Dim patientNo As String = PageClient.NewPatient()
        SaveFirstVisit(patientNo)
        ' HIDECOLUMNS must drop the listed header, body and entry cells from both grids.
        Dim page As New PageClient(patientNo, "2", "&Type=HIDECOLUMNS")
        Assert.Contains(">120/80</td>", page.Html)
        For Each id As String In {"thGestAgeD", "thliquorstatus", "thOdema", "thSignature", "thHighRisk", "tdGestAgeD", "tdliquorState", "tdOdema", "tdSignature", "tdHighrisk",
                                  "tdfooterGestAgeD", "tdfooterLiqstatus", "tdfooterOdema", "tdfooterSignature", "tdfooterHighRisks"}
            ' The pattern matches a generated id ending in the name, or one continuing with an
            ' underscore.
            Assert.DoesNotMatch("_" & id & "[""_]", page.Html)
        Next
    End Sub

    <Fact>
    Public Sub GestationalAgeFromEdd()
        Dim patientNo As String = PageClient.NewPatient()
        SaveFirstVisit(patientNo)
        ' The first save finds no earlier edd for the pregnancy, so the notes have none and the
        ' page method answers null.
        Assert.Null(PageClient.GetGestAge(patientNo, "01/12/2026"))
        Using con As New NpgsqlConnection(PageClient.ConnectionString)
            con.Open()
            ' Sets the EDD directly on every note of the patient.
            Using cmd As New NpgsqlCommand("UPDATE antenatal_notes SET edd = '2027-03-01' FROM op_consult WHERE opn_key = ann_opnkey AND pt_no = @ptno", con)
                cmd.Parameters.AddWithValue("ptno", patientNo)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' An EDD of 01/03/2027 less 280 days puts the LMP at 25/05/2026. From there, 08/01/2027 is
        ' 228 days, 32 weeks 4 days.
        Assert.Equal("32W 4D", PageClient.GetGestAge(patientNo, "08/01/2027"))
        ' This date is 287 days after the LMP, that is 41 weeks 0 days, and is answered EXLIMIT.
        Assert.Equal("EXLIMIT", PageClient.GetGestAge(patientNo, "08/03/2027"))
        ' 24/05/2026 is one day before the LMP.
        Assert.Equal("LESSLMP", PageClient.GetGestAge(patientNo, "24/05/2026"))
    End Sub

End Class
