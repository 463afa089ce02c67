Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.SessionState
Imports System.Web.UI.HtmlControls
Imports Cylaza.Mediware.CAS.Core

''' <summary>The parts of the page's jobs that run in process: the public GetSerialNo, and ConvertToDate.</summary>
Public Class CoreTests
    ''' <summary>
    ''' Mono's Page needs a web host, so GetSerialNo runs in an ASP.NET application domain of its own,
    ''' in a folder with this test's assemblies and the test database's connection string.
    ''' </summary>
    Public Class SerialHost
        Inherits MarshalByRefObject

        ''' <summary>
        ''' Subclasses the page so the test can create the two hidden fields itself, because no page
        ''' markup is parsed here to create them; IRequiresSessionState marks the page as one that
        ''' uses the session.
        ''' </summary>
        Private Class SerialPage
            Inherits AppointmentList
            Implements IRequiresSessionState

            Public Sub New(ByVal mode As String, ByVal serial As String)
                ' The mode goes into hdntimeortoken and the starting serial into hfSerialNo, and
                ' the result is read back from hfSerialNo through Serial.
                hdntimeortoken = New HtmlInputHidden With {.Value = mode}
                hfSerialNo = New HtmlInputHidden With {.Value = serial}
            End Sub

            Public ReadOnly Property Serial As String
                Get
                    Return hfSerialNo.Value
                End Get
            End Property
        End Class

        ''' <summary>The serial field after GetSerialNo(doctor) on a page in that mode whose field held serial.</summary>
        Public Function Run(ByVal mode As String, ByVal serial As String, ByVal doctor As String) As String
            ' SimpleWorkerRequest gives a context without a real HTTP request, and anything
            ' written to the response is discarded.
            Dim context As New HttpContext(New SimpleWorkerRequest("OP/AppointmentList.aspx", "", New StringWriter()))
            Dim items As New SessionStateItemCollection()
            ' H01 and OPD1 match the hospital and OPD columns of the visits the test inserts.
            items("HoCode") = "H01"
            items("OPDCode") = "OPD1"
            ' Attaches a new, writable, in-process session with a 20-minute timeout that holds the
            ' two values above.
            SessionStateUtility.AddHttpSessionStateToContext(context, New HttpSessionStateContainer("test", items, New HttpStaticObjectsCollection(), 20, True,
                                                                                                    HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
            ' Set before the page is built, so the page's construction and GetSerialNo both find
            ' this context and its session.
            HttpContext.Current = context
            Dim page As New SerialPage(mode, serial)
            page.GetSerialNo(doctor)
            Return page.Serial
        End Function
    End Class

    <Fact>
    Public Sub GetSerialNoFillsAnEmptySerialInModeTWithTheDoctorsNextOfToday()
        TestDb.Reset()
        ' With D01's visit today at serial 4, the test expects the next serial to be 5. D01's
        ' serial 9 from yesterday and D02's serial 7 from today are not expected to count.
        TestDb.Execute("INSERT INTO visit (vsc_ptno, vsc_doctorcode, vsc_hospitalcode, vsc_opdcode, vsc_visitdate, vsn_serialno) VALUES
            ('P1001', 'D01', 'H01', 'OPD1', now(), 4), ('P1002', 'D01', 'H01', 'OPD1', now() - interval '1 day', 9), ('P1003', 'D02', 'H01', 'OPD1', now(), 7)")
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "serial-host")
        ' The folder is emptied first, because File.Copy without overwrite throws if a file is
        ' already there from an earlier run.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(Path.Combine(folder, "bin"))
        For Each assembly In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
            File.Copy(assembly, Path.Combine(folder, "bin", Path.GetFileName(assembly)))
        Next
        File.WriteAllText(Path.Combine(folder, "web.config"), "<configuration><connectionStrings><add name=""CAS"" connectionString=""" &
                          ConfigurationManager.ConnectionStrings("CAS").ConnectionString & """ /></connectionStrings></configuration>")
        ' Creates a separate ASP.NET application domain rooted at the folder. Because SerialHost
        ' derives from MarshalByRefObject, host is a proxy, and each Run call crosses into that
        ' domain.
        Dim host As SerialHost = CType(ApplicationHost.CreateApplicationHost(GetType(SerialHost), "/", folder), SerialHost)
        ' Mode T with an empty serial gets 5, a serial already set to 2 is kept, and mode Y leaves
        ' the serial empty.
        Assert.Equal({"5", "2", ""}, {host.Run("T", "", "D01"), host.Run("T", "2", "D01"), host.Run("Y", "", "D01")})
    End Sub

    <Fact>
    Public Sub ConvertToDateReadsTextInTheFormatOrTakesADate()
        Dim result As Date
        ' The format puts the day first, so "05/03" is read as 5 March.
        Assert.True(New GenFunction().ConvertToDate("05/03/2026 14:07:09", result, "dd/MM/yyyy HH:mm:ss"))
        Assert.Equal(New Date(2026, 3, 5, 14, 7, 9), result)
        ' A Date passed instead of text is expected back unchanged.
        Assert.True(New GenFunction().ConvertToDate(New Date(2025, 12, 31), result, "dd/MM/yyyy"))
        Assert.Equal(New Date(2025, 12, 31), result)
        ' Empty text returns False and overwrites result with Date.MinValue, replacing the date
        ' left there by the call above.
        Assert.False(New GenFunction().ConvertToDate("", result, "dd/MM/yyyy HH:mm:ss"))
        Assert.Equal(Date.MinValue, result)
    End Sub
End Class
