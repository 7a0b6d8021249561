' Unpacks HP/Compaq BIOS update executables into the fixed working folder c:/Dormevia and lists
' the firmware images found there as radio buttons. It reads the flash descriptor of the selected
' image and saves each chip's region to its own file. Extract runs first and fills the folder,
' GetBiosFiles then builds the selector, and Autochecked or Ecdecode work on the selected button's
' file. Descriptor parsing is done by the Descriptor class, and decoding and unpacking are done by
' external tools under c:\Zipper.
Imports System.IO

Public Class HpBios
    ''' <summary>
    ''' Returns the bytes from STARTADD down to ENDADD as uppercase hex, two characters per byte, in
    ''' descending address order. The loop steps by -1, so STARTADD must be at least ENDADD or the
    ''' result is empty. For example, STARTADD=3 and ENDADD=0 read offsets 3, 2, 1 and 0, giving 8
    ''' characters.
    ''' </summary>
    Public Function ReadData(ByRef path As String, ByRef STARTADD As Integer, ByRef ENDADD As Integer) As Object
        Dim fs As New FileStream(path, FileMode.Open, FileAccess.Read)
        Dim br As BinaryReader = New BinaryReader(fs)
        Dim hexText As String = ""
        Try
            For i = STARTADD To ENDADD Step -1
                ' The position is set before every read because the loop runs backwards, while
                ' ReadByte only moves forward.
                br.BaseStream.Position = i
                hexText &= br.ReadByte().ToString("X2")
            Next
        Finally
            fs.Close()
            br.Close()
        End Try
        Return hexText
    End Function


    ''' <summary>
    ''' Returns the MessageBox result when the file is not an .exe, and 0 otherwise.
    ''' </summary>
    Public Function Extract(ByRef filePath As String, ByRef listviewHP As ListView)
        Dim hpFolder As String = "c:/Dormevia"
        ' The working folder is deleted and recreated so that files from an earlier run cannot mix
        ' with this one's.
        If Directory.Exists(hpFolder) Then
            My.Computer.FileSystem.DeleteDirectory(hpFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        If Not Directory.Exists(hpFolder) Then
            Directory.CreateDirectory(hpFolder)
        End If
        If Not Path.GetExtension(filePath).ToLower() = ".exe" Then
            Return MessageBox.Show("Please Select Proper HP/Compaq Executable Bios File.")
        Else



            ' The copy gets a fixed name so the 7-Zip command line below can refer to it without
            ' quoting the user's path.
            My.Computer.FileSystem.CopyFile(filePath, "c:/Dormevia/bios.exe", True)
            listviewHP.Items.Add("Bios File Loaded Successfully.")
            listviewHP.EnsureVisible(listviewHP.Items.Count - 1)

            Dim pi As ProcessStartInfo = New ProcessStartInfo
            pi.FileName = "c:\Zipper\7z.exe"
            ' The e command flattens the archive into the folder, -aoa overwrites without asking,
            ' and -o sets the output folder.
            pi.Arguments = " e c:/Dormevia/bios.exe -aoa -oc:/Dormevia" 'Extracting Exe main Toolkit file with 7zip.
            pi.WindowStyle = ProcessWindowStyle.Hidden
            Dim p As Process = Process.Start(pi)
            ' Waiting is required because the folder listing below must see everything 7-Zip
            ' wrote.
            p.WaitForExit()


            ' The copied installer is removed so it is not mistaken for an inner archive in the
            ' listing that follows.
            My.Computer.FileSystem.DeleteFile("c:/Dormevia/bios.exe")

            ' Getting the files in the bios folder.
            Dim files() As String = Directory.GetFiles(hpFolder)

            listviewHP.Items.Add("Extarct Successfully.")
            listviewHP.EnsureVisible(listviewHP.Items.Count - 1)

            ' With fewer than 10 entries the folder is treated as holding nested archives to
            ' unpack again. With 10 or more it is treated as already unpacked and is only pruned
            ' to firmware extensions.
            If files.Length < 10 Then


                ' for loop for extraction of files and delete source file.
                For i = 0 To files.Length - 1
                    ' The files array was captured before this loop, so images extracted here are
                    ' not revisited, and only the original .exe and .cab entries are unpacked.
                    Dim extension As String = Path.GetExtension(files(i)).ToLower()
                    If extension = ".exe" Or extension = ".cab" Then
                        ' The quotes allow spaces in the inner archive path. The filters and -r
                        ' pull only firmware-type files from every subfolder of that archive.
                        pi.Arguments = " e """ & files(i) & """ -aoa -oc:/Dormevia  *.fd *.bin *.wph *.rom -r" 'Extracting Exe Files .
                        p = Process.Start(pi)
                        p.WaitForExit()
                        ' Each inner archive is deleted after extraction so that only images
                        ' remain for GetBiosFiles.
                        My.Computer.FileSystem.DeleteFile(files(i))
                    End If

                Next
            Else
                Dim dri As New DirectoryInfo(hpFolder)
                Dim fInfoArr() As System.IO.FileInfo = dri.GetFiles()
                For Each singlefile In fInfoArr
                    If Not (singlefile.Extension.ToLower() = ".fd" Or singlefile.Extension.ToLower() = ".bin" Or singlefile.Extension.ToLower() = ".wph" Or singlefile.Extension.ToLower() = ".rom" Or singlefile.Extension.ToLower() = ".hdr") Then
                        ' Read-only is cleared first because Delete fails on read-only files.
                        singlefile.IsReadOnly = False
                        singlefile.Delete()
                    End If
                Next

            End If

        End If
        Return 0
    End Function
    ''' <summary>
    ''' Prunes the folder at path to .fd, .bin, .wph, .rom and .hdr files, then adds one radio
    ''' button per remaining file. Returns True if any file remains. selectorBtn comes back as the
    ''' last button created, which is also the checked one.
    ''' </summary>
    Public Function GetBiosFiles(ByRef path As String, ByRef groupbox As GroupBox, ByRef selectorBtn As RadioButton)
        Dim dr As New DirectoryInfo(path)
        Dim fileArr() As FileInfo = dr.GetFiles()
        For Each singlefile As FileInfo In fileArr
            If singlefile.Extension.ToLower() = ".fd" Or singlefile.Extension.ToLower() = ".bin" Or singlefile.Extension.ToLower() = ".wph" Or singlefile.Extension.ToLower() = ".rom" Or singlefile.Extension.ToLower() = ".hdr" Then
                ' Read-only is cleared on kept files as well, so later tools can overwrite them.
                singlefile.IsReadOnly = False
            Else
                singlefile.IsReadOnly = False
                singlefile.Delete()

            End If
        Next

        groupbox.Controls.Clear() ' This line for when reset button click this code clear all  controls in that groupbox.
        Dim buttonTop As Integer = 0
        ' The folder is read again so the buttons reflect the files left after pruning.
        If dr.GetFiles().Count > 0 Then
            For Each singlefile As FileInfo In dr.GetFiles()
                ' Buttons stack 25 pixels apart starting at 25, leaving room for the group box
                ' caption.
                buttonTop += 25
                Dim biosFileBtn = New RadioButton()
                biosFileBtn.Top = buttonTop
                biosFileBtn.Left = 10
                ' The width allows 10 pixels per character, so a 12-character name gets 120
                ' pixels.
                biosFileBtn.Width = singlefile.Name.Length * 10
                biosFileBtn.Text = singlefile.Name
                ' Name holds the file name, which Ecdecode and Autochecked use to build paths in
                ' the working folder.
                biosFileBtn.Name = singlefile.Name
                groupbox.Controls.Add(biosFileBtn)
                ' Checking each new button unchecks the earlier ones in the same group box, so the
                ' last file ends up selected.
                biosFileBtn.Checked = True
                selectorBtn = biosFileBtn
                AddHandler biosFileBtn.Click, AddressOf Form1.BiosFile_Click

            Next
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Maps a chip's highest address, as a hex string, to a size label. For example, 7FFFFF + 1 =
    ''' 8,388,608 bytes, which is 8MB. The match is exact text, so lowercase letters or leading
    ''' zeros fall through to the fallback message.
    ''' </summary>
    Public Function Chipsize(ByRef size As String)
        Select Case size
            Case "7FFFF"
                Return "512kb"
            Case "FFFFF"
                Return "1MB"
            Case "1FFFFF"
                Return "2MB"
            Case "3FFFFF"
                Return "4MB"
            Case "7FFFFF"
                Return "8MB"
            Case "FFFFFF"
                Return "16MB"
            Case "1FFFFFF"
                Return "32MB"
            Case "3FFFFFF"
                Return "64MB"
            Case Else
                Return "no Size Found.Please Check Manually."
        End Select
    End Function
    Public Function Ecdecode(ByRef selectedBtn As RadioButton)
        Dim pi As ProcessStartInfo = New ProcessStartInfo
        pi.FileName = "c:\Zipper\DormeviaHP.exe"
        ' The decoder reads the selected file and writes the same name plus .dec, which is the
        ' file Autochecked prefers.
        pi.Arguments = " -d ""c:/Dormevia/" + selectedBtn.Name + """ -o ""c:/Dormevia/" + selectedBtn.Name + ".dec"""
        pi.WindowStyle = ProcessWindowStyle.Hidden
        Try
            Dim p As Process = Process.Start(pi)
            p.WaitForExit()
        Catch ex As Exception
            MessageBox.Show(ex.ToString() + "err")
        End Try
        Return 0
    End Function
    Public Function Autochecked(ByRef listview3 As ListView, ByRef selectedBtn As RadioButton, ByRef savefileDialog1 As SaveFileDialog)
        Dim desc As New Descriptor
        listview3.Items.Add(desc.CheckDescriptor("c:/Dormevia/" + selectedBtn.Name))
        listview3.EnsureVisible(listview3.Items.Count - 1)
        ' Decoding runs only when the descriptor check returns exactly this text. Any other
        ' message leaves the raw file to be used.
        If desc.CheckDescriptor("c:/Dormevia/" + selectedBtn.Name) = "No Discriptor found" Then
            listview3.Items.Add("DeCoding....")
            listview3.EnsureVisible(listview3.Items.Count - 1)

            Dim pi2 As ProcessStartInfo = New ProcessStartInfo
            pi2.FileName = "c:\Zipper\DormeviaHP.exe"
            pi2.Arguments = " -d ""c:/Dormevia/" + selectedBtn.Name + """ -o ""c:/Dormevia/" + selectedBtn.Name + ".dec"""
            pi2.WindowStyle = ProcessWindowStyle.Hidden
            Try
                Dim p1 As Process = Process.Start(pi2)
                p1.WaitForExit()
            Catch ex As Exception
                MessageBox.Show("Error: decoding...")
            End Try


        End If

        ' A .dec file takes precedence over the raw image whenever one exists, including one left
        ' by Ecdecode.
        If File.Exists("c:/Dormevia/" + selectedBtn.Name + ".dec") Then
            ' The first search starts at "0". If Validatefmba returns anything other than "0", the
            ' search is repeated from that value. "ff" means no descriptor was found.
            Dim foundLocation = desc.FindDescriptor("c:/Dormevia/" + selectedBtn.Name + ".dec", "0")
            Dim val As Object = desc.FMBA("c:/Dormevia/" + selectedBtn.Name + ".dec", foundLocation)
            Dim valid = desc.Validatefmba("c:/Dormevia/" + selectedBtn.Name + ".dec", val)

            If valid <> "0" Then
                foundLocation = desc.FindDescriptor("c:/Dormevia/" + selectedBtn.Name + ".dec", valid)
            End If
            If foundLocation = "ff" Then
                MessageBox.Show("maybe older version. Descriptor not found.hp")
                Return "0"
            End If

            Dim getnumberofbioschip = desc.GetNumberOfBiosChips("c:/Dormevia/" + selectedBtn.Name + ".dec", foundLocation)
            ' A count value of 0 is reported as one chip and 1 as two chips, so the descriptor
            ' stores the count minus one.
            If Hex(getnumberofbioschip(0).ToString()) = 0 Then
                Dim getsizeOfbioschips = desc.GetSizeOfBiosChips("c:/Dormevia/" + selectedBtn.Name + ".dec", foundLocation, 1)
                listview3.Items.Add("Bios use 1 Single Chip structure with " + Chipsize(getsizeOfbioschips(0)))
                listview3.EnsureVisible(listview3.Items.Count - 1)

                Call SaveHpFile(Chipsize(getsizeOfbioschips(0)) + "_Bios.bin", _
                    "c:/Dormevia/" + selectedBtn.Name + ".dec", _
                     foundLocation, getsizeOfbioschips(0), savefileDialog1)
            ElseIf Hex(getnumberofbioschip(0).ToString()) = 1 Then
                Dim getsizeOfbioschips = desc.GetSizeOfBiosChips("c:/Dormevia/" + selectedBtn.Name + ".dec", foundLocation, 2)
                listview3.Items.Add("Bios use 2 Chip structure with " _
                                       + Chipsize(getsizeOfbioschips(0)) + " and " + Chipsize(getsizeOfbioschips(1)))
                listview3.EnsureVisible(listview3.Items.Count - 1)

                Call SaveHpFile(Chipsize(getsizeOfbioschips(0)) + "_Bios.bin", _
                   "c:/Dormevia/" + selectedBtn.Name + ".dec", _
                    foundLocation, getsizeOfbioschips(0), savefileDialog1)

                ' The second chip starts right after the first: foundLocation + 1 + size. For
                ' example, "10" with size "7FFFFF" gives 10 + 1 + 7FFFFF = "800010". SaveHpFile
                ' then subtracts 16, so the second region starts at 0x800000.
                Dim newfoundLocation As String = Hex(CInt("&H" + foundLocation) + 1 + CInt("&H" + getsizeOfbioschips(0)))
                MessageBox.Show("Click Ok to Save SubBios Secoundry File.")
                Call SaveHpFile(Chipsize(getsizeOfbioschips(1)) + "_Bios.bin", _
                   "c:/Dormevia/" + selectedBtn.Name + ".dec", _
                   newfoundLocation, getsizeOfbioschips(1), savefileDialog1)


            Else
                MessageBox.Show("Maybe older version.Descriptor not found.TRY Manual Mode")
            End If
        ElseIf File.Exists("c:/Dormevia/" + selectedBtn.Name) Then
            ' Same flow as the .dec branch but on the raw image, used when no decoded file exists.
            Dim foundLocation = desc.FindDescriptor("c:/Dormevia/" + selectedBtn.Name, "0")
            Dim val As Object = desc.FMBA("c:/Dormevia/" + selectedBtn.Name, foundLocation)
            Dim valid = desc.Validatefmba("c:/Dormevia/" + selectedBtn.Name, val)
            If valid <> "0" Then
                foundLocation = desc.FindDescriptor("c:/Dormevia/" + selectedBtn.Name, valid)
            End If
            If foundLocation = "ff" Then
                MessageBox.Show("maybe older version. Descriptor not found.")
                Return "0"
            End If


            Dim getnumberofbioschip = desc.GetNumberOfBiosChips("c:/Dormevia/" + selectedBtn.Name, foundLocation)
            If Hex("&H" + getnumberofbioschip(0).ToString()) = 0 Then
                Dim getsizeOfbioschips = desc.GetSizeOfBiosChips("c:/Dormevia/" + selectedBtn.Name, foundLocation, 1)
                listview3.Items.Add("Bios use 1 Single Chip structure with " + Chipsize(getsizeOfbioschips(0)))
                listview3.EnsureVisible(listview3.Items.Count - 1)
                Call SaveHpFile(Chipsize(getsizeOfbioschips(0)) + "_Bios.bin", _
                    "c:/Dormevia/" + selectedBtn.Name, _
                     foundLocation, getsizeOfbioschips(0), savefileDialog1)
            ElseIf Hex("&H" + getnumberofbioschip(0).ToString()) = 1 Then
                Dim getsizeOfbioschips = desc.GetSizeOfBiosChips("c:/Dormevia/" + selectedBtn.Name, foundLocation, 2)
                listview3.Items.Add("Bios use 2 Chip structure with " + Chipsize(getsizeOfbioschips(0)) + " and " + Chipsize(getsizeOfbioschips(1)))
                listview3.EnsureVisible(listview3.Items.Count - 1)

                Call SaveHpFile(Chipsize(getsizeOfbioschips(0)) + "_Bios.bin", _
                   "c:/Dormevia/" + selectedBtn.Name, _
                    foundLocation, getsizeOfbioschips(0), savefileDialog1)

                MessageBox.Show("Click Ok to Save SubBios Secoundry File.")

                Dim newfoundLocation As String = Hex(CInt("&H" + foundLocation) + 1 + CInt("&H" + getsizeOfbioschips(0)))

                Call SaveHpFile(Chipsize(getsizeOfbioschips(1)) + "_Bios.bin", _
                   "c:/Dormevia/" + selectedBtn.Name, _
                   newfoundLocation.ToString(), getsizeOfbioschips(1), savefileDialog1)

            Else

                MessageBox.Show("No Information Found About Bios. Try with Manual mode.")
            End If
        End If
        Return "0"
    End Function

    ''' <summary>
    ''' Only the three named buttons change the caption. Any other name leaves it as it was.
    ''' </summary>
    Public Function HpMaunalBtn(ByRef RDbtn As RadioButton, ByRef oldbiosbtn As Button)
        If RDbtn.Name = "ecHpbtn" Then
            oldbiosbtn.Text = "Select your Old EC bios."
        ElseIf RDbtn.Name = "mainHpBtn" Then
            oldbiosbtn.Text = "Select your Old Main bios."
        ElseIf RDbtn.Name = "subHPbtn" Then
            oldbiosbtn.Text = "Select your Old Sub bios."
        End If
        Return "0"
    End Function
    ''' <summary>
    ''' Saves a region of frompath. fromLocation and toLocation are hex strings, and the region
    ''' starts 16 bytes before fromLocation. Nothing is written if the dialog is cancelled.
    ''' </summary>
    Public Function SaveHpFile(ByRef savedFileName As String, ByRef frompath As String, ByRef fromLocation As String, ByRef toLocation As String, ByRef toPath As SaveFileDialog)
        Dim TakeBytes As Byte() = File.ReadAllBytes(frompath)
        ' With Option Strict off, "&H" + hex text is converted to a number in these expressions.
        ' For fromLocation "10" and toLocation "7FFFFF", this skips 16 - 16 = 0 bytes and takes
        ' 7FFFFF + 1 = 8,388,608 bytes.
        Dim SkipBytes = TakeBytes.Skip("&H" + fromLocation - 16).Take("&H" + toLocation + 1).ToArray()
        toPath.FileName = savedFileName
        If toPath.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            My.Computer.FileSystem.WriteAllBytes(toPath.FileName, SkipBytes, False)
        End If
        Return 0
    End Function
End Class
