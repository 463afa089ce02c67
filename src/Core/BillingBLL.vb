Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Billing of the OP desk. The appointment list only creates it.</summary>
    Public Class BillingBLL
    End Class
End Namespace
