Namespace Cylaza.Mediware.CAS.Core
    Public Class DoctorBLL
        ''' <summary>
        ''' One row whose ConsultFee is "fee,tax,account serial" for a consultation with the doctor.
        ''' The fee is the doctor's own, whatever the patient, scheme, date or hospital.
        ''' </summary>
        Public Function GetDoctorFee(ByVal patientNo As String, ByVal doctorCode As String, ByVal departmentCode As String, ByVal feeDate As Date,
                                     ByVal schemeCode As String, ByVal patientType As String, ByVal hospitalCode As String,
                                     ByVal visitType As String, ByVal emergency As String) As DataTable
            Return DataAccess.GetTable("SELECT doc_consultfee || ',' || doc_consulttax || ',' || doc_feeacslno AS consultfee FROM doctor WHERE do_code = @p0", doctorCode)
        End Function
    End Class
End Namespace
