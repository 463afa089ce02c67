Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class SettingsBLL
        ''' <summary>
        ''' With no opsettings row, GetValue returns DBNull, which Convert.ToString turns into an
        ''' empty DefaultPatientType.
        ''' </summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Return New HospitalSettingsDto With {
                .DefaultPatientType = Convert.ToString(DataAccess.GetValue("SELECT opc_defaultpatienttype FROM opsettings"))}
        End Function
    End Class
End Namespace
