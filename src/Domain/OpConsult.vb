Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' OpnKey stays 0 when no consultation matches.
    ''' </summary>
    Public Class OpConsultDto
        Public Property OpnKey As Integer
        Public Property DoctorCode As String
        Public Property VisitSlNo As String
        Public Property PatientNo As String
        Public Property UserCode As String
        Public Property VisitDate As Date
    End Class

    ''' <summary>
    ''' Looks a consultation up by visit, patient and doctor together.
    ''' </summary>
    Public Class OpConsultBLL

        'The consultation of the visit; OpnKey 0 when there is none'
        Public Function GetOpConsultation(ByVal strVisitNo As String, ByVal strPatientNo As String, ByVal strDoctorCode As String, ByVal strFlag As String) As OpConsultDto
            ' Opens a connection of its own, outside any transaction.
            Using con As NpgsqlConnection = DataAccess.OpenConnection()
                Return GetOpConsultation(con, Nothing, strVisitNo, strPatientNo, strDoctorCode)
            End Using
        End Function

        ''' <summary>
        ''' Used by SaveAntenatalCourse so that the lookup sees and shares its open transaction.
        ''' </summary>
        Friend Function GetOpConsultation(ByVal con As NpgsqlConnection, ByVal tran As NpgsqlTransaction, ByVal strVisitNo As String, ByVal strPatientNo As String, ByVal strDoctorCode As String) As OpConsultDto
            Dim dto As New OpConsultDto With {.VisitSlNo = strVisitNo, .PatientNo = strPatientNo, .DoctorCode = strDoctorCode}
            ' Nothing is sent as empty text, not NULL. When several rows match, the ordering makes
            ' the lowest opn_key win.
            Dim dt As DataTable = DataAccess.Fill(con, tran, "SELECT opn_key FROM op_consult WHERE visit_slno = @visitno AND pt_no = @ptno AND doctor_code = @docode ORDER BY opn_key",
                                                  "visitno", If(strVisitNo, ""), "ptno", If(strPatientNo, ""), "docode", If(strDoctorCode, ""))
            ' With no row, the dto keeps OpnKey 0, which the save reads as "insert one".
            If dt.Rows.Count > 0 Then dto.OpnKey = dt.Rows(0).Item("opn_key")
            Return dto
        End Function

    End Class

End Namespace
