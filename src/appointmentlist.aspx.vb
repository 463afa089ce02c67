' Lists advance appointment bookings for one date and one doctor, and turns the checked bookings
' into revisit records. On the first request Page_Load sets the date to today and fills hidden
' fields: time or token mode, MRD serial number and the GST flag. Later postbacks read these
' fields. GetAppointmentDetails binds the repeater, and the search button calls it again. The
' convert button runs ValidAdmitted on each eligible checked row and stops at the first patient it
' blocks. SaveVisit then reads the same rows again with the same filter, builds one VisitDto per
' eligible row and saves them all in one SaveRevisitList call. Results reach the browser as
' ShowError client scripts.
Imports System.Data.Sql
Imports System.Data.SqlTypes
Imports System.Web
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Public Class AppointmentList
    Inherits System.Web.UI.Page

    Protected WithEvents txtAppDate As HtmlInputText
    Protected WithEvents hidDocCode As HtmlInputHidden
    ''' <summary>
    ''' Holds the result of CheckTokenorTime. When it is "T", GetSerialNo and SaveVisit use the
    ''' serial number and standby fields.
    ''' </summary>
    Protected WithEvents hdntimeortoken As HtmlInputHidden
    Protected WithEvents hfSerialNo As HtmlInputHidden
    Protected WithEvents hfStandby As HtmlInputHidden
    Protected WithEvents hdnMRDSerialNo As HtmlInputHidden
    Protected WithEvents hdnTaxRequired As HtmlInputHidden
    Protected WithEvents hdnPageAutoRefresh As HtmlInputHidden
    Protected WithEvents btnSearch As HtmlInputButton
    Protected WithEvents grdproced As Repeater
    Protected WithEvents divMessage As HtmlGenericControl
    Protected WithEvents btnConvert As HtmlInputButton
    Protected WithEvents btnClose As HtmlInputButton
    Protected WithEvents hidGST As HtmlInputHidden
    Protected WithEvents UpdatePanel1 As UpdatePanel

    ''' <summary>
    ''' The helpers are created once per page instance, so each request gets new instances.
    ''' </summary>
    Dim _genFun As New GenFunction
    Private _billing As New BillingBLL
    Private _dtDoctor As DataTable
    Private _sFilter As String = ""
    Dim _SettingsBLL As New SettingsBLL
    ''' <summary>
    ''' The session is checked first on every request, postbacks included, before any session value
    ''' such as HoCode is read.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genFun.CheckSession()
        Dim intAutoRefresh As Integer
        Dim _intAppID As Integer
        Dim _strHoCode As String = Session("HoCode")
        Dim cris As New Criteria
        If Not IsPostBack Then
            hdntimeortoken.Value = New RegistrationBLL().CheckTokenorTime("")
            ' The invariant culture fixes the dd/MM/yyyy text whatever the server culture is.
            ' GetAppointmentDetails parses it back with the same pattern, so the two formats must
            ' stay the same.
            txtAppDate.Value = DateTime.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)

            GetAppointmentDetails()
            Dim dtmulti As DataTable
            Dim dtRegistrationDetl = New RegistrationBLL().GetPatientRegistrationDetails()
            ' If the registration settings return no rows, hdnMRDSerialNo keeps its markup value.
            ' If yearly MRD serials are not required, it is set to empty.
            If dtRegistrationDetl.Rows.Count > 0 Then
                If dtRegistrationDetl.Rows(0)("OPC_MRDYEARLYSERNO_REQ").ToString() = "Y" Then
                    hdnMRDSerialNo.Value = New RegistrationBLL().GetMRDSerialno()
                Else
                    hdnMRDSerialNo.Value = ""
                End If
            End If
            cris.Clear()
            ' Filters the multi-hospital table to the current session hospital. The first row's
            ' MHC_GST goes into hidGST, and SaveVisit turns that into VSC_TAXREQ Y or N for each
            ' visit.
            cris.Add("MH_Code", "=", Session("HoCode"), " ")
            dtmulti = New MultiHospitalBLL().RetrieveAsDt(cris)
            If dtmulti IsNot Nothing Then
                hidGST.Value = dtmulti.Rows(0)("MHC_GST").ToString()
            End If
        End If
        'Start- Document Life Cycle Correction 
        intAutoRefresh = 0
        ' The app setting text is converted to Integer. Only a value of exactly 1 sets the
        ' auto-refresh flag that the client script reads. Any other number leaves
        ' hdnPageAutoRefresh unchanged.
        intAutoRefresh = ConfigurationManager.AppSettings("AppointmentListAutoRefresh")
        If (IsNothing(intAutoRefresh)) Then
            intAutoRefresh = 0
        End If
        If (intAutoRefresh = 1) Then
            'custome jscript internal for back button click
            hdnPageAutoRefresh.Value = "Y"
        End If
        'End- Document Life Cycle Correction 
    End Sub
    ''' <summary>
    ''' Reloads the booking list for the date in txtAppDate and the doctor in hidDocCode, then
    ''' toggles the empty-list message and the convert button on the client. The search and convert
    ''' paths and the first load all use it, so the list always shows current statuses.
    ''' </summary>
    Private Sub GetAppointmentDetails()
        Try
            Dim dtAppointmentDetails = New DataTable
            Dim objRegBLL As New RegistrationBLL
            Dim dtDoc As New DataTable
            Dim objDoc As New DoctorBLL
            Dim ddlsession As New DropDownList
            Dim appdate As Date
            _genFun.ConvertToDate(txtAppDate.Value, appdate, "dd/MM/yyyy")
            ' Passes the parsed date, the session hospital code and the trimmed doctor code. The
            ' other two filters are passed as empty strings.
            dtAppointmentDetails = objRegBLL.GetAdvanceBookedPatientList(appdate, CStr(Session("HoCode")), "", hidDocCode.Value.Trim(), "")
            dtAppointmentDetails.DefaultView.Sort = " CS_CODE  ,don_token"
            ' ToTable(True) keeps only distinct rows in the sorted order. Two identical rows from
            ' the query become one repeater item, ordered by session code and then by token.
            dtAppointmentDetails = dtAppointmentDetails.DefaultView.ToTable(True)
            If dtAppointmentDetails IsNot Nothing AndAlso dtAppointmentDetails.Rows.Count > 0 Then
                grdproced.DataSource = dtAppointmentDetails
                grdproced.DataBind()
                ' The selector matches the end of the client ID, which ASP.NET and Mono both end in
                ' DoctorContentPlaceHolder_divMessage. Renaming that placeholder or divMessage breaks
                ' the show and hide.
                _genFun.RunScript(Me, "  $('[id$=DoctorContentPlaceHolder_divMessage]').css('display', 'none');", True)
            Else
                ' With no bookings, the repeater is unbound so old rows vanish. The message is
                ' shown and the convert button is disabled in the browser.
                grdproced.DataSource = Nothing
                grdproced.DataBind()
                divMessage.Visible = True
                _genFun.RunScript(Me, "  $('[id$=DoctorContentPlaceHolder_divMessage]').css('display', 'block');", True)
                _genFun.RunScript(Me, "  $('[id$=DoctorContentPlaceHolder_btnConvert]').attr('disabled','disabled');", True)
            End If

        Catch ex As Exception
            ' Failures are only logged. No message is shown, and the repeater keeps what it last
            ' bound.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    Protected Sub btnSearch_ServerClick(sender As Object, e As EventArgs) Handles btnSearch.ServerClick
        GetAppointmentDetails()
    End Sub

    ''' <summary>
    ''' Counts in j the rows that are checked and have hdnConsfee "Y", status "Pending" and
    ''' hdptcmark other than "Y". For example, a checked row with status "Converted" is skipped and
    ''' not counted. SaveVisit repeats this exact filter, so any change must be made in both places.
    ''' </summary>
    Protected Sub btnConvert_ServerClick(sender As Object, e As EventArgs) Handles btnConvert.ServerClick
        Try
            Dim i As Integer
            Dim j As Integer = 0
            Dim chkcheckApp As CheckBox
            Dim rp As Repeater
            Dim strcheck As String
            Dim hdnAptno As String
            Dim strptcmark As String
            Dim bkslno As String
            Dim hdnPtNo As String
            Dim strStatus As String
            Dim ReturnMsg As String = ""
            If grdproced.Items.Count > 0 Then
                rp = grdproced
                For i = 0 To grdproced.Items.Count - 1
                    chkcheckApp = rp.Items(i).FindControl("chkcheckApp")
                    strcheck = CType(rp.Items(i).FindControl("hdnConsfee"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                    strStatus = CType(rp.Items(i).FindControl("hdnStatus"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                    strptcmark = CType(rp.Items(i).FindControl("hdptcmark"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                    bkslno = CType(rp.Items(i).FindControl("hdbkslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                    hdnPtNo = CType(rp.Items(i).FindControl("hdnPtNo"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                    If chkcheckApp.Checked = True And strcheck = "Y" And strStatus = "Pending" And strptcmark <> "Y" Then
                        ' ValidAdmitted returns True when the patient must be blocked. The first
                        ' blocked patient ends the whole conversion, so no visit is saved even for
                        ' rows that passed earlier.
                        If ValidAdmitted(hdnPtNo, ReturnMsg) = True Then
                            ' The message and patient number are JavaScript-encoded so quotes in
                            ' them cannot end the single-quoted ShowError argument.
                            _genFun.RunScript(Me, "ShowError('Warning','" & HttpUtility.JavaScriptStringEncode(ReturnMsg & " (" & hdnPtNo & ")") & "' );", False)
                            Exit Sub
                        End If
                        j = j + 1
                    End If
                Next
                ' Reached when no repeater row passed the filter, for example when every checked
                ' row is already converted.
                If j = 0 Then
                    RunScript("ShowError('Warning','Select atleast one booking.');")
                    Exit Sub
                End If

                ' SaveVisit shows its own success or failure message and reloads the list, so its
                ' return value is not used here.
                SaveVisit()
                rp = Nothing
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Fetches a serial number only in time mode "T" and only while hfSerialNo is empty. Once the
    ''' hidden field holds a value, that value is sent back with later postbacks and reused.
    ''' </summary>
    Public Sub GetSerialNo(ByVal doCode As String)
        Dim objRegBLL As RegistrationBLL

        Try
            objRegBLL = New RegistrationBLL()
            If hdntimeortoken.Value = "T" Then
                If hfSerialNo.Value = "" Then
                    hfSerialNo.Value = objRegBLL.GetSerialNo(DateTime.Now.Date(), Session("hocode"), Session("OPDCode"), doCode)
                End If
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try
    End Sub
    ''' <summary>
    ''' For each eligible row, loads the booking and builds a VisitDto from the booking, receipt
    ''' detail, registration settings, doctor fee and visit key result. All the visits go to
    ''' SaveRevisitList in one call. Errors are turned into client warnings by the codes their inner
    ''' exception carries.
    ''' </summary>
    Private Function SaveVisit() As Boolean
        Dim TopInsuranceDto As TopInsuranceDto
        Dim objRegBLL As RegistrationBLL
        Dim objAppBLL As AppointmentBLL
        Dim objPatientlist As VisitDto
        Dim objPatientlist1 As VisitDto
        Dim objVisitDto As VisitDto
        Dim objReceiptDTO As ReceiptDTO
        Dim objSqlTrans As SqlClient.SqlTransaction
        Dim objSchemeDTO As SchemeDTO
        Dim MmCode As String = Session("OPDCode")
        Dim strRegFee As String = ""
        Dim StrvtcFee As String = ""
        Dim StrvtcTax As String = ""
        Dim intRegfeeAcslno As Integer = 0
        Dim intvtcfeeAcslno As Integer = 0
        Dim intvtctaxAcslno As Integer = 0
        Dim aRet As ArrayList
        Dim aRetAcslno As ArrayList
        Dim aRpcBillslno As ArrayList
        Dim aRpcTaxslno As ArrayList
        Dim objGenFun As GenFunction
        Dim objHospitalSettingsDto As HospitalSettingsDto
        Dim strError As String = "success"
        Dim lstReceiptDto As List(Of ReceiptDTO)
        Dim lstVisitDto As List(Of VisitDto)
        Dim sortId As Integer = 10
        Dim objRegistrationBLL As RegistrationBLL
        Dim objSettingsBLL As SettingsBLL
        Dim TopInsuranceDto1 As TopInsuranceDto
        Dim objVisitDto1 As VisitDto
        Dim curDdate As Date
        Dim arr() As String
        Dim appdate As Date
        Dim appslNo As String
        Dim dAppdate As Date
        Dim cris As Criteria
        Dim dtAppointmentDetails As DataTable
        Dim objAppointmentBLL As AppointmentBLL
        Dim blnSave As Boolean = False
        Dim telecons As String = "N"
        Dim Result As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim chkcheckApp As CheckBox
        Dim strcheck As String
        Dim hdnAptno As String
        Dim strptcmark As String
        Dim strStatus As String
        Dim doccode As String
        Dim Ptno As String
        Dim bkslno As String
        Dim hdnPtNo As String
        Dim dtdoctor As DataTable
        Dim objDocBLL As DoctorBLL
        Dim strAcslno As String
        Dim fee As Double
        Dim tax As Double
        Dim Billno As String
        Dim dtRegDetl As DataTable
        Dim lastvisitdate As String
        Dim lastvisitdate1 As Date
        Dim dtRegistrationDetl As DataTable
        Dim dtpat As DataTable
        Dim Cresult As String
        Dim dtDocDetl As DataTable
        Dim ProcessDate As Date
        Dim strLastvisitDate As Date
        Dim ProcessDate1 As Date
        Try
            objRegBLL = New RegistrationBLL
            TopInsuranceDto = New TopInsuranceDto
            objVisitDto = New VisitDto
            objReceiptDTO = New ReceiptDTO
            objGenFun = New GenFunction
            curDdate = Nothing
            objSqlTrans = Nothing
            appslNo = ""
            hdnAptno = ""
            j = 0
            aRet = New ArrayList
            aRetAcslno = New ArrayList
            aRpcBillslno = New ArrayList
            aRpcTaxslno = New ArrayList
            objSettingsBLL = New SettingsBLL()
            objGenFun.CheckSession()
            objHospitalSettingsDto = New HospitalSettingsDto
            strError = "success"
            lstReceiptDto = New List(Of ReceiptDTO)
            lstVisitDto = New List(Of VisitDto)
            cris = New Criteria
            dtAppointmentDetails = New DataTable
            objAppointmentBLL = New AppointmentBLL
            telecons = "N"
            blnSave = False
            arr = Nothing
            doccode = ""
            lastvisitdate = ""
            cris.Clear()
            bkslno = ""
            dtRegDetl = Nothing

            ' Reads the row values from the posted repeater items, not from the database, so the
            ' filter sees what the user submitted.
            For i = 0 To grdproced.Items.Count - 1
                objVisitDto = New VisitDto
                bkslno = CType(grdproced.Items(i).FindControl("hdbkslno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                chkcheckApp = grdproced.Items(i).FindControl("chkcheckApp")
                strcheck = CType(grdproced.Items(i).FindControl("hdnConsfee"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                strStatus = CType(grdproced.Items(i).FindControl("hdnStatus"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                strptcmark = CType(grdproced.Items(i).FindControl("hdptcmark"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()
                hdnPtNo = CType(grdproced.Items(i).FindControl("hdnPtNo"), System.Web.UI.HtmlControls.HtmlInputHidden).Value.ToString().Trim()

                If chkcheckApp.Checked = True And strcheck = "Y" And strStatus = "Pending" And strptcmark <> "Y" Then

                    If (Trim(bkslno).Length > 0) Then
                        cris.Clear()
                        ' Looks up the booking by its serial number and the session's local
                        ' hospital code. That row supplies the date, patient, doctor, session and
                        ' receipt serial used below.
                        cris.Add("ApBk_SLNO", "=", bkslno, "And")
                        cris.Add("ApBk_LocalHospitalCode", "=", Session("HoCode"), "")
                        dtAppointmentDetails = objAppointmentBLL.RetrieveAsDt(cris)
                        If dtAppointmentDetails.Rows.Count > 0 Then
                            telecons = dtAppointmentDetails.Rows(0).Item("ADC_TELECONSULT").ToString()
                            objVisitDto.telecons = telecons
                        End If
                    End If
                    appslNo = ""
                    doccode = ""
                    ' The hospital settings are read again for every row. Their DefaultPatientType
                    ' goes to the doctor fee lookup.
                    objHospitalSettingsDto = _SettingsBLL.GetHospitalSettings()
                    With objVisitDto
                        _genFun.ConvertToDate(dtAppointmentDetails.Rows(0).Item("APBK_CAPPDATE"), appdate, "dd/MM/yyyy")
                        ' The date part comes from the booked appointment date. The time part is
                        ' the server clock at conversion time, in 12-hour form with AM/PM.
                        .VisitDate = appdate & " " & TimeOfDay.ToString("hh:mm:ss tt")
                        .PatientNo = dtAppointmentDetails.Rows(0).Item("APBK_PTNO").ToString()
                    End With
                    With objVisitDto
                        objVisitDto.DoctorCode = dtAppointmentDetails.Rows(0).Item("APBK_DOCTORCODE").ToString()
                        objVisitDto.cs_Code = dtAppointmentDetails.Rows(0).Item("APBK_SESSIONCODE").ToString()
                        .HospitalCode = Session("HoCode")

                        .UserCode = Session("UserCode")
                        .us_Code = Session("UserCode")
                        .cn_Code = Session("OpCounter")
                        .vsc_Type = "D"
                        ' RPC_SLNO also keys the receipt detail lookup below, so the visit and its
                        ' receipt data come from the same receipt.
                        .rpc_sLno = dtAppointmentDetails.Rows(0).Item("RPC_SLNO")
                        ' These are the web server's host name and process user, not the browser
                        ' user's machine.
                        .vsc_Machine = System.Net.Dns.GetHostName
                        .vsc_OsUser = System.Environment.UserName
                        objVisitDto.vsc_Module = "OP"
                        .vsc_InHouse = "N"
                        .NewInsurance = False
                        .InsuranceNo = ""
                        .SchemeCode = ""
                        .App_BkSlno = bkslno
                        .telecons = telecons
                        .pt_No = dtAppointmentDetails.Rows(0).Item("APBK_PTNO").ToString()
                        objVisitDto.vsc_OpdCode = CStr(Session("OPDCode"))

                    End With
                    objReceiptDTO.MultiHospitalCode = CStr(Session("HOCode"))
                    objReceiptDTO.Us_Code = CStr(Session("UserCode"))
                    dtRegDetl = objRegBLL.OPReceiptDetail(dtAppointmentDetails.Rows(0).Item("RPC_SLNO").ToString(), objVisitDto.PatientNo, "")
                    If dtRegDetl IsNot Nothing AndAlso dtRegDetl.Rows.Count > 0 Then
                        ' If any receipt line has code CN, the consultation fee counts as renewed.
                        ' For example, lines RG and CN give "Y", and a lone RG gives "N".
                        If (dtRegDetl.Select("rpc_code='CN'").Count > 0) Then
                            objVisitDto.vsc_confeeRenewd = "Y"
                        Else
                            objVisitDto.vsc_confeeRenewd = "N"
                        End If
                    End If
                    If hdntimeortoken.Value = "T" Then
                        ' Val reads the leading number of the hidden field. "12" gives 12 and an
                        ' empty field gives 0. An empty standby field defaults to "N".
                        objVisitDto.vsn_SerialNo = Val(hfSerialNo.Value)
                        objVisitDto.ptc_StandBy = If(hfStandby.Value = "", "N", hfStandby.Value)
                    End If
                    objVisitDto.vsc_Type = "D"
                    ' These read the first receipt detail row. Its scheme code also feeds the
                    ' doctor fee lookup.
                    objReceiptDTO.Rpc_Cacr = dtRegDetl.Rows(0).Item("RPC_CACR").ToString()
                    objReceiptDTO.Sc_Code = dtRegDetl.Rows(0).Item("sc_code").ToString()
                    objVisitDto.SchemeCode = dtRegDetl.Rows(0).Item("sc_code").ToString()
                    objReceiptDTO.APBK_BKSLNO = bkslno
                    lastvisitdate = New RegistrationBLL().GetLastVisitDetl(objVisitDto.pt_No)
                    ' The last visit date is parsed with a 24-hour pattern, unlike the dd/MM/yyyy
                    ' date used for the appointment.
                    _genFun.ConvertToDate(lastvisitdate, strLastvisitDate, "dd/MM/yyyy HH:mm:ss")
                    dtRegistrationDetl = New RegistrationBLL().GetPatientRegistrationDetails()
                    If (dtRegistrationDetl.Rows.Count > 0) Then
                        dtpat = objRegBLL.GetPatientById(objVisitDto.pt_No, "", "", "", "", "")
                        If dtRegistrationDetl.Rows(0)("OPC_MRDYEARLYSERNO_REQ").ToString() = "Y" Then
                            ' When yearly MRD serials are required, a patient whose last visit
                            ' fell in an earlier calendar year gets a new serial, but only if the
                            ' reset flag is "Y". Otherwise the stored serial is reused, and a new
                            ' one is fetched only if the stored one is blank.
                            If (strLastvisitDate.Year < Date.Today.Year) And (dtRegistrationDetl.Rows(0)("OPC_RESETMRDYEARLYSERNO").ToString() = "Y") Then
                                objVisitDto.PTC_MRDSERNO = objRegBLL.GetMRDSerialno()
                            Else
                                objVisitDto.PTC_MRDSERNO = IIf(IsDBNull(dtpat.Rows(0)("PTC_MRDSERNO")), "", dtpat.Rows(0)("PTC_MRDSERNO"))
                                If objVisitDto.PTC_MRDSERNO.Trim = "" Then
                                    objVisitDto.PTC_MRDSERNO = objRegBLL.GetMRDSerialno()
                                End If
                            End If
                        Else
                            ' Without yearly serials, the patient's stored MRD serial is copied,
                            ' and a database null becomes an empty string.
                            objVisitDto.PTC_MRDSERNO = IIf(IsDBNull(dtpat.Rows(0)("PTC_MRDSERNO")), "", dtpat.Rows(0)("PTC_MRDSERNO"))
                        End If
                    End If

                    objReceiptDTO.Rpc_Cancel = ""
                    objVisitDto.vsc_Cancel = ""
                    objVisitDto.VSC_REFREQHOCODE = ""
                    ProcessDate1 = Nothing
                    ' Built the same way as VisitDate: the booked date plus the current server
                    ' time.
                    objVisitDto.VSD_DATE = appdate & " " & TimeOfDay.ToString("hh:mm:ss tt")
                    objVisitDto.VisitSlNo = ""
                    objVisitDto.VisitSlNoUnique = ""
                    objVisitDto.Vsc_Mlcode = ""
                    objDocBLL = New DoctorBLL()
                    dtdoctor = New DataTable
                    ' The fee lookup uses the patient, doctor, appointment date, scheme, default
                    ' patient type and hospital, plus the fixed arguments "D" and "N".
                    dtdoctor = objDocBLL.GetDoctorFee(objVisitDto.pt_No, objVisitDto.DoctorCode, "", appdate, objVisitDto.SchemeCode, objHospitalSettingsDto.DefaultPatientType, Session("HOCODE"), "D", "N")
                    ' ConsultFee is a comma-separated string, and its third part becomes
                    ' vsc_ActSlNo. For example, "a,b,c" gives "c", so the value needs at least
                    ' three parts.
                    arr = dtdoctor.Rows(0).Item("ConsultFee").Split(",")
                    objVisitDto.vsc_ActSlNo = arr(2)
                    objVisitDto.vsc_Type = "D"
                    objVisitDto.InsuranceNo = ""
                    objVisitDto.isseparatebill = ""
                    ' hidGST was set in Page_Load from the hospital's MHC_GST.
                    If hidGST.Value = "Y" Then
                        objVisitDto.VSC_TAXREQ = "Y"
                    Else
                        objVisitDto.VSC_TAXREQ = "N"
                    End If

                    objVisitDto.VRQ_SLNO = ""
                    objVisitDto.VSC_ECCODE = 0
                    objVisitDto.VSC_ECCODE_START = 0
                    objVisitDto.VisitSlNoUnique = ""
                    objVisitDto.PatientNo = objVisitDto.pt_No
                    objVisitDto.userRemarks = ""
                    Cresult = ""
                    Cresult = objRegBLL.VisitkeyGeneration(objVisitDto.DoctorCode, objVisitDto.pt_No, objVisitDto.cs_Code, "", _genFun.GetClientIPAddress())
                    ' A key generation result of "success" or "G" is stored as "Y". Any other
                    ' result is passed through unchanged in VisitKeyGeneration.
                    If Cresult = "success" Or Cresult = "G" Then
                        Cresult = "Y"
                    End If

                    objVisitDto.VisitKeyGeneration = Cresult
                    ' Only rows that passed the filter are added. objVisitDto is replaced at the
                    ' start of each iteration, so ineligible rows leave nothing in the list.
                    lstVisitDto.Add(objVisitDto)
                End If

            Next

            ' The single DTO passed here is the one built for the last repeater row. If that row
            ' was ineligible, it is a fresh, unfilled VisitDto.
            blnSave = objRegBLL.SaveRevisitList(objVisitDto, lstVisitDto)

            ' The list is reloaded on both success and failure, so converted bookings show their
            ' new status.
            If blnSave Then
                _genFun.RunScript(Me, "ShowError('Info','Data saved successfully')", True)
                GetAppointmentDetails()
            Else
                _genFun.RunScript(Me, "ShowError('Info','Visit conversion failed')", True)
                GetAppointmentDetails()
            End If
        Catch ex As Exception
            ' The inner exception's message serves as an error code. Validation shows the outer
            ' message, DuplicateToken and BlockedToken show fixed warnings, and any other error says
            ' that the conversion failed. Every error is logged.
            If Not IsNothing(ex.InnerException) Then
                If ex.InnerException.Message = "Validation" Then
                    RunScript("ShowError('Warning','" & HttpUtility.JavaScriptStringEncode(ex.Message) & "');$('#cmbPaymentType').removeAttr('disabled');", True)
                End If
                If ex.InnerException.Message = "DuplicateToken" Then
                    RunScript("ShowError('Warning','Token already taken');", True)
                End If
                If ex.InnerException.Message = "BlockedToken" Then
                    RunScript("ShowError('Warning','Token Blocked');", True)
                End If

            End If
            ' This condition is the reverse of the three checks above, so each failure shows
            ' exactly one warning.
            If IsNothing(ex.InnerException) OrElse Array.IndexOf({"Validation", "DuplicateToken", "BlockedToken"}, ex.InnerException.Message) < 0 Then
                RunScript("ShowError('Warning','Visit conversion failed');", True)
            End If
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            ' The return value is set only on this path.
            SaveVisit = False

        End Try

    End Function
    ''' <summary>
    ''' When addScriptTag is True, wraps the script so it runs once the DOM is ready. Registering
    ''' through ScriptManager lets it run after UpdatePanel partial postbacks as well as full ones.
    ''' The key is the timestamp to the second plus a random Rnd value, so several scripts
    ''' registered in one request do not share a key.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(),
                    DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500),
                    Script,
                    True)
    End Sub
    ''' <summary>
    ''' Returns True with ReturnMsg set when the patient must be blocked. The checks run in order
    ''' and the first failure wins: unknown patient number, an entry in the death register, then
    ''' admission. The admission check runs only if the registration settings set opc_admisschk to
    ''' "Y".
    ''' </summary>
    Private Function ValidAdmitted(ByVal PatientNo As String, ByRef ReturnMsg As String) As Boolean
        Dim strcheck As String
        Dim dtRegDetl As DataTable = New DataTable
        Dim strCheckDeath As String
        Dim objRegBLL As RegistrationBLL
        Dim patientCheck As String = ""
        Dim IsAdmitChk As String
        Dim ReturnValue As String = ""
        Dim IsValidRegNo As Boolean = False
        objRegBLL = New RegistrationBLL
        strcheck = objRegBLL.CheckValidOpNumber(PatientNo)
        ' The lookup reports a missing patient as the text "False" or "0".
        If strcheck = "False" Or strcheck = "0" Then
            ReturnMsg = "No patient found "
            ValidAdmitted = True
            Exit Function
        End If

        strCheckDeath = objRegBLL.CheckDeathOfPatient(PatientNo, 0)
        ' Any result other than "0" counts as a death register entry.
        If strCheckDeath <> "0" Then
            IsValidRegNo = True
            ReturnMsg = "Already entered in death register. Cannot enter."
            ValidAdmitted = True
            Exit Function
        End If
        dtRegDetl = New RegistrationBLL().GetPatientRegistrationDetails()
        If (dtRegDetl.Rows.Count > 0) Then
            IsAdmitChk = dtRegDetl.Rows(0)("opc_admisschk").ToString()
            If IsAdmitChk = "Y" Then
                patientCheck = New RegistrationBLL().CheckPatientAdmittedStatus(PatientNo)
                ' Any admitted status other than "N" blocks the patient.
                If patientCheck <> "N" Then
                    ReturnMsg = "Patient admitted"
                    ValidAdmitted = True
                    Exit Function
                End If
            End If
        End If
        ' Every earlier check that sets IsValidRegNo also exits the function, so reaching this
        ' line returns False and the patient is allowed.
        ValidAdmitted = IsValidRegNo
    End Function

End Class
