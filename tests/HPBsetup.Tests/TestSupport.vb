Imports System.IO.Compression
Imports System.Reflection

' The key and ad server stand-in of stubs/Server, started in this process on a free port, with the
' program's two server addresses pointed at it; Output is what it has printed.
Public Class StandIns
    Public ReadOnly Root As String
    Private ReadOnly printed As New StringWriter()
    Private ReadOnly console As TextWriter = TextWriter.Synchronized(printed)

    Public Sub New()
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Root = "http://127.0.0.1:" & port & "/"
        System.Console.SetOut(console)
        Dim server As New Threading.Thread(Sub() Global.Server.Server.Main({port.ToString()})) With {.IsBackground = True}
        server.Start()
        Do Until Output().Contains("Listening")
            Threading.Thread.Sleep(20)
        Loop
        ' Every Form1 of the tests loads the banner image; a form closed before its image arrives
        ' keeps its connection, so the two connections a host gets by default run out.
        Net.ServicePointManager.DefaultConnectionLimit = 100
        Global.HPBsetup.My.MySettings.Default("HloginUrl") = Root
        Global.HPBsetup.My.MySettings.Default("HadsUrl") = Root
    End Sub

    Public Function Output() As String
        SyncLock console
            Return printed.ToString()
        End SyncLock
    End Function
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of StandIns)
End Class

' Answers the modal windows that the program opens while a test runs, as a user would: each
' message box is read and closed, each file dialog takes the next answer (a path, or Nothing to
' cancel).
Public Class Modals
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As Queue(Of String)
    Private WithEvents Ticker As New Timer With {.Interval = 50}

    Public Sub New(ParamArray files As String())
        answers = New Queue(Of String)(files)
        Ticker.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles Ticker.Tick
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not open.Visible Then Continue For
            If open.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(Field(open, "msgbox_text")))
                open.Close()
            ElseIf open.GetType().Name = "DialogForm" Then
                Dim dialog As Object = Field(open, "owner")
                Dim file As String = answers.Dequeue()
                If file Is Nothing Then
                    CType(Field(dialog, "cancelButton"), Button).PerformClick()
                Else
                    CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = file
                    CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                End If
            End If
        Next
    End Sub

    Private Shared Function Field(target As Object, name As String) As Object
        Dim type As Type = target.GetType()
        Do Until type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing
            type = type.BaseType
        Loop
        Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class

Public Module Ui
    ' Raises a control's Click event, as a user's click does.
    Public Sub Click(control As Control)
        Try
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Sub

    ' A new folder for a test's files.
    Public Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    End Function
End Module

' Flash images and BIOS packages as the program meets them. Each 4 KB block of an image holds its
' own byte, so a saved part shows where it was taken from.
Public Module Images
    ' A descriptor at descriptorAt (none when negative) with the chip count and the first
    ' component's size code where the program reads them; the region count is below 3, so the
    ' size code has 3 bits a chip.
    Public Function Flash(size As Integer, descriptorAt As Integer, Optional chips As Integer = 1, Optional sizeCode As Byte = 0) As Byte()
        Dim image(size - 1) As Byte
        For i = 0 To size - 1
            image(i) = CByte((i \ 4096) Mod 251)
        Next
        If descriptorAt >= 0 Then
            Array.Copy(New Byte() {&H5A, &HA5, &HF0, &HF}, 0, image, descriptorAt, 4)
            image(descriptorAt + 4) = 3
            image(descriptorAt + 5) = CByte(chips - 1)
            image(descriptorAt + 7) = 0
            image(descriptorAt + 8) = 0
            image(descriptorAt - &H10 + &H30) = sizeCode
        End If
        Return image
    End Function

    ' A BIOS package: a zip archive under the given name holding the given files.
    Public Function Package(name As String, files As Dictionary(Of String, Byte())) As String
        Dim file As String = Path.Combine(NewFolder(), name)
        Using archive As New ZipArchive(New FileStream(file, FileMode.Create), ZipArchiveMode.Create)
            For Each entry In files
                Using stream As Stream = archive.CreateEntry(entry.Key).Open()
                    stream.Write(entry.Value, 0, entry.Value.Length)
                End Using
            Next
        End Using
        Return file
    End Function

    ' Writes an ME manifest ("$MN2") at the given offset with the version 11.8.50.3425.
    Public Sub MeVersion(image As Byte(), at As Integer)
        Array.Copy(New Byte() {&H24, &H4D, &H4E, &H32, 0, 0, 0, 0, 11, 0, 8, 0, 50, 0, &H61, &HD}, 0, image, at, 16)
    End Sub

    Public Function Part(image As Byte(), start As Integer, length As Integer) As Byte()
        Return image.Skip(start).Take(length).ToArray()
    End Function
End Module
