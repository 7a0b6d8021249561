Imports System.Net.NetworkInformation
Imports HPBsetup.My

<Collection("Program")>
Public Class LoginTests
    ''' <summary>
    ''' The shared fixture: Root is where login and key requests go, and Output is what the server
    ''' has printed.
    ''' </summary>
    Private ReadOnly standIns As StandIns

    Public Sub New(standIns As StandIns)
        Me.standIns = standIns
    End Sub

    <Fact>
    Public Sub StartFillsInTheLastLoginTheVersionAndTheMacAddress()
        ' Stored before the form is made, so that its start-up reads them back into the boxes.
        MySettings.Default.Hname = "alice"
        MySettings.Default.Hemail = "alice@example.com"
        MySettings.Default.Hhash = "KEY-1"
        Using login As New LoginForm1()
            login.Show()
            Assert.Equal({"alice", "alice@example.com", "KEY-1", "Ver: HP-1.0"}, {login.UsernameTextBox.Text, login.emailTextBox.Text, login.DownloadKeyTextBox.Text, login.verlbl.Text})
            ' The MAC box shows the address of the first network interface that the system lists.
            Assert.Equal(NetworkInterface.GetAllNetworkInterfaces()(0).GetPhysicalAddress().ToString(), login.mac.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LoginStoresTheFormPostsItAndShowsTheKeyServersRefusal()
        Using login As New LoginForm1(), modals As New Modals()
            login.Show()
            login.UsernameTextBox.Text = "bob"
            login.emailTextBox.Text = "bob@example.com"
            login.DownloadKeyTextBox.Text = "KEY-2"
            Click(login.OK)
            ' OK stores all four values, the MAC included, in the settings before posting.
            Assert.Equal({"bob", "bob@example.com", "KEY-2", login.mac.Text}, {MySettings.Default.Hname, MySettings.Default.Hemail, MySettings.Default.Hhash, MySettings.Default.Hmac})
            ' The post carries the fields in this order, together with the app name and version,
            ' and the server prints the body as it received it.
            Assert.Contains("Uname=bob&Uemail=bob@example.com&Uhash=KEY-2&appName=HPBsetup&appVer=1.0&mac=" & login.mac.Text & "&tool_login_e1236=submit", standIns.Output())
            ' The server's refusal text appears as the only message box, and the login window
            ' stays open.
            Assert.StartsWith("Refused", modals.Messages.Single())
            Assert.True(login.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub LoginWithoutAServerSaysTheWebsiteIsUnreachable()
        ' Nothing is expected to listen on local port 1, so the post fails. Finally points the
        ' address back for the other tests.
        MySettings.Default("HloginUrl") = "http://127.0.0.1:1/"
        Try
            Using login As New LoginForm1(), modals As New Modals()
                login.Show()
                Click(login.OK)
                Assert.Equal({"WebSite UnReachable. Check your Internet connection."}, modals.Messages)
            End Using
        Finally
            MySettings.Default("HloginUrl") = standIns.Root
        End Try
    End Sub

    <Fact>
    Public Sub RequestKeyChecksTheEmailAndTheNameThenPostsTheRequest()
        Using login As New LoginForm1(), modals As New Modals()
            login.Show()
            ' Sets both boxes and clicks the request button, once for each of the cases below.
            Dim request = Sub(name As String, email As String)
                              login.UsernameTextBox.Text = name
                              login.emailTextBox.Text = email
                              Click(login.reqBtn)
                          End Sub
            request("carol", "carol@example")
            request("", "carol@example.com")
            request("carol", "carol@example.com")
            ' Only the third request, which has both a name and a full address, reaches the
            ' server. The two before it stop at a message.
            Assert.Equal({"Invalid Email.", "Errror: Need to fill both user name and email."}, modals.Messages.Take(2))
            Assert.StartsWith("Refused", modals.Messages(2))
            Assert.Contains("userName=carol&userEmail=carol@example.com&mac=" & login.mac.Text & "&tool_req_key=submit1", standIns.Output())
        End Using
    End Sub

    <Fact>
    Public Sub ReSendKeyChecksTheEmailThenPostsTheReSend()
        Using login As New LoginForm1(), modals As New Modals()
            login.Show()
            login.UsernameTextBox.Text = "dave"
            login.emailTextBox.Text = "dave.example.com"
            ' An address without an @ is refused before anything is posted.
            Click(login.LBLresend)
            login.emailTextBox.Text = "dave@example.com"
            Click(login.LBLresend)
            Assert.Equal("Invalid Email.", modals.Messages(0))
            Assert.StartsWith("Refused", modals.Messages(1))
            Assert.Contains("userName=dave&userEmail=dave@example.com&mac=" & login.mac.Text & "&tool_resend=yes", standIns.Output())
        End Using
    End Sub

    <Fact>
    Public Sub CancelClosesTheLoginWindow()
        ' Not in a Using block, because Cancel closes the form, and IsDisposed shows that it did.
        Dim login As New LoginForm1()
        login.Show()
        Click(login.Cancel)
        Assert.True(login.IsDisposed)
    End Sub
End Class
