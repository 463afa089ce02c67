Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Declares no members, so an instance carries no data at all.
    ''' </summary>
    Public Class SchemeDTO
    End Class
End Namespace
