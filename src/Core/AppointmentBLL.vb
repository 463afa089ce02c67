Namespace Cylaza.Mediware.CAS.Core
    Public Class AppointmentBLL
        ''' <summary>The advance bookings that match cris, with their receipt serial and teleconsult flag.</summary>
        Public Function RetrieveAsDt(ByVal cris As Criteria) As DataTable
            Return DataAccess.Retrieve("SELECT * FROM appointmentbooking", cris)
        End Function
    End Class
End Namespace
