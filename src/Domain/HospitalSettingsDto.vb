Namespace Cylaza.Mediware.CAS.Domain
    Public Class HospitalSettingsDto
        ''' <summary>
        ''' Filled by SettingsBLL.GetHospitalSettings from opc_defaultpatienttype; empty when that
        ''' value is unset.
        ''' </summary>
        Public Property DefaultPatientType As String
    End Class
End Namespace
