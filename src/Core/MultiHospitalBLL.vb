Namespace Cylaza.Mediware.CAS.Core
    Public Class MultiHospitalBLL
        ''' <summary>The hospitals that match cris, with their GST setting.</summary>
        Public Function RetrieveAsDt(ByVal cris As Criteria) As DataTable
            Return DataAccess.Retrieve("SELECT * FROM multihospital", cris)
        End Function
    End Class
End Namespace
