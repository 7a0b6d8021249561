' Collects a name, email, download key and a hardware address, saves them to application settings,
' and posts them as form fields to the login URL held in settings. Login, key request and resend
' differ only in field names and a final action field, and all three send through Loaddata.
' Loaddata reads the whole reply as text: the exact string "Login" hides this form and opens
' Form1, and any other reply is shown as a message. Load fills the fields from settings before any
' click.
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.IO
Imports System.Text

Public Class LoginForm1

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        ' Settings are written before the request, so they persist even if login fails, and Load
        ' restores them next time.
        My.Settings.Hname = UsernameTextBox.Text
        My.Settings.Hemail = emailTextBox.Text
        My.Settings.Hhash = DownloadKeyTextBox.Text
        My.Settings.Hmac = mac.Text
        ' Pairs are joined with & to match the form-urlencoded content type set in Loaddata;
        ' values are inserted exactly as typed.
        Dim poststring As String = "Uname=" & UsernameTextBox.Text & "&Uemail=" & emailTextBox.Text & "&Uhash=" & DownloadKeyTextBox.Text & "&appName=" & My.Settings.Happ & "&appVer=" & My.Settings.HappVer & "&mac=" & mac.Text & "&tool_login_e1236=submit"

        Dim webUrl As String = My.Settings.HloginUrl
        Loaddata(webUrl, poststring)

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ReqBtn_Click(sender As Object, e As EventArgs) Handles reqBtn.Click
        Dim InRegex As New Regex("^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")

        If InRegex.IsMatch(emailTextBox.Text.Trim()) = False Then
            MessageBox.Show("Invalid Email.")
            Exit Sub
        End If
        ' An empty email has already failed the pattern above, so in practice this only catches an
        ' empty user name.
        If UsernameTextBox.Text = "" Or emailTextBox.Text = "" Then
            MessageBox.Show("Errror: Need to fill both user name and email.")
            Exit Sub
        End If
        ' Sends no key; the trailing tool_req_key field marks this as a key request.
        Dim poststring As String = "userName=" & UsernameTextBox.Text & "&userEmail=" & emailTextBox.Text & "&mac=" & mac.Text & "&tool_req_key=submit1"
        Dim webUrl As String = My.Settings.HloginUrl
        Loaddata(webUrl, poststring)


    End Sub
    Private Sub LoginForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        verlbl.Text = "Ver: HP-" & My.Settings.HappVer
        UsernameTextBox.Text = My.Settings.Hname
        emailTextBox.Text = My.Settings.Hemail
        DownloadKeyTextBox.Text = My.Settings.Hhash
        ' The address is read fresh on each load rather than taken from settings.
        mac.Text = GetMac()

        LinkLabel1.Links.Clear()
        ' Makes the first 11 characters of the label clickable; LinkData carries the address
        ' opened by LinkLabel1_LinkClicked.
        LinkLabel1.Links.Add(0, 11).LinkData = "https://login.example/termsandconditions/"


    End Sub
    ''' <summary>
    ''' Both parameters are only read; the result is always 0, and no caller uses it.
    ''' </summary>
    Function Loaddata(ByRef url As String, ByRef urlPostdata As String)
        Try
            Dim request As WebRequest = WebRequest.Create(url)
            request.Method = "POST"
            Dim opostData As String = urlPostdata
            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(opostData)
            request.ContentType = "application/x-www-form-urlencoded"
            ' Length is the UTF-8 byte count, not the character count; "é" counts as 2.
            request.ContentLength = byteArray.Length
            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            ' The body stream is closed before GetResponse so the request is complete when sent.
            dataStream.Close()
            Dim response As WebResponse = request.GetResponse()
            dataStream = response.GetResponseStream()
            Using dataStream
                Dim reader As New StreamReader(dataStream)
                Dim responseFromServer As String = reader.ReadToEnd()
                ' The match is exact and case-sensitive: "login" or "Login" with a trailing
                ' newline is shown as a message instead.
                If responseFromServer = "Login" Then
                    Me.Hide()
                    Dim form2 As New Form1()
                    form2.Show()
                Else
                    MessageBox.Show(responseFromServer)
                End If
            End Using
            response.Close()

        Catch ex As Exception
            ' Every exception in the block, not only network failures, produces this same message.
            MessageBox.Show("WebSite UnReachable. Check your Internet connection.")
        End Try

        Return 0
    End Function

    Private Sub LBLresend_Click(sender As Object, e As EventArgs) Handles LBLresend.Click
        Dim InRegex As New Regex("^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")

        If InRegex.IsMatch(emailTextBox.Text.Trim()) = False Then
            MessageBox.Show("Invalid Email.")
            Exit Sub
        End If
        If UsernameTextBox.Text = "" Or emailTextBox.Text = "" Then
            MessageBox.Show("Errror: Need to fill both user name and email.")
            Exit Sub
        End If
        ' Matches the key request except for the final tool_resend field.
        Dim poststring As String = "userName=" & UsernameTextBox.Text & "&userEmail=" & emailTextBox.Text & "&mac=" & mac.Text & "&tool_resend=yes"
        Dim webUrl As String = My.Settings.HloginUrl
        Loaddata(webUrl, poststring)
    End Sub
    Function GetMac()
        ' Takes the first interface enumerated; ToString gives hex digits with no separators, such
        ' as "001A2B3C4D5E".
        Dim converted As String = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()(0).GetPhysicalAddress().ToString()
        Return converted
    End Function

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Hands the link data to the shell, which opens a URL in the default browser.
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString)
    End Sub

    Private Sub UsernameTextBox_TextChanged(sender As Object, e As EventArgs) Handles UsernameTextBox.TextChanged

    End Sub
End Class
