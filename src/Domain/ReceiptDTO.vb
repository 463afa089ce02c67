Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>The receipt side of a visit conversion.</summary>
    Public Class ReceiptDTO
        ''' <summary>
        ''' Plain string properties with no validation, so any conversion to numbers or flags
        ''' happens where the values are read.
        ''' </summary>
        Public Property MultiHospitalCode As String
        Public Property Us_Code As String
        Public Property Rpc_Cacr As String
        Public Property Sc_Code As String
        Public Property APBK_BKSLNO As String
        Public Property Rpc_Cancel As String
    End Class
End Namespace
