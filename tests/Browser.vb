Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' One visitor of the served site, with its own session cookie. A postback sends the fields of
''' the page it has, as a browser does for a click on the control named as the event target.
''' </summary>
Public Class Browser
    Private ReadOnly _cookies As New CookieContainer
    Public Property Url As String
    Public Property Html As String

    Public Const Prefix As String = "ctl00$DoctorContentPlaceHolder$"

    ''' <summary>Signs in to the hospital through the sign-in stand-in and opens the appointment list.</summary>
    Public Shared Function SignedIn(Optional ByVal hoCode As String = "H01") As Browser
        Dim visitor As New Browser
        visitor.Open("/Login.aspx?HoCode=" & hoCode & "&UserCode=U1&OpCounter=C1&OPDCode=OPD1&ReturnUrl=" &
                     WebUtility.UrlEncode("/OP/AppointmentList.aspx?From=/OP/Home.aspx"))
        Return visitor
    End Function

    Public Sub Open(ByVal path As String)
        Send(ConfigurationManager.AppSettings("BaseUrl") & path, Nothing)
    End Sub

    ''' <summary>Posts the page back with its fields, the given ones changed or added, as a click on target.</summary>
    Public Sub PostBack(ByVal target As String, ByVal ParamArray changes() As KeyValuePair(Of String, String))
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim name As String = Attribute(input.Value, "name"), type As String = Attribute(input.Value, "type")
            If name Is Nothing OrElse type = "checkbox" OrElse type = "button" OrElse input.Value.Contains("disabled") Then Continue For
            form(name) = WebUtility.HtmlDecode(If(Attribute(input.Value, "value"), ""))
        Next
        form("__EVENTTARGET") = Prefix & target
        For Each change In changes
            form(change.Key) = change.Value
        Next
        Send(Url, String.Join("&", form.Select(Function(field) WebUtility.UrlEncode(field.Key) & "=" & WebUtility.UrlEncode(field.Value))))
    End Sub

    ''' <summary>Ticks the Mark boxes of the patients' rows.</summary>
    Public Function Ticks(ByVal ParamArray patients() As String) As KeyValuePair(Of String, String)()
        Return patients.Select(Function(patient) New KeyValuePair(Of String, String)(RowOf(patient) & "chkcheckApp", "on")).ToArray()
    End Function

    ''' <summary>The name prefix of the fields in the patient's row.</summary>
    Public Function RowOf(ByVal patient As String) As String
        Return Regex.Match(Html, "name=""([^""]*\$)hdnPtNo""[^>]*value=""" & patient & """").Groups(1).Value
    End Function

    ''' <summary>The rows of the list, each as "patient status", and a "+" after rows with a Mark box.</summary>
    Public Function Rows() As String()
        Return Regex.Matches(Html, "hdnPtNo""[^>]*value=""([^""]*)""(.*?)RowLegend""[^>]*>([^<]*)<", RegexOptions.Singleline).Cast(Of Match)().
            Select(Function(row) row.Groups(1).Value & " " & row.Groups(3).Value & If(row.Groups(2).Value.Contains("chkcheckApp"), "+", "")).ToArray()
    End Function

    Public Function FieldValue(ByVal name As String) As String
        Dim input As Match = Regex.Match(Html, "<input[^>]*name=""" & Regex.Escape(Prefix & name) & """[^>]*>")
        Return WebUtility.HtmlDecode(If(Attribute(input.Value, "value"), ""))
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Dim found As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(found.Success, found.Groups(1).Value, Nothing)
    End Function

    Private Sub Send(ByVal address As String, ByVal body As String)
        Dim request As HttpWebRequest = CType(WebRequest.Create(address), HttpWebRequest)
        request.CookieContainer = _cookies
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
            Using stream = request.GetRequestStream()
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Using response = request.GetResponse(), reader As New StreamReader(response.GetResponseStream())
            Url = response.ResponseUri.ToString()
            Html = reader.ReadToEnd()
        End Using
    End Sub
End Class
