Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Declares no members, so an instance holds no state.
    ''' </summary>
    Public Class TopInsuranceDto
    End Class
End Namespace
