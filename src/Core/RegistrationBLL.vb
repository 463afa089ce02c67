Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Patients, their advance bookings and their outpatient visits.</summary>
    Public Class RegistrationBLL
        ''' <summary>The OP settings' token-or-time mode: Y (token), T (time with serial numbers) or N (time).</summary>
        Public Function CheckTokenorTime(ByVal doctorCode As String) As String
            Return Convert.ToString(DataAccess.GetValue("SELECT opc_tokenortime FROM opsettings"))
        End Function

        ''' <summary>The OP settings: one row.</summary>
        Public Function GetPatientRegistrationDetails() As DataTable
            Return DataAccess.GetTable("SELECT * FROM opsettings")
        End Function

        ''' <summary>The yearly MRD serial that the next new MRD number of this year will get.</summary>
        Public Function GetMRDSerialno() As String
            Dim year As Integer = Date.Today.Year
            Return MRDSerialText(year, DataAccess.GetValue("SELECT coalesce(max(ms_lastno), 0) + 1 FROM mrdserial WHERE ms_year = @p0", year))
        End Function

        ''' <summary>Takes the next yearly MRD serial, inside the caller's transaction.</summary>
        Private Function IssueMRDSerialno(ByVal connection As NpgsqlConnection) As String
            Dim year As Integer = Date.Today.Year
            Return MRDSerialText(year, DataAccess.GetValue(connection, "INSERT INTO mrdserial VALUES (@p0, 1) ON CONFLICT (ms_year) " &
                                                           "DO UPDATE SET ms_lastno = mrdserial.ms_lastno + 1 RETURNING ms_lastno", year))
        End Function

        Private Shared Function MRDSerialText(ByVal year As Integer, ByVal number As Object) As String
            Return year & "/" & CInt(number).ToString("00000")
        End Function

        ''' <summary>
        ''' The bookings of one day and hospital that are not cancelled, of one doctor unless
        ''' doctorCode is empty, each Pending or, once a visit was made from it, Arrived. The
        ''' appointment list passes no patient or session, and neither is applied.
        ''' </summary>
        Public Function GetAdvanceBookedPatientList(ByVal appDate As Date, ByVal hospitalCode As String, ByVal patientNo As String,
                                                    ByVal doctorCode As String, ByVal sessionCode As String) As DataTable
            Return DataAccess.GetTable(
                "SELECT b.apbk_slno AS bk_slno, b.apbk_sessioncode AS cs_code, s.csc_desc, b.apbk_token AS don_token, " &
                "to_char(b.apbk_time, 'HH24:MI') AS ptd_datetime, b.apbk_ptno AS pt_no, p.ptc_name, p.ptc_add1, p.ptc_mark, " &
                "b.apbk_doctorcode AS do_code, d.doc_name, b.adc_consultfee, " &
                "CASE WHEN EXISTS (SELECT 1 FROM visit v WHERE v.vsc_app_bkslno = b.apbk_slno) THEN 'Arrived' ELSE 'Pending' END AS statuss " &
                "FROM appointmentbooking b JOIN patient p ON p.pt_no = b.apbk_ptno JOIN doctor d ON d.do_code = b.apbk_doctorcode " &
                "JOIN consultsession s ON s.cs_code = b.apbk_sessioncode " &
                "WHERE b.apbk_cappdate = @p0::date AND b.apbk_localhospitalcode = @p1 AND b.apbk_cancel <> 'Y' AND (@p2 = '' OR b.apbk_doctorcode = @p2)",
                appDate.Date, hospitalCode, If(doctorCode, ""))
        End Function

        ''' <summary>The lines of one receipt of the patient.</summary>
        Public Function OPReceiptDetail(ByVal receiptNo As String, ByVal patientNo As String, ByVal receiptCode As String) As DataTable
            Return DataAccess.GetTable("SELECT * FROM receiptline WHERE rpc_slno = @p0 AND rpc_ptno = @p1", receiptNo, patientNo)
        End Function

        ''' <summary>The time of the patient's last visit as "dd/MM/yyyy HH:mm:ss", or "" before the first.</summary>
        Public Function GetLastVisitDetl(ByVal patientNo As String) As String
            Return Convert.ToString(DataAccess.GetValue("SELECT to_char(max(vsc_visitdate), 'DD/MM/YYYY HH24:MI:SS') FROM visit WHERE vsc_ptno = @p0", patientNo))
        End Function

        Public Function GetPatientById(ByVal patientNo As String, ByVal name As String, ByVal mobile As String, ByVal address As String,
                                       ByVal mrdNo As String, ByVal hospitalCode As String) As DataTable
            Return DataAccess.GetTable("SELECT * FROM patient WHERE pt_no = @p0", patientNo)
        End Function

        ''' <summary>"0" when there is no such patient.</summary>
        Public Function CheckValidOpNumber(ByVal patientNo As String) As String
            Return Convert.ToString(DataAccess.GetValue("SELECT count(*) FROM patient WHERE pt_no = @p0", patientNo))
        End Function

        ''' <summary>"0" when the patient is not in the death register.</summary>
        Public Function CheckDeathOfPatient(ByVal patientNo As String, ByVal visitNo As Integer) As String
            Return Convert.ToString(DataAccess.GetValue("SELECT count(*) FROM deathregister WHERE dr_ptno = @p0", patientNo))
        End Function

        ''' <summary>"Y" while the patient has an admission without a discharge, else "N".</summary>
        Public Function CheckPatientAdmittedStatus(ByVal patientNo As String) As String
            Return Convert.ToString(DataAccess.GetValue(
                "SELECT CASE WHEN count(*) > 0 THEN 'Y' ELSE 'N' END FROM admission WHERE ad_ptno = @p0 AND ad_dischargedate IS NULL", patientNo))
        End Function

        ''' <summary>"success" when the doctor sees patients and the session exists, else what is missing.</summary>
        Public Function VisitkeyGeneration(ByVal doctorCode As String, ByVal patientNo As String, ByVal sessionCode As String,
                                           ByVal visitNo As String, ByVal ipAddress As String) As String
            If DataAccess.GetTable("SELECT 1 FROM doctor WHERE do_code = @p0", doctorCode).Rows.Count = 0 Then Return "Doctor not found"
            If DataAccess.GetTable("SELECT 1 FROM consultsession WHERE cs_code = @p0", sessionCode).Rows.Count = 0 Then Return "Session not found"
            Return "success"
        End Function

        ''' <summary>The next visit serial number of the doctor on that day, hospital and OPD.</summary>
        Public Function GetSerialNo(ByVal visitDate As Date, ByVal hospitalCode As String, ByVal opdCode As String, ByVal doctorCode As String) As String
            Return Convert.ToString(DataAccess.GetValue(
                "SELECT coalesce(max(vsn_serialno), 0) + 1 FROM visit WHERE vsc_visitdate::date = @p0::date AND vsc_hospitalcode = @p1 " &
                "AND vsc_opdcode = @p2 AND vsc_doctorcode = @p3", visitDate.Date, hospitalCode, opdCode, doctorCode))
        End Function

        ''' <summary>
        ''' Saves the visits, each made from its booking, in one transaction: all or none. A booking
        ''' that is cancelled or gone returns False. A booking already converted, a token that another
        ''' visit of the doctor holds that day, and a blocked token throw an exception whose inner
        ''' exception's message is Validation, DuplicateToken or BlockedToken. A visit whose MRD
        ''' number is not the patient's takes the next yearly serial, which the patient then keeps.
        ''' visitDto, the last visit the page built, is one of the list or not to be saved: it is not read.
        ''' </summary>
        Public Function SaveRevisitList(ByVal visitDto As VisitDto, ByVal visits As List(Of VisitDto)) As Boolean
            Using connection = DataAccess.Connect(), transaction = connection.BeginTransaction()
                For Each visit In visits
                    Dim booking As DataTable = DataAccess.GetTable(connection,
                        "SELECT apbk_cappdate, apbk_doctorcode, apbk_token FROM appointmentbooking WHERE apbk_slno = @p0 AND apbk_cancel <> 'Y' FOR UPDATE",
                        CInt(visit.App_BkSlno))
                    If booking.Rows.Count = 0 Then Return False
                    Dim bookedDoctor As Object = booking.Rows(0)("apbk_doctorcode"), bookedDate As Object = booking.Rows(0)("apbk_cappdate")
                    Dim token As Object = booking.Rows(0)("apbk_token")
                    If DataAccess.GetTable(connection, "SELECT 1 FROM visit WHERE vsc_app_bkslno = @p0", CInt(visit.App_BkSlno)).Rows.Count > 0 Then
                        Throw New Exception("Booking " & visit.App_BkSlno & " of patient " & visit.pt_No & " is already converted to a visit.", New Exception("Validation"))
                    End If
                    If DataAccess.GetTable(connection, "SELECT 1 FROM visit WHERE vsc_doctorcode = @p0 AND vsc_visitdate::date = @p1 AND vsn_token = @p2",
                                           bookedDoctor, bookedDate, token).Rows.Count > 0 Then
                        Throw New Exception("Token " & token.ToString() & " is already taken.", New Exception("DuplicateToken"))
                    End If
                    If DataAccess.GetTable(connection, "SELECT 1 FROM blockedtoken WHERE bt_doctorcode = @p0 AND bt_date = @p1 AND bt_token = @p2",
                                           bookedDoctor, bookedDate, token).Rows.Count > 0 Then
                        Throw New Exception("Token " & token.ToString() & " is blocked.", New Exception("BlockedToken"))
                    End If
                    Dim storedMRD As String = Convert.ToString(DataAccess.GetValue(connection, "SELECT ptc_mrdserno FROM patient WHERE pt_no = @p0 FOR UPDATE", visit.pt_No))
                    If If(visit.PTC_MRDSERNO, "") <> "" AndAlso visit.PTC_MRDSERNO <> storedMRD Then
                        visit.PTC_MRDSERNO = IssueMRDSerialno(connection)
                        DataAccess.Execute(connection, "UPDATE patient SET ptc_mrdserno = @p0 WHERE pt_no = @p1", visit.PTC_MRDSERNO, visit.pt_No)
                    End If
                    With visit
                        DataAccess.Execute(connection,
                            "INSERT INTO visit (vsc_app_bkslno, vsn_token, vsc_ptno, vsc_doctorcode, vsc_sessioncode, vsc_hospitalcode, vsc_opdcode, " &
                            "vsc_usercode, vsc_counter, vsc_visitdate, vsd_date, vsc_type, rpc_slno, vsc_machine, vsc_osuser, vsc_module, vsc_inhouse, " &
                            "vsc_newinsurance, vsc_insuranceno, sc_code, vsc_telecons, vsc_confeerenewd, vsn_serialno, ptc_standby, ptc_mrdserno, " &
                            "vsc_cancel, vsc_refreqhocode, vsc_mlcode, vsc_actslno, vsc_isseparatebill, vsc_taxreq, vrq_slno, vsc_eccode, " &
                            "vsc_eccode_start, vsc_userremarks, vsc_visitkey) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, " &
                            "@p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, @p28, @p29, @p30, " &
                            "@p31, @p32, @p33, @p34, @p35)",
                            CInt(.App_BkSlno), token, .pt_No, .DoctorCode, .cs_Code, .HospitalCode, .vsc_OpdCode, .UserCode, .cn_Code, .VisitDate,
                            .VSD_DATE, .vsc_Type, .rpc_sLno, .vsc_Machine, .vsc_OsUser, .vsc_Module, .vsc_InHouse, .NewInsurance, .InsuranceNo,
                            .SchemeCode, .telecons, .vsc_confeeRenewd, .vsn_SerialNo, .ptc_StandBy, .PTC_MRDSERNO, .vsc_Cancel,
                            .VSC_REFREQHOCODE, .Vsc_Mlcode, .vsc_ActSlNo, .isseparatebill, .VSC_TAXREQ, .VRQ_SLNO, .VSC_ECCODE,
                            .VSC_ECCODE_START, .userRemarks, .VisitKeyGeneration)
                    End With
                Next
                transaction.Commit()
            End Using
            Return True
        End Function
    End Class
End Namespace
