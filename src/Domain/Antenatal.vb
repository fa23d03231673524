Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Notes of one visit plus its course rows; a StartOpnKey of 0 makes the save treat this visit
    ''' as the start of the pregnancy.
    ''' </summary>
    Public Class AntenatalDTO
        Public Property Gravida As String
        Public Property Para As String
        Public Property TotallivBirth As Integer
        Public Property TotalStillbirths As Integer
        Public Property TotalEctopic As Integer
        Public Property TotalAbortions As Integer
        Public Property StartOpnKey As Integer
        Public Property lstAntenatalcourse As New List(Of AntenatalCourseDTO)
    End Class

    ''' <summary>
    ''' One course row; the save skips it when Removed is set, and it writes a Weight of 0 as NULL.
    ''' </summary>
    Public Class AntenatalCourseDTO
        Public Property Coursedate As Date
        Public Property GestageD As String
        Public Property GestAgeU As String
        Public Property fundalht As String
        Public Property BP As String
        Public Property UrineSugar As String
        Public Property HB As String
        Public Property Presentation As String
        Public Property FH As String
        Public Property Liquorstate As String
        Public Property OdemaFT As String
        Public Property ReturnVisit As Date
        Public Property Signature As String
        Public Property HighRisk As String
        Public Property Weight As Decimal
        Public Property Comments As String
        Public Property Removed As Boolean
    End Class

    ''' <summary>
    ''' Each load opens and closes its own connection through DataAccess.Fill, while the save runs
    ''' every write on one connection and transaction. The quoted upper-case aliases keep the column
    ''' names the page binds, since PostgreSQL would fold unquoted names to lower case.
    ''' </summary>
    Public Class AntenatalBLL

        'The course columns as the page's repeaters bind them'
        Private Const CourseColumns As String = "to_char(c.ac_date, 'DD/MM/YYYY') AS ""AC_DATE"", c.ac_gestage AS ""AC_GESTAGE"", c.ac_gestageu AS ""AC_GESTAGEU"", " &
            "c.ac_fundalht AS ""AC_FUNDALHT"", c.ac_bp AS ""AC_BP"", c.ac_urinesug AS ""AC_URINESUG"", c.ac_hb AS ""AC_HB"", c.ac_presentn AS ""AC_PRESENTN"", " &
            "c.ac_fh AS ""AC_FH"", c.acc_liquorstate AS ""ACC_LIQUORSTATE"", c.ac_odemaft AS ""AC_ODEMAFT"", to_char(c.and_retvisit, 'DD/MM/YYYY') AS ""AND_RETVISIT"", " &
            "c.ac_sign AS ""AC_SIGN"", c.ac_hrisk AS ""AC_HRISK"", c.ac_weight AS ""AC_WEIGHT"", c.ac_comm AS ""AC_COMM"""

        'Antenatal notes of the consultation (opnKey > 0) or of the patient (opnKey 0), newest first; Date.MinValue is no bound'
        Public Function LoadAntenatalNotes(ByVal opnKey As Integer, ByVal strPatientNo As String, ByVal strReserved As String, ByVal dtFrom As Date, ByVal dtTo As Date) As DataTable
            ' The join to op_consult lets the filter go by patient and visit date; the WHERE is
            ' finished by the lines below.
            Dim strSql As String = "SELECT n.gravida AS ""GRAVIDA"", n.para AS ""PARA"", n.tot_live_birth AS ""TOT_LIVE_BIRTH"", n.tot_abortion AS ""TOT_ABORTION"", " &
                "n.tot_ectopic AS ""TOT_ECTOPIC"", n.tot_stillbirth AS ""TOT_STILLBIRTH"", n.ann_startopnkey AS ""ANN_STARTOPNKEY"", n.edd AS ""EDD"" " &
                "FROM antenatal_notes n JOIN op_consult o ON o.opn_key = n.ann_opnkey WHERE "
            ' With a key above 0 the patient number plays no part; with 0 (or below), every note
            ' of the patient is listed.
            strSql &= If(opnKey > 0, "n.ann_opnkey = @opnkey", "o.pt_no = @ptno")
            ' Each bound is added only when given, so with both at Date.MinValue every visit
            ' matches.
            If dtFrom <> Date.MinValue Then strSql &= " AND o.visit_date >= @fromdate"
            If dtTo <> Date.MinValue Then strSql &= " AND o.visit_date <= @todate"
            ' All four parameters are sent whichever filter was chosen. Visits on the same date
            ' come out highest opn_key first.
            Return DataAccess.Fill(strSql & " ORDER BY o.visit_date DESC, o.opn_key DESC",
                                   "opnkey", opnKey, "ptno", If(strPatientNo, ""), "fromdate", dtFrom, "todate", dtTo)
        End Function

        'Course rows of the consultation in their order, numbered 1..n and marked saved'
        Public Function LoadAntenatalCourse(ByVal opnKey As Integer, ByVal strReserved As String) As DataTable
            ' row_number renumbers the stored serials, so stored 1, 3 come back as 1, 2. The
            ' constant 'T' and 'F' columns mark loaded rows as saved and not removed.
            Return DataAccess.Fill("SELECT " & CourseColumns & ", row_number() OVER (ORDER BY c.ac_slno) AS ""AC_SLNO"", 'T' AS ""Saved"", 'F' AS ""Removed"" " &
                                   "FROM antenatal_course c WHERE c.ac_opnkey = @opnkey ORDER BY c.ac_slno", "opnkey", opnKey)
        End Function

        'Course rows of all the patient's consultations whose notes carry the same start consultation (one pregnancy)'
        Public Function LoadPrevCourseDetails(ByVal startOpnKey As Integer, ByVal strPatientNo As String) As DataTable
            ' The raw ac_date (ACDATE) sorts by real date. Sorting the DD/MM/YYYY text would put
            ' 08/12/2026 before 15/11/2026.
            Return DataAccess.Fill("SELECT c.ac_opnkey AS ""OPN_KEY"", c.ac_date AS ""ACDATE"", " & CourseColumns & " FROM antenatal_course c " &
                                   "JOIN antenatal_notes n ON n.ann_opnkey = c.ac_opnkey JOIN op_consult o ON o.opn_key = c.ac_opnkey " &
                                   "WHERE n.ann_startopnkey = @startopnkey AND o.pt_no = @ptno ORDER BY c.ac_date, c.ac_opnkey, c.ac_slno",
                                   "startopnkey", startOpnKey, "ptno", If(strPatientNo, ""))
        End Function

        'Saves the visit's consultation (made when missing), its antenatal notes and its course rows in one transaction'
        Public Function SaveAntenatalCourse(ByVal opConsult As OpConsultDto, ByVal antenatal As AntenatalDTO) As Boolean
            ' Any failure, from opening the connection to the last insert, is logged and answered
            ' with False.
            Try
                ' Disposing the transaction without a commit rolls back every write made on it.
                Using con As NpgsqlConnection = DataAccess.OpenConnection(), tran As NpgsqlTransaction = con.BeginTransaction()
                    ' The lookup runs inside the transaction and returns the lowest key for this
                    ' visit, patient and doctor, or 0.
                    Dim opnKey As Integer = New OpConsultBLL().GetOpConsultation(con, tran, opConsult.VisitSlNo, opConsult.PatientNo, opConsult.DoctorCode).OpnKey
                    ' With no consultation yet, the insert hands back the new opn_key through
                    ' RETURNING, read as the scalar.
                    If opnKey = 0 Then
                        opnKey = DataAccess.Execute(con, tran, "INSERT INTO op_consult (visit_slno, pt_no, doctor_code, user_code, visit_date) VALUES (@visitno, @ptno, @docode, @usercode, @visitdate) RETURNING opn_key",
                                                    "visitno", If(opConsult.VisitSlNo, ""), "ptno", If(opConsult.PatientNo, ""), "docode", If(opConsult.DoctorCode, ""), "usercode", opConsult.UserCode, "visitdate", opConsult.VisitDate)
                    End If
                    'A first visit starts the pregnancy; a new notes row takes the EDD of its pregnancy, an existing one keeps its own'
                    Dim startOpnKey As Integer = If(antenatal.StartOpnKey = 0, opnKey, antenatal.StartOpnKey)
                    ' The upsert is keyed on ann_opnkey. For the first visit of a pregnancy the
                    ' subquery finds no edd, so the new row's edd starts as NULL.
                    DataAccess.Execute(con, tran, "INSERT INTO antenatal_notes (ann_opnkey, gravida, para, tot_live_birth, tot_abortion, tot_ectopic, tot_stillbirth, ann_startopnkey, edd) " &
                                       "VALUES (@opnkey, @gravida, @para, @livebirth, @abortion, @ectopic, @stillbirth, @startopnkey, (SELECT max(edd) FROM antenatal_notes WHERE ann_startopnkey = @startopnkey)) " &
                                       "ON CONFLICT (ann_opnkey) DO UPDATE SET gravida = EXCLUDED.gravida, para = EXCLUDED.para, tot_live_birth = EXCLUDED.tot_live_birth, " &
                                       "tot_abortion = EXCLUDED.tot_abortion, tot_ectopic = EXCLUDED.tot_ectopic, tot_stillbirth = EXCLUDED.tot_stillbirth, ann_startopnkey = EXCLUDED.ann_startopnkey",
                                       "opnkey", opnKey, "gravida", antenatal.Gravida, "para", antenatal.Para, "livebirth", antenatal.TotallivBirth, "abortion", antenatal.TotalAbortions,
                                       "ectopic", antenatal.TotalEctopic, "stillbirth", antenatal.TotalStillbirths, "startopnkey", startOpnKey)
                    'Course rows are written afresh from the list; removed rows are left out'
                    DataAccess.Execute(con, tran, "DELETE FROM antenatal_course WHERE ac_opnkey = @opnkey", "opnkey", opnKey)
                    ' Serials restart at 1 on every save. Three rows with the middle one removed
                    ' are stored as 1 and 2, in list order.
                    Dim slno As Integer = 0
                    ' Only rows not marked Removed are inserted. Together with the delete above,
                    ' this is how a removed saved row leaves the database.
                    For Each course As AntenatalCourseDTO In antenatal.lstAntenatalcourse.Where(Function(c) Not c.Removed)
                        slno += 1
                        DataAccess.Execute(con, tran, "INSERT INTO antenatal_course (ac_opnkey, ac_slno, ac_date, ac_gestage, ac_gestageu, ac_fundalht, ac_bp, ac_urinesug, ac_hb, ac_presentn, ac_fh, " &
                                           "acc_liquorstate, ac_odemaft, and_retvisit, ac_sign, ac_hrisk, ac_weight, ac_comm) VALUES (@opnkey, @slno, @coursedate, @gestaged, @gestageu, @fundalht, @bp, " &
                                           "@urinesugar, @hb, @presentation, @fh, @liquorstate, @odemaft, @returnvisit, @signature, @highrisk, @weight, @comments)",
                                           "opnkey", opnKey, "slno", slno, "coursedate", course.Coursedate, "gestaged", course.GestageD, "gestageu", course.GestAgeU,
                                           "fundalht", course.fundalht, "bp", course.BP, "urinesugar", course.UrineSugar, "hb", course.HB, "presentation", course.Presentation,
                                           "fh", course.FH, "liquorstate", course.Liquorstate, "odemaft", course.OdemaFT, "returnvisit", course.ReturnVisit,
                                           "signature", course.Signature, "highrisk", course.HighRisk, "weight", If(course.Weight = 0, Nothing, CObj(course.Weight)), "comments", course.Comments)
                    Next
                    ' Nothing is kept unless every statement before this succeeded.
                    tran.Commit()
                End Using
                ' True is returned only after the commit.
                Return True
            Catch ex As Exception
                ' Logged with empty source and user.
                Call New Cylaza.Mediware.CAS.Core.GenFunction().AddToLogFile("Method : SaveAntenatalCourse , Exception: " & ex.Message, ex, "", "")
                Return False
            End Try
        End Function

    End Class

End Namespace
