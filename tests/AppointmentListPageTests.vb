Imports System.Configuration
Imports System.IO

''' <summary>The jobs of the appointment list, through HTTP against the page that test.sh serves.</summary>
Public Class AppointmentListPageTests
    ''' <summary>
    ''' The whole list of the default signed-in hospital as Browser.Rows renders it; tests compare
    ''' against it to show that other hospitals, other days and cancelled bookings add no rows.
    ''' </summary>
    Private Const Everyone As String = "P1001 Pending+,P1002 Pending+,P1006 Pending,P1003 Pending+,P1004 Pending+,P1005 Pending+"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts from the data TestDb.Reset
    ''' restores.
    ''' </summary>
    Public Sub New()
        TestDb.Reset()
    End Sub

    ''' <summary>
    ''' Builds one posted form field, named with Browser.Prefix or with a row prefix from RowOf.
    ''' </summary>
    Private Shared Function Change(ByVal name As String, ByVal value As String) As KeyValuePair(Of String, String)
        Return New KeyValuePair(Of String, String)(name, value)
    End Function

    <Fact>
    Public Sub OpeningWithoutSignInGoesToSignIn()
        Dim visitor As New Browser
        visitor.Open("/OP/AppointmentList.aspx")
        ' CheckSession finds no HoCode and redirects with the raw URL passed through
        ' HttpUtility.UrlEncode, which writes each slash as %2f.
        Assert.EndsWith("/Login.aspx?ReturnUrl=%2fOP%2fAppointmentList.aspx", visitor.Url)
    End Sub

    <Fact>
    Public Sub OpeningListsTodaysLiveBookingsOfTheHospitalBySessionThenToken()
        ' The added bookings are at H02, for tomorrow, and cancelled, so none of them may change
        ' the list.
        TestDb.Execute("INSERT INTO multihospital VALUES ('H02', 'Town Clinic', 'N');
            INSERT INTO appointmentbooking (apbk_localhospitalcode, apbk_cappdate, apbk_ptno, apbk_doctorcode, apbk_sessioncode, apbk_token, apbk_cancel, adc_consultfee) VALUES
            ('H02', CURRENT_DATE, 'P1002', 'D01', 'S1', 9, 'N', 'Y'), ('H01', CURRENT_DATE + 1, 'P1002', 'D01', 'S1', 8, 'N', 'Y'),
            ('H01', CURRENT_DATE, 'P1006', 'D01', 'S1', 7, 'Y', 'Y')")
        Dim visitor = Browser.SignedIn()
        Assert.Equal(Everyone, String.Join(",", visitor.Rows()))
        Assert.Contains("Anil Joseph", visitor.Html)
        Assert.Contains("Dr. Ravi Kumar", visitor.Html)
        Assert.Contains("17 Market Road", visitor.Html)
        Assert.Contains(">Token", visitor.Html)
        Assert.Equal("Y", visitor.FieldValue("hidGST"))

        ' Mode N shows booking times instead of tokens, and the markup put into the names and the
        ' address checks that database text comes out HTML-encoded.
        TestDb.Execute("UPDATE opsettings SET opc_tokenortime = 'N'; UPDATE doctor SET doc_name = 'Dr. <i>Asha</i>' WHERE do_code = 'D01';
            UPDATE patient SET ptc_name = 'Anil <b>Joseph</b>', ptc_add1 = '12 <u>Beach</u> Road' WHERE pt_no = 'P1001'")
        Dim html = Browser.SignedIn().Html
        Assert.Contains("09:15", html)
        Assert.Contains("Anil &lt;b&gt;Joseph&lt;/b&gt;", html)
        Assert.Contains("Dr. &lt;i&gt;Asha&lt;/i&gt;", html)
        Assert.Contains("12 &lt;u&gt;Beach&lt;/u&gt; Road", html)
    End Sub

    <Fact>
    Public Sub NoBookingsShowsTheMessageAndDisablesConvert()
        TestDb.Execute("INSERT INTO multihospital VALUES ('H02', 'Town Clinic', 'N')")
        Dim visitor = Browser.SignedIn("H02")
        ' H02 has no bookings today, so the page shows its message block and disables the convert
        ' button through scripts in its output.
        Assert.Empty(visitor.Rows())
        Assert.Contains("$('[id$=DoctorContentPlaceHolder_divMessage]').css('display', 'block')", visitor.Html)
        Assert.Contains("$('[id$=DoctorContentPlaceHolder_btnConvert]').attr('disabled','disabled')", visitor.Html)
    End Sub

    <Fact>
    Public Sub SearchListsTheDoctorOfTheDoctorBoxOrEveryone()
        Dim visitor = Browser.SignedIn()
        ' D02 narrows the list through the doctorCode filter of GetAdvanceBookedPatientList; an
        ' empty code lists every doctor again.
        visitor.PostBack("btnSearch", Change(Browser.Prefix & "hidDocCode", "D02"))
        Assert.Equal("P1006 Pending,P1003 Pending+,P1004 Pending+", String.Join(",", visitor.Rows()))
        visitor.PostBack("btnSearch", Change(Browser.Prefix & "hidDocCode", ""))
        Assert.Equal(Everyone, String.Join(",", visitor.Rows()))
    End Sub

    <Fact>
    Public Sub ConvertSavesTheTickedBookingsAsVisits()
        Dim visitor = Browser.SignedIn()
        visitor.PostBack("btnConvert", visitor.Ticks("P1001", "P1002", "P1005"))
        Assert.Contains("ShowError('Info','Data saved successfully')", visitor.Html)
        Assert.Equal("P1001 Arrived,P1002 Arrived,P1006 Pending,P1003 Pending+,P1004 Pending+,P1005 Pending+", String.Join(",", visitor.Rows()))
        ' The saved columns of each visit in order, so any change in what the page puts into
        ' VisitDto shows here; the last value is vsn_token, which SaveRevisitList copies from the
        ' booking.
        Assert.Equal("P1001 D01 S1 H01 OPD1 U1 C1 R1 GEN 4101 Y Y Y 1 | P1002 D01 S1 H01 OPD1 U1 C1 R2 GEN 4101 Y N Y 2",
                     TestDb.Execute("SELECT string_agg(concat_ws(' ', vsc_ptno, vsc_doctorcode, vsc_sessioncode, vsc_hospitalcode, vsc_opdcode, vsc_usercode, " &
                                    "vsc_counter, rpc_slno, sc_code, vsc_actslno, vsc_taxreq, vsc_confeerenewd, vsc_visitkey, vsn_token), ' | ' ORDER BY vsc_ptno) " &
                                    "FROM visit WHERE vsc_visitdate::date = CURRENT_DATE"))
    End Sub

    ''' <summary>Another desk changes the database after the list is shown; the refused convert leaves it as it was.</summary>
    <Theory>
    <InlineData("", "", "Select atleast one booking.")>
    <InlineData("", "P1001 P1003", "Already entered in death register. Cannot enter. (P1003)")>
    <InlineData("", "P1004", "Patient admitted (P1004)")>
    <InlineData("INSERT INTO visit (vsc_app_bkslno, vsc_ptno, vsc_doctorcode, vsc_hospitalcode, vsc_visitdate) VALUES (2, 'P1002', 'D01', 'H01', now())",
                "P1001 P1002", "Booking 2 of patient P1002 is already converted to a visit.")>
    <InlineData("INSERT INTO visit (vsn_token, vsc_ptno, vsc_doctorcode, vsc_hospitalcode, vsc_visitdate) VALUES (2, 'P1006', 'D01', 'H01', now())",
                "P1001 P1002", "Token already taken")>
    <InlineData("INSERT INTO blockedtoken VALUES ('D01', CURRENT_DATE, 2)", "P1001 P1002", "Token Blocked")>
    <InlineData("UPDATE appointmentbooking SET apbk_cancel = 'Y' WHERE apbk_slno = 2", "P1001 P1002", "Visit conversion failed")>
    Public Sub ConvertRefusalsLeaveTheDatabaseAsItWas(ByVal otherDesk As String, ByVal ticked As String, ByVal message As String)
        Dim visitor = Browser.SignedIn()
        ' otherDesk runs after the list is rendered, so only the checks made at convert time can
        ' catch it.
        If otherDesk <> "" Then TestDb.Execute(otherDesk)
        Dim before As String = TestDb.Snapshot()
        visitor.PostBack("btnConvert", visitor.Ticks(ticked.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)))
        ' Refusals show Warning; the cancelled booking, whose message begins with Visit, shows
        ' Info, because SaveRevisitList returns False there instead of throwing.
        Assert.Contains("ShowError('" & If(message.StartsWith("Visit"), "Info", "Warning") & "','" & message & "'", visitor.Html)
        ' Equal snapshots show that a visit inserted for an earlier ticked booking is rolled back
        ' too, since SaveRevisitList commits only after the whole list.
        Assert.Equal(before, TestDb.Snapshot())
    End Sub

    <Fact>
    Public Sub ConvertChecksThatThePatientExistsAndTheAdmissionOnlyWhenAsked()
        Dim visitor = Browser.SignedIn()
        ' P1001's hidden patient number is replaced with P9999, so the convert reports that no
        ' such patient exists.
        visitor.PostBack("btnConvert", visitor.Ticks("P1001").Concat({Change(visitor.RowOf("P1001") & "hdnPtNo", "P9999")}).ToArray())
        Assert.Contains("ShowError('Warning','No patient found  (P9999)'", visitor.Html)
        ' With opc_admisschk set to N, the admitted P1004 that the theory refuses now converts.
        TestDb.Execute("UPDATE opsettings SET opc_admisschk = 'N'")
        visitor.PostBack("btnConvert", visitor.Ticks("P1004"))
        Assert.Contains("Data saved successfully", visitor.Html)
    End Sub

    <Fact>
    Public Sub ConvertGivesNewYearlyMRDNumbersThatDoNotCollide()
        TestDb.Execute("UPDATE opsettings SET opc_admisschk = 'N'; UPDATE patient SET ptc_mrdserno = '2026/00007' WHERE pt_no = 'P1002';
            INSERT INTO visit (vsc_ptno, vsc_doctorcode, vsc_hospitalcode, vsc_visitdate) VALUES ('P1002', 'D02', 'H01', now())")
        Dim visitor = Browser.SignedIn()
        Dim year As Integer = Date.Today.Year
        ' GetMRDSerialno previews max(ms_lastno) + 1 for this year without taking it, so 00042
        ' means this year's counter stands at 41.
        Assert.Equal(year & "/00042", visitor.FieldValue("hdnMRDSerialNo"))
        ' Though the page previews 00042, IssueMRDSerialno hands P1001 number 42 and P1004 number
        ' 43 inside the transaction, so they do not collide; P1002 keeps its stored number.
        visitor.PostBack("btnConvert", visitor.Ticks("P1001", "P1002", "P1004"))
        Assert.Equal("P1001 " & year & "/00042 | P1002 2026/00007 | P1004 " & year & "/00043",
                     TestDb.Execute("SELECT string_agg(vsc_ptno || ' ' || ptc_mrdserno, ' | ' ORDER BY vsc_ptno) FROM visit WHERE vsc_app_bkslno IS NOT NULL"))
        Assert.Equal("4 | P1001=" & year & "/00042,P1002=2026/00007,P1003=,P1004=" & year & "/00043,P1005=,P1006= | 43", TestDb.Snapshot())

        ' With yearly MRD serials switched off in opsettings, the page leaves hdnMRDSerialNo
        ' empty.
        TestDb.Execute("UPDATE opsettings SET opc_mrdyearlyserno_req = 'N'")
        Assert.Equal("", Browser.SignedIn().FieldValue("hdnMRDSerialNo"))
    End Sub

    <Fact>
    Public Sub ThePageCarriesAutoRefreshAndTheCloseTarget()
        Dim visitor = Browser.SignedIn()
        Assert.Equal("Y", visitor.FieldValue("hdnPageAutoRefresh"))
        Assert.Contains("var strFrom = '/OP/Home.aspx';", visitor.Html)
    End Sub

    <Fact>
    Public Sub CaughtErrorsAreLogged()
        Dim log As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("LogFile"))
        ' The file's length before the convert is the offset used below, so only text this test
        ' appended is searched; a missing file counts as zero.
        Dim logged As Integer = If(File.Exists(log), File.ReadAllText(log).Length, 0)
        Dim visitor = Browser.SignedIn()
        ' Removing receipt line R1 after the list is shown makes P1001's convert fail with an
        ' error that the page logs with Method : SaveVisit.
        TestDb.Execute("DELETE FROM receiptline WHERE rpc_slno = 'R1'")
        visitor.PostBack("btnConvert", visitor.Ticks("P1001"))
        Assert.Contains("Method : SaveVisit", File.ReadAllText(log).Substring(logged))
    End Sub
End Class
