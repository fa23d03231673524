Imports Xunit

Public Class PageTests

    <Fact>
    Public Sub NewVisitOpensWithEmptyGridAndEntryRow()
        Dim page As New PageClient(PageClient.NewPatient())
        Assert.Empty(page.Values("hidItemSlno"))
        Assert.Contains("txtfooterdate", page.Html)
        Assert.Contains("txtfootergestageD", page.Html)
        Assert.Contains("thGestAgeD", page.Html)
        Assert.DoesNotContain("Started on", page.Html)
    End Sub

End Class
