Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports System.Web
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class EMR_AntenatalCourse
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page setup runs only on the first request. On postbacks, the repeater items are rebuilt by
    ''' ASP.NET from view state, and the command and save handlers read their hidden inputs instead
    ''' of reloading.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The empty grid is bound first so that the footer entry row exists even when
            ' LoadAntenatalCourse finds a consultation but no antenatal row and therefore binds
            ' nothing itself.
            InitialiseRepeater()
            LoadAntenatalCourse()
            ' Script blocks registered through RunScript last for one response only, so the date
            ' picker has to be re-attached after every render that rebuilds inputs.
            RunScript("setDatePicker();")
        End If
    End Sub
    ''' <summary>
    ''' Binding a table that has columns but no rows makes the repeater render only its header and
    ''' footer, which gives the user an empty grid with a blank entry row. The column set matches
    ''' the one rptCourseDetail_ItemCommand rebuilds, except that this one has no AC_SLNO.
    ''' </summary>
    Sub InitialiseRepeater()
        'Code to initialise a row in the repeater'
        Dim dttCourseDetail As New DataTable
        dttCourseDetail.Columns.Add("AC_DATE")
        dttCourseDetail.Columns.Add("AC_GESTAGE")
        dttCourseDetail.Columns.Add("AC_GESTAGEU")
        dttCourseDetail.Columns.Add("AC_FUNDALHT")
        dttCourseDetail.Columns.Add("AC_BP")
        dttCourseDetail.Columns.Add("AC_URINESUG")
        dttCourseDetail.Columns.Add("AC_HB")
        dttCourseDetail.Columns.Add("AC_PRESENTN")
        dttCourseDetail.Columns.Add("AC_FH")
        dttCourseDetail.Columns.Add("ACC_LIQUORSTATE")
        dttCourseDetail.Columns.Add("AC_ODEMAFT")
        dttCourseDetail.Columns.Add("AND_RETVISIT")
        dttCourseDetail.Columns.Add("AC_SIGN")
        dttCourseDetail.Columns.Add("AC_HRISK")
        dttCourseDetail.Columns.Add("AC_WEIGHT")
        dttCourseDetail.Columns.Add("AC_COMM")
        ' Removed and Saved are flag columns that carry the strings "T" or "F". They travel
        ' round-trip through the hidRemoved and hidSaved hidden inputs of each item.
        dttCourseDetail.Columns.Add("Removed")
        dttCourseDetail.Columns.Add("Saved")

        rptCourseDetail.DataSource = dttCourseDetail
        rptCourseDetail.DataBind()
        RunScript("setDatePicker();")
    End Sub
    ''' <summary>
    ''' The consultation key is resolved from the VisitNo, pt_no and DoCode query values, and the
    ''' summary counts and current course rows for that key are then filled in. After that, every
    ''' antenatal note of the patient is loaded to find the latest start key and the earliest date
    ''' of its previous course rows. Any exception is logged and leaves the controls as they were
    ''' set up to that point.
    ''' </summary>
    Sub LoadAntenatalCourse()
        Dim objAntenatalBLL As New Cylaza.Mediware.CAS.Domain.AntenatalBLL
        Dim opConsultDTO As New OpConsultDto
        Dim opConsultBLL As New OpConsultBLL
        Dim objGen As New GenFunction
        Dim dttAntenatal As New DataTable
        Dim dtCourse As New DataTable

        Try
            opConsultDTO = opConsultBLL.GetOpConsultation(Request.Item("VisitNo"), Request.Item("pt_no"), Request.Item("DoCode"), "N")
            ' A key above zero means a stored consultation exists. hidOPNKey keeps it for
            ' rptPrevCourse_ItemDataBound, which hides previous rows that belong to this same
            ' consultation.
            If opConsultDTO.OpnKey > 0 Then
                hidOPNKey.Value = opConsultDTO.OpnKey
                dttAntenatal = objAntenatalBLL.LoadAntenatalNotes(opConsultDTO.OpnKey, "", "", Date.MinValue, Date.MinValue)
                If Not dttAntenatal Is Nothing AndAlso dttAntenatal.Rows.Count > 0 Then
                    With dttAntenatal.Rows(0)
                        ' Gravida and para are always shown. The four totals below are shown only
                        ' when they are nonzero, so a stored 0 displays as an empty box;
                        ' SaveCourseDetails turns an empty box back into 0.
                        If Not IsDBNull(.Item("GRAVIDA")) Then txtGravida.Value = .Item("GRAVIDA").ToString()
                        If Not IsDBNull(.Item("para")) Then txtPara.Value = .Item("para").ToString()
                        If Not IsDBNull(.Item("TOT_LIVE_BIRTH")) AndAlso .Item("TOT_LIVE_BIRTH") <> 0 Then txtlivebirth.Value = .Item("TOT_LIVE_BIRTH")
                        If Not IsDBNull(.Item("TOT_ABORTION")) AndAlso .Item("TOT_ABORTION") <> 0 Then txttotabortions.Value = .Item("TOT_ABORTION")
                        If Not IsDBNull(.Item("TOT_ECTOPIC")) AndAlso .Item("TOT_ECTOPIC") <> 0 Then txtEctopic.Value = .Item("TOT_ECTOPIC")
                        If Not IsDBNull(.Item("TOT_STILLBIRTH")) AndAlso .Item("TOT_STILLBIRTH") <> 0 Then txtStillbirths.Value = .Item("TOT_STILLBIRTH")
                        ' A null start key is stored as 0 so that hidStartOPNKey always holds a
                        ' number. The patient-wide lookup further down may overwrite it.
                        If Not IsDBNull(.Item("ANN_STARTOPNKEY")) Then
                            hidStartOPNKey.Value = .Item("ANN_STARTOPNKEY")
                        Else
                            hidStartOPNKey.Value = 0
                        End If
                    End With
                    ' The course rows stored for this consultation replace the empty grid bound in
                    ' Page_Load. When the consultation has no antenatal row, this bind is skipped
                    ' and the empty grid stays.
                    dtCourse = objAntenatalBLL.LoadAntenatalCourse(opConsultDTO.OpnKey, "")
                    rptCourseDetail.DataSource = dtCourse
                    rptCourseDetail.DataBind()
                End If
            Else
                ' With no consultation yet, the grid is reset to empty, and a start key of 0 marks
                ' that no pregnancy course has started.
                InitialiseRepeater()
                hidStartOPNKey.Value = 0
            End If
            dtCourse.Clear()
            Dim dtprev As New DataTable
            ' A key of 0 with the patient number loads the notes across all of the patient's
            ' consultations rather than one. A missing PT_NO value throws here, and the Catch
            ' below logs it.
            dtCourse = objAntenatalBLL.LoadAntenatalNotes(0, Request.Item("PT_NO").ToString.Trim, "", Date.MinValue, Date.MinValue)
            If Not dtCourse Is Nothing AndAlso dtCourse.Rows.Count > 0 Then
                ' The highest start key among the patient's notes wins and replaces the value set
                ' above. For example, rows with start keys 12, 40 and 27 give 40, and the previous
                ' course details are then loaded for key 40.
                Dim lastOpnkey As Integer = dtCourse.Compute("max(ANN_STARTOPNKEY)", "")
                hidStartOPNKey.Value = lastOpnkey
                dtprev = objAntenatalBLL.LoadPrevCourseDetails(lastOpnkey, Request.Item("PT_NO").ToString.Trim)
                If Not dtprev Is Nothing AndAlso dtprev.Rows.Count > 0 Then
                    ' The earliest ACDATE among the previous rows is shown as dd/MM/yyyy with the
                    ' invariant culture, so the slashes stay literal whatever the server culture
                    ' is.
                    Dim firstdate As Date = dtprev.Compute("min(ACDATE)", "")
                    If Not firstdate = Date.MinValue Then
                        lblPrevDate.InnerText = firstdate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    Else
                        ' The previous-date label is hidden on every path where no earliest date
                        ' can be shown: no notes, no previous rows, or a minimum date.
                        spanPrevDate.Visible = False
                    End If
                Else
                    spanPrevDate.Visible = False
                End If
            Else
                spanPrevDate.Visible = False
            End If
            ' dtprev stays an empty table when nothing was found, so the previous-course repeater
            ' then renders without any item rows.
            rptPrevCourse.DataSource = dtprev
            rptPrevCourse.DataBind()
            RunScript("setDatePicker();")
        Catch ex As Exception
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , " & "Exception: " & ex.Message & " " & "Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub
    ''' <summary>
    ''' On a postback the repeater has no data source, so each command rebuilds a DataTable from the
    ''' hidden inputs of the rendered items, changes it, and rebinds it. This keeps additions, edits
    ''' and deletions in the page until SaveCourseDetails stores them. AC_SLNO is the per-row serial
    ''' that ties an item to the footer and to command arguments.
    ''' </summary>
    Protected Sub rptCourseDetail_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rptCourseDetail.ItemCommand
        Dim dttCourseDetail As New DataTable
        dttCourseDetail.Columns.Add("AC_DATE")
        dttCourseDetail.Columns.Add("AC_GESTAGE")
        dttCourseDetail.Columns.Add("AC_GESTAGEU")
        dttCourseDetail.Columns.Add("AC_FUNDALHT")
        dttCourseDetail.Columns.Add("AC_BP")
        dttCourseDetail.Columns.Add("AC_URINESUG")
        dttCourseDetail.Columns.Add("AC_HB")
        dttCourseDetail.Columns.Add("AC_PRESENTN")
        dttCourseDetail.Columns.Add("AC_FH")
        dttCourseDetail.Columns.Add("ACC_LIQUORSTATE")
        dttCourseDetail.Columns.Add("AC_ODEMAFT")
        dttCourseDetail.Columns.Add("AND_RETVISIT")
        dttCourseDetail.Columns.Add("AC_SIGN")
        dttCourseDetail.Columns.Add("AC_HRISK")
        dttCourseDetail.Columns.Add("AC_WEIGHT")
        dttCourseDetail.Columns.Add("AC_COMM")
        dttCourseDetail.Columns.Add("Removed")
        dttCourseDetail.Columns.Add("Saved")
        dttCourseDetail.Columns.Add("AC_SLNO")

        Dim r As DataRow
        Dim slnoFromgrid As Integer = 0
        ' The flag is cleared on every command and set to "Y" only after a footer entry is
        ' accepted. btSave_Click reads it to decide whether to save after pushing a pending entry.
        Me.ViewState("Added") = ""
        Select Case e.CommandName
            Case "AddRow"
                ' Scenario 1: Check to see if the date feild has been filled in'
                Dim hold As Control = rptCourseDetail.Controls.Item(rptCourseDetail.Controls.Count - 1).Controls.Item(0)
                ' Both dates are required. On failure, Exit Select leaves before any rebinding, so
                ' the grid and the typed values stay as they were.
                If CType(hold.FindControl("txtfooterdate"), HtmlInputText).Value = "" Then
                    RunScript("ShowError('Warning','Date cannot be blank');")
                    CType(hold.FindControl("txtfooterdate"), HtmlInputText).Focus()
                    RunScript("setDatePicker();")
                    Exit Select
                End If
                If CType(hold.FindControl("txtFooterReturnVisit"), HtmlInputText).Value = "" Then
                    RunScript("ShowError('Warning','Return visit date cannot be blank');")
                    CType(hold.FindControl("txtFooterReturnVisit"), HtmlInputText).Focus()
                    RunScript("setDatePicker();")
                    Exit Select
                End If

                ' Scenario 2: Get the details from the existing rows and add that  to the dttCourseDetail table'

                With rptCourseDetail
                    ' Every item is copied, including rows flagged removed, so that flags and
                    ' serials survive the rebind. slnoFromgrid ends up as the serial of the last
                    ' item.
                    For i As Integer = 0 To rptCourseDetail.Items.Count - 1
                        r = dttCourseDetail.NewRow
                        r.Item("AC_DATE") = CType(.Items(i).FindControl("hidDate"), HtmlInputHidden).Value
                        r.Item("AC_GESTAGE") = CType(.Items(i).FindControl("hidGestAgeD"), HtmlInputHidden).Value
                        r.Item("AC_GESTAGEU") = CType(.Items(i).FindControl("hidGestAgeU"), HtmlInputHidden).Value
                        r.Item("AC_FUNDALHT") = CType(.Items(i).FindControl("hidfundalht"), HtmlInputHidden).Value
                        r.Item("AC_BP") = CType(.Items(i).FindControl("hidBP"), HtmlInputHidden).Value
                        r.Item("AC_URINESUG") = CType(.Items(i).FindControl("hidUrineSugar"), HtmlInputHidden).Value
                        r.Item("AC_HB") = CType(.Items(i).FindControl("hidHB"), HtmlInputHidden).Value
                        r.Item("AC_PRESENTN") = CType(.Items(i).FindControl("hidPresentation"), HtmlInputHidden).Value
                        r.Item("AC_FH") = CType(.Items(i).FindControl("hidFHS"), HtmlInputHidden).Value
                        r.Item("ACC_LIQUORSTATE") = CType(.Items(i).FindControl("hidLiquorStatus"), HtmlInputHidden).Value
                        r.Item("AC_ODEMAFT") = CType(.Items(i).FindControl("hidOdema"), HtmlInputHidden).Value
                        r.Item("AND_RETVISIT") = CType(.Items(i).FindControl("hidReturnVisit"), HtmlInputHidden).Value
                        r.Item("AC_SIGN") = CType(.Items(i).FindControl("hidSignature"), HtmlInputHidden).Value
                        r.Item("AC_HRISK") = CType(.Items(i).FindControl("hidhighrisk"), HtmlInputHidden).Value
                        r.Item("AC_WEIGHT") = CType(.Items(i).FindControl("hidWeight"), HtmlInputHidden).Value
                        r.Item("AC_COMM") = CType(.Items(i).FindControl("hidcomments"), HtmlInputHidden).Value
                        r.Item("Removed") = CType(.Items(i).FindControl("hidRemoved"), HtmlInputHidden).Value
                        r.Item("Saved") = CType(.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value
                        r.Item("AC_SLNO") = CType(.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value
                        dttCourseDetail.Rows.Add(r)
                        ' This takes the last item's serial, not the largest one. DeleteRow
                        ' renumbers the rows 1..n in display order, so the last serial is also the
                        ' highest: with rows 1, 2 and 3, a new row gets 4.
                        slnoFromgrid = r.Item("AC_SLNO")
                    Next
                End With

                ' Scenario 3: Add the new values entered by the staffs and insert this value in the table'
                Dim hold1 As Control = rptCourseDetail.Controls.Item(rptCourseDetail.Controls.Count - 1).Controls.Item(0)
                ' A footer serial that matches an existing row means the footer was filled by
                ' EditRow, so that row is overwritten in place. AC_SLNO is a string column, so the
                ' filter compares text such as '3'. EditRow also sets hidMode to "E"; the footer
                ' binding resets it to "" on every rebind.
                If Not dttCourseDetail.Select("AC_SLNO='" & CType(hold1.FindControl("hidfooterItemSlno"), HtmlInputHidden).Value & "'").Count = 0 Or hidMode.Value = "E" Then
                    hidMode.Value = ""
                    r = dttCourseDetail.Select("AC_SLNO='" & CType(hold1.FindControl("hidfooterItemSlno"), HtmlInputHidden).Value & "'").FirstOrDefault()
                Else
                    ' A new row gets the next serial and is marked unsaved and not removed.
                    ' DeleteRow drops unsaved rows outright instead of flagging them.
                    r = dttCourseDetail.NewRow
                    r.Item("AC_SLNO") = slnoFromgrid + 1
                    r.Item("Saved") = "F"
                    r.Item("Removed") = "F"
                End If
                With hold1
                    r.Item("AC_DATE") = CType(.FindControl("txtfooterdate"), HtmlInputText).Value
                    r.Item("AC_GESTAGE") = CType(.FindControl("txtfootergestageD"), HtmlInputText).Value
                    r.Item("AC_GESTAGEU") = CType(.FindControl("txtfootergestageU"), HtmlInputText).Value
                    r.Item("AC_FUNDALHT") = CType(.FindControl("txtselect"), HtmlInputText).Value
                    r.Item("AC_BP") = CType(.FindControl("txtfooterBP"), HtmlInputText).Value
                    r.Item("AC_URINESUG") = CType(.FindControl("ddlFooterUrineSugar"), DropDownList).SelectedValue
                    r.Item("AC_HB") = CType(.FindControl("txtfooterHb"), HtmlInputText).Value
                    r.Item("AC_PRESENTN") = CType(.FindControl("ddlPresentation"), DropDownList).SelectedValue
                    r.Item("AC_FH") = CType(.FindControl("txtfooterFHS"), HtmlInputText).Value
                    r.Item("ACC_LIQUORSTATE") = CType(.FindControl("txtfooterLiquorstatus"), HtmlInputText).Value
                    r.Item("AC_ODEMAFT") = CType(.FindControl("txtfooterodema"), HtmlInputText).Value
                    r.Item("AND_RETVISIT") = CType(.FindControl("txtFooterReturnVisit"), HtmlInputText).Value
                    r.Item("AC_SIGN") = CType(.FindControl("txtfooterSignature"), HtmlInputText).Value
                    r.Item("AC_HRISK") = CType(.FindControl("txtFooterHighrisk"), HtmlInputText).Value
                    r.Item("AC_WEIGHT") = CType(.FindControl("txtfooterWeight"), HtmlInputText).Value
                    r.Item("AC_COMM") = CType(.FindControl("txtFooterComments"), HtmlInputText).Value
                    ' Only a new row is appended. An edited row is already in the table and was
                    ' changed through r.
                    If dttCourseDetail.Select("AC_SLNO='" & CType(hold1.FindControl("hidfooterItemSlno"), HtmlInputHidden).Value & "'").Count = 0 Then
                        dttCourseDetail.Rows.Add(r)
                    End If
                    dttCourseDetail.AcceptChanges()
                    rptCourseDetail.DataSource = dttCourseDetail
                    rptCourseDetail.DataBind()
                    ' Rebinding runs rptCourseDetail_ItemDataBound, which rebuilds a blank footer,
                    ' so focus has to be set on the new footer's date input.
                    Me.ViewState("Added") = "Y"
                    rptCourseDetail.Controls.Item(rptCourseDetail.Controls.Count - 1).Controls.Item(0).FindControl("txtfooterdate").Focus()
                    RunScript("setDatePicker();")
                End With
            ' The chosen row's values and serial are copied into the footer inputs without
            ' rebinding, so the grid keeps its items. The next AddRow finds that serial in
            ' hidfooterItemSlno and updates the row instead of adding one.
            Case "EditRow"
                'Scenario : The edit control is clicked. '
                ' Set the matching colums into the footer columns and change the value of addrow to edit in the button'
                hidMode.Value = "E"
                With rptCourseDetail
                    dttCourseDetail.Clear()
                    For i As Integer = 0 To rptCourseDetail.Items.Count - 1
                        ' The command argument is compared with each item's hidden serial, so the
                        ' item's command button must carry its row's AC_SLNO as its argument.
                        If e.CommandArgument = CType(.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value Then
                            With rptCourseDetail.Controls.Item(rptCourseDetail.Controls.Count - 1).Controls.Item(0)
                                CType(.FindControl("txtfooterdate"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidDate"), HtmlInputHidden).Value
                                CType(.FindControl("txtfootergestageD"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidGestAgeD"), HtmlInputHidden).Value
                                CType(.FindControl("txtfootergestageU"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidGestAgeU"), HtmlInputHidden).Value
                                CType(.FindControl("txtselect"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidfundalht"), HtmlInputHidden).Value
                                CType(.FindControl("txtfooterBP"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidBP"), HtmlInputHidden).Value
                                ' Setting SelectedValue requires the stored value to be one of the
                                ' list's values; an unknown value makes the drop-down throw.
                                CType(.FindControl("ddlFooterUrineSugar"), DropDownList).SelectedValue = CType(rptCourseDetail.Items(i).FindControl("hidUrineSugar"), HtmlInputHidden).Value
                                CType(.FindControl("txtfooterHb"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidHB"), HtmlInputHidden).Value
                                CType(.FindControl("ddlPresentation"), DropDownList).SelectedValue = CType(rptCourseDetail.Items(i).FindControl("hidPresentation"), HtmlInputHidden).Value
                                CType(.FindControl("txtfooterFHS"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidFHS"), HtmlInputHidden).Value
                                CType(.FindControl("txtfooterLiquorstatus"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidLiquorStatus"), HtmlInputHidden).Value
                                CType(.FindControl("txtfooterodema"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidOdema"), HtmlInputHidden).Value
                                CType(.FindControl("txtFooterReturnVisit"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidReturnVisit"), HtmlInputHidden).Value
                                CType(.FindControl("txtfooterSignature"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidSignature"), HtmlInputHidden).Value
                                CType(.FindControl("txtFooterHighrisk"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidhighrisk"), HtmlInputHidden).Value
                                CType(.FindControl("txtfooterWeight"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidWeight"), HtmlInputHidden).Value
                                CType(.FindControl("txtFooterComments"), HtmlInputText).Value = CType(rptCourseDetail.Items(i).FindControl("hidcomments"), HtmlInputHidden).Value
                                CType(.FindControl("hidfooterItemSlno"), HtmlInputHidden).Value = CType(rptCourseDetail.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value
                            End With
                        End If
                    Next
                End With
                rptCourseDetail.Controls.Item(rptCourseDetail.Controls.Count - 1).Controls.Item(0).FindControl("txtfooterdate").Focus()
                RunScript("setDatePicker();")
            ' An unsaved row whose serial matches the argument is dropped. A saved row with that
            ' serial is kept and flagged Removed "T", which rptCourseDetail_ItemDataBound hides
            ' and SaveCourseDetails sends as Removed = True. All kept rows are renumbered from 1:
            ' deleting unsaved row 2 of 1, 2, 3 leaves 1 and 2, with the old 3 becoming 2.
            Case "DeleteRow"
                'scenario : The delete control is clicked. '
                'Scenario : 1  Add the above data in the dttCourseDetail table except the values passed from the command eventargs

                With rptCourseDetail
                    dttCourseDetail.Clear()
                    For i As Integer = 0 To rptCourseDetail.Items.Count - 1
                        ' A row is kept when it is not the target, or when it is the target but
                        ' already saved, so saved rows are only ever flagged, never dropped here.
                        If e.CommandArgument <> CType(.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value Or CType(.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value = "T" Then
                            r = dttCourseDetail.NewRow
                            slnoFromgrid = slnoFromgrid + 1
                            r.Item("AC_SLNO") = slnoFromgrid
                            r.Item("AC_DATE") = CType(.Items(i).FindControl("hidDate"), HtmlInputHidden).Value
                            r.Item("AC_GESTAGE") = CType(.Items(i).FindControl("hidGestAgeD"), HtmlInputHidden).Value
                            r.Item("AC_GESTAGEU") = CType(.Items(i).FindControl("hidGestAgeU"), HtmlInputHidden).Value
                            r.Item("AC_FUNDALHT") = CType(.Items(i).FindControl("hidfundalht"), HtmlInputHidden).Value
                            r.Item("AC_BP") = CType(.Items(i).FindControl("hidBP"), HtmlInputHidden).Value
                            r.Item("AC_URINESUG") = CType(.Items(i).FindControl("hidUrineSugar"), HtmlInputHidden).Value
                            r.Item("AC_HB") = CType(.Items(i).FindControl("hidHB"), HtmlInputHidden).Value
                            r.Item("AC_PRESENTN") = CType(.Items(i).FindControl("hidPresentation"), HtmlInputHidden).Value
                            r.Item("AC_FH") = CType(.Items(i).FindControl("hidFHS"), HtmlInputHidden).Value
                            r.Item("ACC_LIQUORSTATE") = CType(.Items(i).FindControl("hidLiquorStatus"), HtmlInputHidden).Value
                            r.Item("AC_ODEMAFT") = CType(.Items(i).FindControl("hidOdema"), HtmlInputHidden).Value
                            r.Item("AND_RETVISIT") = CType(.Items(i).FindControl("hidReturnVisit"), HtmlInputHidden).Value
                            r.Item("AC_SIGN") = CType(.Items(i).FindControl("hidSignature"), HtmlInputHidden).Value
                            r.Item("AC_HRISK") = CType(.Items(i).FindControl("hidhighrisk"), HtmlInputHidden).Value
                            r.Item("AC_WEIGHT") = CType(.Items(i).FindControl("hidWeight"), HtmlInputHidden).Value
                            r.Item("AC_COMM") = CType(.Items(i).FindControl("hidcomments"), HtmlInputHidden).Value
                            r.Item("Removed") = CType(.Items(i).FindControl("hidRemoved"), HtmlInputHidden).Value
                            r.Item("Saved") = CType(.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value
                            ' Only the saved target row changes its flag. Every other row keeps
                            ' whatever Removed value it already had, so earlier removals persist.
                            If (e.CommandArgument = CType(.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value And CType(.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value = "T") Then
                                r.Item("Removed") = "T"
                            Else
                                r.Item("Removed") = CType(.Items(i).FindControl("hidRemoved"), HtmlInputHidden).Value
                            End If
                            dttCourseDetail.Rows.Add(r)

                        End If
                    Next
                    dttCourseDetail.AcceptChanges()
                    rptCourseDetail.DataSource = dttCourseDetail
                    rptCourseDetail.DataBind()
                    rptCourseDetail.Controls.Item(rptCourseDetail.Controls.Count - 1).Controls.Item(0).FindControl("txtfooterdate").Focus()
                    RunScript("setDatePicker();")
                End With
        End Select

    End Sub

    ''' <summary>
    ''' The script is registered through ScriptManager so that it also runs after partial postbacks
    ''' in the update panels. With addScriptTag set to True, it is wrapped in a jQuery
    ''' document-ready handler.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then Script = "$(document).ready(function() {   " & Script & "});"
        ' The key joins the current second with the next Rnd value, so several calls in one
        ' request get distinct keys and are all emitted. The last argument makes ScriptManager add
        ' the script tags.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & CStr(Rnd(1500)), Script, True)
    End Sub

    ''' <summary>
    ''' For every bound row, removed rows are hidden, and five columns are shown or hidden in items,
    ''' header and footer alike. The three sections must stay in step or the table's columns
    ''' misalign.
    ''' </summary>
    Protected Sub rptCourseDetail_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptCourseDetail.ItemDataBound
        If e.Item.ItemType = System.Web.UI.WebControls.ListItemType.Item Or e.Item.ItemType = System.Web.UI.WebControls.ListItemType.AlternatingItem Then
            'check to see of the slno has been deleted'
            If CType(e.Item.FindControl("hidRemoved"), HtmlInputHidden).Value = "T" Then
                ' The row stays among the repeater's Items, so the command handlers and
                ' SaveCourseDetails still read it; it is only not rendered.
                e.Item.Visible = False
            End If

            Dim tdGestAgeD As HtmlTableCell = CType(e.Item.FindControl("tdGestAgeD"), HtmlTableCell)
            Dim tdliquorState As HtmlTableCell = CType(e.Item.FindControl("tdliquorState"), HtmlTableCell)
            Dim tdOdema As HtmlTableCell = CType(e.Item.FindControl("tdOdema"), HtmlTableCell)
            Dim tdHighrisk As HtmlTableCell = CType(e.Item.FindControl("tdHighrisk"), HtmlTableCell)
            Dim tdSignature As HtmlTableCell = CType(e.Item.FindControl("tdSignature"), HtmlTableCell)

            ' In VB, comparing a string with Nothing treats Nothing as an empty string, so a
            ' missing or empty Type value both take the visible branch. Only the exact value
            ' HIDECOLUMNS hides the columns.
            If Request.Item("Type") <> Nothing AndAlso Request.Item("Type") = "HIDECOLUMNS" Then
                tdGestAgeD.Visible = False
                tdliquorState.Visible = False
                tdOdema.Visible = False
                tdSignature.Visible = False
                tdHighrisk.Visible = False
            Else
                tdGestAgeD.Visible = True
                tdliquorState.Visible = True
                tdOdema.Visible = True
                tdSignature.Visible = True
                tdHighrisk.Visible = True
            End If
        End If

        If e.Item.ItemType = System.Web.UI.WebControls.ListItemType.Header Then
            Dim thGestAgeD As HtmlTableCell = CType(e.Item.FindControl("thGestAgeD"), HtmlTableCell)
            Dim thliquorstatus As HtmlTableCell = CType(e.Item.FindControl("thliquorstatus"), HtmlTableCell)
            Dim thOdema As HtmlTableCell = CType(e.Item.FindControl("thOdema"), HtmlTableCell)
            Dim thSignature As HtmlTableCell = CType(e.Item.FindControl("thSignature"), HtmlTableCell)
            Dim thHighRisk As HtmlTableCell = CType(e.Item.FindControl("thHighRisk"), HtmlTableCell)

            If Request.Item("Type") <> Nothing AndAlso Request.Item("Type") = "HIDECOLUMNS" Then
                thGestAgeD.Visible = False
                thliquorstatus.Visible = False
                thOdema.Visible = False
                thSignature.Visible = False
                thHighRisk.Visible = False
            Else
                thGestAgeD.Visible = True
                thliquorstatus.Visible = True
                thOdema.Visible = True
                thSignature.Visible = True
                thHighRisk.Visible = True
            End If
        End If

        If e.Item.ItemType = System.Web.UI.WebControls.ListItemType.Footer Then
            'a rebuilt entry row holds no row being edited'
            hidMode.Value = ""
            Dim tdfooterGestAgeD As HtmlTableCell = CType(e.Item.FindControl("tdfooterGestAgeD"), HtmlTableCell)
            Dim tdfooterLiqstatus As HtmlTableCell = CType(e.Item.FindControl("tdfooterLiqstatus"), HtmlTableCell)
            Dim tdfooterOdema As HtmlTableCell = CType(e.Item.FindControl("tdfooterOdema"), HtmlTableCell)
            Dim tdfooterSignature As HtmlTableCell = CType(e.Item.FindControl("tdfooterSignature"), HtmlTableCell)
            Dim tdfooterHighRisks As HtmlTableCell = CType(e.Item.FindControl("tdfooterHighRisks"), HtmlTableCell)

            If Request.Item("Type") <> Nothing AndAlso Request.Item("Type") = "HIDECOLUMNS" Then
                tdfooterGestAgeD.Visible = False
                tdfooterLiqstatus.Visible = False
                tdfooterOdema.Visible = False
                tdfooterSignature.Visible = False
                tdfooterHighRisks.Visible = False
            Else
                tdfooterGestAgeD.Visible = True
                tdfooterLiqstatus.Visible = True
                tdfooterOdema.Visible = True
                tdfooterSignature.Visible = True
                tdfooterHighRisks.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' One AntenatalCourseDTO is built per repeater item, including rows flagged removed, and added
    ''' with the summary counts to an AntenatalDTO. Both DTOs go with the consultation identity to
    ''' SaveAntenatalCourse, and on success the page reloads from stored data.
    ''' </summary>
    Sub SaveCourseDetails()
        Dim opConsultDTO As New OpConsultDto
        Dim objGen As New GenFunction
        Dim ACDTO As New AntenatalCourseDTO
        Dim ANDTO As New AntenatalDTO
        Dim objAntenatal As New Cylaza.Mediware.CAS.Domain.AntenatalBLL

        Try

            Dim visitdate As System.DateTime
            ' The visit date comes from the VisitDate query value in dd/MM/yyyy form and is used
            ' for the consultation below.
            Call objGen.ConvertToDate(Request.Item("VisitDate"), visitdate, "dd/MM/yyyy")
            'Scenario : Count the number of rows present in the Repeater.From the repeater get the values and insert into Antenatal table
            ' There is no concept of updating the Antenatal table. Only inserts happen in the Antenatal table'
            If rptCourseDetail.Items.Count > 0 Then
                With rptCourseDetail
                    For i As Integer = 0 To rptCourseDetail.Items.Count - 1
                        ACDTO = New AntenatalCourseDTO
                        ' A blank row date leaves Coursedate at whatever default the new DTO
                        ' holds.
                        If CType(.Items(i).FindControl("hidDate"), HtmlInputHidden).Value <> "" Then objGen.ConvertToDate(CType(.Items(i).FindControl("hidDate"), HtmlInputHidden).Value, ACDTO.Coursedate, "dd/MM/yyyy")
                        If CType(.Items(i).FindControl("hidGestAgeD"), HtmlInputHidden).Value <> "" Then
                            ACDTO.GestageD = CType(.Items(i).FindControl("hidGestAgeD"), HtmlInputHidden).Value
                        Else
                            ACDTO.GestageD = ""
                        End If
                        If CType(.Items(i).FindControl("hidGestAgeU"), HtmlInputHidden).Value <> "" Then
                            ACDTO.GestAgeU = CType(.Items(i).FindControl("hidGestAgeU"), HtmlInputHidden).Value
                        Else
                            ACDTO.GestAgeU = ""
                        End If
                        ACDTO.fundalht = CType(.Items(i).FindControl("hidfundalht"), HtmlInputHidden).Value
                        ACDTO.BP = CType(.Items(i).FindControl("hidBP"), HtmlInputHidden).Value
                        ACDTO.UrineSugar = CType(.Items(i).FindControl("hidUrineSugar"), HtmlInputHidden).Value
                        ACDTO.HB = CType(.Items(i).FindControl("hidHB"), HtmlInputHidden).Value
                        ACDTO.Presentation = CType(.Items(i).FindControl("hidPresentation"), HtmlInputHidden).Value
                        ACDTO.FH = CType(.Items(i).FindControl("hidFHS"), HtmlInputHidden).Value
                        ACDTO.Liquorstate = CType(.Items(i).FindControl("hidLiquorStatus"), HtmlInputHidden).Value
                        ACDTO.OdemaFT = CType(.Items(i).FindControl("hidOdema"), HtmlInputHidden).Value
                        ' Unlike the course date, the return-visit date is converted without a
                        ' blank check; AddRow requires it to be filled for every entry it accepts.
                        objGen.ConvertToDate(CType(.Items(i).FindControl("hidReturnVisit"), HtmlInputHidden).Value, ACDTO.ReturnVisit, "dd/MM/yyyy")
                        ACDTO.Signature = CType(.Items(i).FindControl("hidSignature"), HtmlInputHidden).Value
                        ACDTO.HighRisk = CType(.Items(i).FindControl("hidhighrisk"), HtmlInputHidden).Value
                        ' A blank weight leaves Weight at the DTO's default instead of assigning
                        ' an empty string.
                        If CType(.Items(i).FindControl("hidWeight"), HtmlInputHidden).Value <> "" Then
                            ACDTO.Weight = CType(.Items(i).FindControl("hidWeight"), HtmlInputHidden).Value
                        End If
                        ACDTO.Comments = CType(.Items(i).FindControl("hidcomments"), HtmlInputHidden).Value
                        ' Only the exact string "T" counts as removed; "F", empty or any other
                        ' value gives False.
                        If CType(.Items(i).FindControl("hidRemoved"), HtmlInputHidden).Value = "T" Then
                            ACDTO.Removed = True
                        Else
                            ACDTO.Removed = False
                        End If
                        ANDTO.lstAntenatalcourse.Add(ACDTO)
                    Next
                End With

                'assign all the textbox connected with antenatal notes and add it to antenatal DTO
                ANDTO.Gravida = txtGravida.Value.Replace("'", " ")
                ' Apostrophes are replaced with a space in Gravida but removed outright in Para.
                ANDTO.Para = txtPara.Value.Replace("'", "")
                ' Empty count boxes are sent as 0, which reverses the load path that leaves zeros
                ' blank.
                If txtlivebirth.Value <> "" Then
                    ANDTO.TotallivBirth = txtlivebirth.Value
                Else
                    ANDTO.TotallivBirth = 0
                End If
                If txtStillbirths.Value <> "" Then
                    ANDTO.TotalStillbirths = txtStillbirths.Value
                Else
                    ANDTO.TotalStillbirths = 0
                End If
                If txtEctopic.Value <> "" Then
                    ANDTO.TotalEctopic = txtEctopic.Value
                Else
                    ANDTO.TotalEctopic = 0
                End If
                If txttotabortions.Value <> "" Then
                    ANDTO.TotalAbortions = txttotabortions.Value
                Else
                    ANDTO.TotalAbortions = 0
                End If
                ' The start key is whatever LoadAntenatalCourse last stored. When the patient has
                ' notes, that is the highest start key across them; otherwise it is this
                ' consultation's key or 0.
                If hidStartOPNKey.Value <> "" Then
                    ANDTO.StartOpnKey = hidStartOPNKey.Value
                Else
                    ANDTO.StartOpnKey = 0
                End If

                With opConsultDTO
                    .DoctorCode = Request.Item("DoCode")
                    .VisitSlNo = Request.Item("VisitNo")
                    .PatientNo = Request.Item("pt_no")
                    .UserCode = Session("UserCode")
                    .VisitDate = visitdate
                    ' VisitDate is assigned from the parsed value and then converted again from
                    ' the same query value in the same format.
                    Call objGen.ConvertToDate(Request.Item("VisitDate").ToString, .VisitDate, "dd/MM/yyyy")
                End With
                'Call the save function to save data in db'

                If objAntenatal.SaveAntenatalCourse(opConsultDTO, ANDTO) = True Then
                    RunScript("ShowError('Info','Data saved successfully');")
                    LoadAntenatalCourse()
                    updPanel1.Update()
                    UpdatePanel1.Update()
                Else
                    RunScript("ShowError('Error','Failed to save details');")
                End If
            End If
            RunScript("setDatePicker();")
        Catch ex As Exception
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , " & "Exception: " & ex.Message & " " & "Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' When the footer date has text, the pending entry is first run through the AddRow branch by
    ''' building the same event arguments that clicking imgAdd would raise. The save then runs only
    ''' if that add passed validation, shown by ViewState "Added" being "Y". A missing return-visit
    ''' date therefore shows a warning and saves nothing.
    ''' </summary>
    Protected Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Dim hold As Control = rptCourseDetail.Controls.Item(rptCourseDetail.Controls.Count - 1).Controls.Item(0)
        If CType(hold.FindControl("txtfooterdate"), HtmlInputText).Value <> "" Then
            Dim CommandSource As ImageButton = CType(hold.FindControl("imgAdd"), ImageButton)
            Dim CommandEvent As New CommandEventArgs(CommandSource.CommandName, CommandSource.CommandArgument)
            Dim repeaterEvent As New RepeaterCommandEventArgs(rptCourseDetail.Controls.Item(rptCourseDetail.Controls.Count - 1), CommandSource, CommandEvent)
            rptCourseDetail_ItemCommand(CommandSource, repeaterEvent)
            If Me.ViewState("Added") = "Y" Then
                SaveCourseDetails()
                Me.ViewState("Added") = ""
            End If
        Else
            ' Items.Count also counts rows hidden as removed, so a grid whose rows are all removed
            ' still saves, sending their removal flags.
            If rptCourseDetail.Items.Count > 0 Then
                SaveCourseDetails()
            Else
                RunScript("ShowError('Warning','Add details for saving.');")
                Exit Sub
            End If
        End If
        RunScript("setDatePicker();")
    End Sub

    ''' <summary>
    ''' A previous-course row is hidden when its consultation key equals the current one, because
    ''' those rows already appear in the editable grid. The same five columns are shown or hidden as
    ''' in the main grid, with no footer handling.
    ''' </summary>
    Protected Sub rptPrevCourse_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptPrevCourse.ItemDataBound
        If e.Item.ItemType = System.Web.UI.WebControls.ListItemType.Item Or e.Item.ItemType = System.Web.UI.WebControls.ListItemType.AlternatingItem Then
            'check to see of the slno has been deleted'
            If CType(e.Item.FindControl("hidopnkey"), HtmlInputHidden).Value = hidOPNKey.Value Then
                e.Item.Visible = False
            End If

            Dim tdGestAgeD As HtmlTableCell = CType(e.Item.FindControl("tdGestAgeD"), HtmlTableCell)
            Dim tdliquorState As HtmlTableCell = CType(e.Item.FindControl("tdliquorState"), HtmlTableCell)
            Dim tdOdema As HtmlTableCell = CType(e.Item.FindControl("tdOdema"), HtmlTableCell)
            Dim tdHighrisk As HtmlTableCell = CType(e.Item.FindControl("tdHighrisk"), HtmlTableCell)
            Dim tdSignature As HtmlTableCell = CType(e.Item.FindControl("tdSignature"), HtmlTableCell)

            If Request.Item("Type") <> Nothing AndAlso Request.Item("Type") = "HIDECOLUMNS" Then
                tdGestAgeD.Visible = False
                tdliquorState.Visible = False
                tdOdema.Visible = False
                tdSignature.Visible = False
                tdHighrisk.Visible = False
            Else
                tdGestAgeD.Visible = True
                tdliquorState.Visible = True
                tdOdema.Visible = True
                tdSignature.Visible = True
                tdHighrisk.Visible = True
            End If
        End If

        If e.Item.ItemType = System.Web.UI.WebControls.ListItemType.Header Then
            Dim thGestAgeD As HtmlTableCell = CType(e.Item.FindControl("thGestAgeD"), HtmlTableCell)
            Dim thliquorstatus As HtmlTableCell = CType(e.Item.FindControl("thliquorstatus"), HtmlTableCell)
            Dim thOdema As HtmlTableCell = CType(e.Item.FindControl("thOdema"), HtmlTableCell)
            Dim thSignature As HtmlTableCell = CType(e.Item.FindControl("thSignature"), HtmlTableCell)
            Dim thHighRisk As HtmlTableCell = CType(e.Item.FindControl("thHighRisk"), HtmlTableCell)

            If Request.Item("Type") <> Nothing AndAlso Request.Item("Type") = "HIDECOLUMNS" Then
                thGestAgeD.Visible = False
                thliquorstatus.Visible = False
                thOdema.Visible = False
                thSignature.Visible = False
                thHighRisk.Visible = False
            Else
                thGestAgeD.Visible = True
                thliquorstatus.Visible = True
                thOdema.Visible = True
                thSignature.Visible = True
                thHighRisk.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is a page method called from client script. It computes gestational age on the given
    ''' date from the EDD in the first antenatal note row of the patient, taking a pregnancy as 280
    ''' days. It returns Nothing when there is no note, the EDD is null, or an exception is logged.
    ''' </summary>
    <Web.Services.WebMethod()> _
    Public Shared Function GetGestAge(ByVal PatientNo As String, ByVal Coursedate As String) As String
        Dim objAntenatalBll As New Cylaza.Mediware.CAS.Domain.AntenatalBLL
        Dim objGen As New GenFunction
        Dim dttAntenatal As New DataTable
        Try
            dttAntenatal = objAntenatalBll.LoadAntenatalNotes(0, PatientNo, "", Date.MinValue, Date.MinValue)
            If Not dttAntenatal Is Nothing AndAlso dttAntenatal.Rows.Count > 0 Then
                With dttAntenatal.Rows(0)
                    If Not IsDBNull(.Item("EDD")) Then
                        Dim EDD As Date = .Item("EDD")
                        Dim datapassedtodate As Date
                        objGen.ConvertToDate(Coursedate, datapassedtodate, "dd/MM/yyyy")
                        ' The days left until the EDD. For example, an EDD 100 days after the
                        ' course date gives 100, and an EDD 5 days before it gives -5.
                        Dim days As Integer = EDD.Subtract(datapassedtodate).Days
                        ' The elapsed days are 280 minus the days left, split into whole weeks and
                        ' leftover days. For 100 days left: 180 elapsed gives 25 weeks and 5 days,
                        ' returned as "25W 5D". Integer division truncates toward zero, so -3
                        ' elapsed gives 0 weeks and -3 days.
                        Dim weeks As Integer = (280 - days) \ 7
                        Dim remdays As Integer = (280 - days) Mod 7
                        Dim strAns As String = ""
                        ' Over 40 weeks means at least 287 elapsed days, that is, a course date at
                        ' least 7 days past the EDD, which returns "EXLIMIT".
                        If weeks > 40 Then
                            strAns = "EXLIMIT"
                        ElseIf weeks <= 0 And remdays <= 0 Then
                            strAns = "LESSLMP"
                        Else
                            ' Zero parts are left out: 98 elapsed days gives "14W " with a
                            ' trailing space, and 4 elapsed days gives "4D".
                            If weeks <> 0 Then strAns = weeks & "W "
                            If remdays <> 0 Then strAns = strAns & remdays & "D"
                        End If
                        Return strAns
                    End If
                End With
            End If
        Catch ex As Exception
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , " & "Exception: " & ex.Message & " " & "Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return Nothing
        End Try
    End Function

End Class
