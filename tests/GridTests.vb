Imports Xunit

'Add, edit and delete course rows; and Save seen as the browser's partial postback'
Public Class GridTests

    ''' <summary>
    ''' Each blank date is refused with its own warning and adds no row. Only the third call, with
    ''' both dates, adds a row, which comes in unsaved ('F') and leaves the entry row cleared.
    ''' </summary>
    <Fact>
    Public Sub AddRowWarnsOnBlankDatesAndJoinsTheGridUnsaved()
        Dim page As New PageClient(PageClient.NewPatient())
        page.AddRow("", "15/12/2026")
        Assert.Contains("ShowError('Warning','Date cannot be blank');", page.Html)
        page.AddRow("01/12/2026", "")
        Assert.Contains("ShowError('Warning','Return visit date cannot be blank');", page.Html)
        ' The grid is still empty after the two refused adds.
        Assert.Empty(page.Values("hidItemSlno"))
        page.AddRow("01/12/2026", "15/12/2026")
        Assert.Equal({"01/12/2026"}, page.Values("hidDate"))
        Assert.Equal({"F"}, page.Values("hidSaved"))
        Assert.Equal("", page.Values("txtfooterdate").Single())
    End Sub

    <Fact>
    Public Sub EditRowFillsTheEntryRowAndWritesBackIntoTheSameRow()
        Dim page As New PageClient(PageClient.NewPatient())
        page.AddRow("01/12/2026", "15/12/2026")
        page.AddRow("08/12/2026", "22/12/2026")
        ' Editing row 0 loads its values into the entry row.
        page.Post(imageButton:=page.Button("imgEdit", 0))
        Assert.Equal("01/12/2026", page.Values("txtfooterdate").Single())
        Assert.Equal("15/12/2026", page.Values("txtFooterReturnVisit").Single())
        page.SetField("txtfooterBP", "110/70")
        ' The tick now overwrites row 0 in place, so there are still two rows and only the first
        ' has the new BP.
        page.Post(imageButton:=page.Button("imgAdd"))
        Assert.Equal({"01/12/2026", "08/12/2026"}, page.Values("hidDate"))
        Assert.Equal({"110/70", ""}, page.Values("hidBP"))

        'A delete rebuilds the entry row, which ends the edit: its tick then adds a new row'
        page.Post(imageButton:=page.Button("imgEdit", 1))
        ' Deleting row 0 leaves 08/12/2026, and the next tick appends a row after it instead of
        ' replacing one.
        page.Post(imageButton:=page.Button("imgDelete", 0))
        page.AddRow("15/12/2026", "29/12/2026")
        Assert.Equal({"08/12/2026", "15/12/2026"}, page.Values("hidDate"))
    End Sub

    <Fact>
    Public Sub DeleteDropsAnUnsavedRowAndRemovesASavedOneAtTheNextSave()
        Dim patientNo As String = PageClient.NewPatient()
        Dim page As New PageClient(patientNo)
        page.AddRow("01/12/2026", "15/12/2026")
        page.AddRow("08/12/2026", "22/12/2026")
        ' An unsaved row is dropped at once.
        page.Post(imageButton:=page.Button("imgDelete", 0))
        Assert.Equal({"08/12/2026"}, page.Values("hidDate"))

        page.Post("btSave")
        Assert.Equal({"T"}, page.Values("hidSaved"))
        ' After the save the row is saved ('T'), so deleting it only hides it: a fresh page still
        ' shows it until the next save removes it from the database.
        page.Post(imageButton:=page.Button("imgDelete", 0))
        Assert.Empty(page.Values("hidDate"))
        Assert.Equal({"08/12/2026"}, New PageClient(patientNo).Values("hidDate"))
        page.Post("btSave")
        Assert.Empty(New PageClient(patientNo).Values("hidDate"))
    End Sub

    <Fact>
    Public Sub PartialSaveAnswersWithTheGridHoldingTheSavedRow()
        Dim page As New PageClient(PageClient.NewPatient())
        page.SetField("txtfooterdate", "01/12/2026")
        page.SetField("txtFooterReturnVisit", "15/12/2026")
        Dim delta As String = page.SavePartial()
        Assert.Contains("Data saved successfully", delta)
        ' The save posts for the buttons' panel, yet the delta must hold the updPanel1 section
        ' with hidSaved at T, so the grid is refreshed in the same answer.
        Assert.Matches("\|updatePanel\|updPanel1\|[^|]*hidSaved""[^>]*value=""T""", delta)
    End Sub

End Class
