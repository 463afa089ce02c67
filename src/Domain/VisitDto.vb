Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>One outpatient visit as the appointment list hands it to RegistrationBLL.SaveRevisitList.</summary>
    Public Class VisitDto
        Public Property VisitSlNo As String
        Public Property VisitSlNoUnique As String
        ''' <summary>
        ''' Saved as vsc_visitdate; the duplicate-token check and GetSerialNo compare that column by
        ''' its date part only.
        ''' </summary>
        Public Property VisitDate As Date
        Public Property VSD_DATE As Date
        Public Property PatientNo As String
        ''' <summary>
        ''' SaveRevisitList takes the patient from this property for the MRD lookup, the MRD update
        ''' and vsc_ptno.
        ''' </summary>
        Public Property pt_No As String
        Public Property DoctorCode As String
        Public Property cs_Code As String
        Public Property HospitalCode As String
        Public Property UserCode As String
        Public Property us_Code As String
        ''' <summary>
        ''' Saved as vsc_counter.
        ''' </summary>
        Public Property cn_Code As String
        Public Property vsc_Type As String
        Public Property rpc_sLno As String
        Public Property vsc_Machine As String
        Public Property vsc_OsUser As String
        Public Property vsc_Module As String
        Public Property vsc_InHouse As String
        Public Property NewInsurance As Boolean
        Public Property InsuranceNo As String
        Public Property SchemeCode As String
        ''' <summary>
        ''' Booking serial kept as text; SaveRevisitList converts it with CInt, so text that is not
        ''' an integer throws and the transaction is never committed.
        ''' </summary>
        Public Property App_BkSlno As String
        Public Property telecons As String
        Public Property vsc_OpdCode As String
        Public Property vsc_confeeRenewd As String
        Public Property vsn_SerialNo As Integer
        Public Property ptc_StandBy As String
        ''' <summary>
        ''' When non-empty and unlike the patient's stored number, SaveRevisitList overwrites it
        ''' with the next yearly serial, such as the year followed by /00043, and stores that on the
        ''' patient.
        ''' </summary>
        Public Property PTC_MRDSERNO As String
        Public Property vsc_Cancel As String
        Public Property VSC_REFREQHOCODE As String
        Public Property Vsc_Mlcode As String
        Public Property vsc_ActSlNo As String
        Public Property isseparatebill As String
        Public Property VSC_TAXREQ As String
        Public Property VRQ_SLNO As String
        Public Property VSC_ECCODE As Integer
        Public Property VSC_ECCODE_START As Integer
        Public Property userRemarks As String
        ''' <summary>
        ''' Saved as vsc_visitkey.
        ''' </summary>
        Public Property VisitKeyGeneration As String
    End Class
End Namespace
