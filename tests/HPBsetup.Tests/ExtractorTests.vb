Imports HPBsetup.My

''' <summary>
''' Every class in the Program collection gets the one StandIns fixture, so they all share its
''' single server and the global MySettings addresses it sets. xUnit runs the tests of one
''' collection one after another, and these shared settings depend on that.
''' </summary>
<Collection("Program")>
Public Class ExtractorTests
    ''' <summary>
    ''' Given by xUnit through the constructor. Root is the server's address and Output is
    ''' everything the server has printed so far.
    ''' </summary>
    Private ReadOnly standIns As StandIns

    Public Sub New(standIns As StandIns)
        Me.standIns = standIns
    End Sub

    ''' <summary>
    ''' The form's log: the texts of ListView3 in the order the program added them.
    ''' </summary>
    Private Shared Function Lines(form As Form1) As String()
        Return form.ListView3.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray()
    End Function

    ''' <summary>
    ''' Names of the firmware choices, sorted so that the order the program added them in does not
    ''' matter.
    ''' </summary>
    Private Shared Function Listed(form As Form1) As String()
        Return form.HpBiosSelection.Controls.Cast(Of RadioButton)().Select(Function(button) button.Name).OrderBy(Function(name) name).ToArray()
    End Function

    ''' <summary>
    ''' Takes name, bytes, name, bytes and so on. An odd count fails on entries(i + 1), and a
    ''' repeated name fails in Dictionary.Add.
    ''' </summary>
    Private Shared Function Files(ParamArray entries As Object()) As Dictionary(Of String, Byte())
        Dim result As New Dictionary(Of String, Byte())
        For i = 0 To entries.Length - 1 Step 2
            result.Add(CStr(entries(i)), CType(entries(i + 1), Byte()))
        Next
        Return result
    End Function

    <Fact>
    Public Sub LoadShowsTheBannerThatTheAdServerNames()
        Using form As New Form1()
            form.Show()
            ' Showing the form posts ASCsideAds=submit, the server answers with Root &
            ' "blank.png", and the form loads that address into SideAds.
            Assert.Equal(standIns.Root & "blank.png", form.SideAds.ImageLocation)
            ' Output is split on line feeds, so the posted body must be exactly that one field.
            Assert.Contains("POST / ASCsideAds=submit", standIns.Output().Split(ControlChars.Lf))
        End Using
    End Sub

    <Fact>
    Public Sub LoadWithoutTheAdServerTriesOnceMoreThenShowsTheForm()
        Using form As New Form1(), modals As New Modals(), back As New Timer With {.Interval = 3000}
            ' Brings the ad server back after a while, so that a load that keeps retrying ends.
            AddHandler back.Tick, Sub() MySettings.Default("HadsUrl") = standIns.Root
            ' Port 0 takes no connection, so banner requests fail until the timer puts Root back.
            MySettings.Default("HadsUrl") = "http://127.0.0.1:0/"
            back.Start()
            form.Show()
            ' Root is restored here too, in case Show returned before the timer ticked, so that
            ' later tests reach the server.
            MySettings.Default("HadsUrl") = standIns.Root
            ' Two failed tries each give the unreachable message before the notice. Modals closed
            ' every one of them, which let Show return.
            Assert.Equal({"WebSite UnReachable. Check your Internet connection.", "WebSite UnReachable. Check your Internet connection.", "Notice:"}, modals.Messages)
            Assert.True(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub BannerClickHandsTheAdServersTargetToTheBrowser()
        Using form As New Form1()
            form.Show()
            ' This Mono hands no address to a browser: Process.Start throws for the address it gets.
            Assert.Throws(Of ComponentModel.Win32Exception)(Sub() Click(form.SideAds))
            ' The click posts the banner fields again with ASCAdsclick=yes, and the server answers
            ' that with Root.
            Assert.Contains("ASCsideAds=submit&ASCAdsclick=yes", standIns.Output())
        End Using
    End Sub

    <Fact>
    Public Sub SelectHpBiosUnpacksThePackageAndListsItsFirmware()
        ' A zip named .exe, holding two firmware files with a descriptor at 0x10 and a text file
        ' that must not be listed.
        Dim package As String = Images.Package("sp1.exe", Files("a.bin", Flash(8192, 16), "b.fd", Flash(8192, 16), "readme.txt", New Byte() {1}))
        Using form As New Form1(), modals As New Modals(package)
            form.Show()
            Click(form.hpBiosSelectBtn)
            Assert.Equal({"a.bin", "b.fd"}, Listed(form))
            ' The last listed choice starts out selected.
            Assert.True(form.HpBiosSelection.Controls.Cast(Of RadioButton)().Last().Checked)
            ' The button shows the chosen path, and the log holds the two lines of a good
            ' unpacking.
            Assert.Equal({package, "Bios File Loaded Successfully.", "Extarct Successfully."}, {form.hpBiosSelectBtn.Text}.Concat(Lines(form)))
            Assert.True(form.HPAuto.Checked)
            Assert.Empty(modals.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SelectHpBiosRefusesOtherFilesAndPackagesWithoutFirmware()
        ' Holds firmware, but is refused for not being an .exe.
        Dim other As String = Images.Package("sp1.zip", Files("a.bin", Flash(8192, 16)))
        ' Unpacks, but holds no firmware file.
        Dim empty As String = Images.Package("sp1.exe", Files("readme.txt", New Byte() {1}))
        ' An .exe that 7-Zip cannot unpack leaves the work folder empty.
        Dim plain As String = Path.Combine(NewFolder(), "sp1.exe")
        File.WriteAllBytes(plain, New Byte() {1, 2, 3})
        Using form As New Form1(), modals As New Modals(other, empty, plain)
            form.Show()
            Click(form.hpBiosSelectBtn)
            Click(form.hpBiosSelectBtn)
            Click(form.hpBiosSelectBtn)
            ' Each of the three clicks takes the next path from Modals. An empty work folder and a
            ' package without firmware give the same message.
            Assert.Equal({"Please Select Proper HP/Compaq Executable Bios File.", "No Files - Cancle", "No Files - Cancle"}, modals.Messages)
            ' A refused choice leaves the caption as it was.
            Assert.Equal("Select HP Bios", form.hpBiosSelectBtn.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectHpOldBiosListsItsMeVersion()
        Dim old As String = Path.Combine(NewFolder(), "old.bin")
        Dim image As Byte() = Flash(8192, 16)
        ' The version bytes 0x61, 0x0D read little-endian give 0x0D61 = 3425.
        MeVersion(image, &H1000)
        File.WriteAllBytes(old, image)
        Using form As New Form1(), modals As New Modals(old)
            form.Show()
            ' The old-BIOS button is enabled only in Manual mode (see the next test), so the mode
            ' is set before the click.
            form.HpManual.Checked = True
            Click(form.HPOldBios)
            Assert.Equal({"OLD Bios Loaded Successfully.", "11.8.50.3425"}, Lines(form))
        End Using
    End Sub

    <Fact>
    Public Sub ModeButtonsSwitchTheOldBiosButtonAndTheSaveCaption()
        Using form As New Form1()
            form.Show()
            form.ecHpbtn.Checked = True
            ' Each mode is checked as a pair: the old-BIOS button's Enabled and the save button's
            ' caption.
            Assert.Equal({"False", "Save EC Bios"}, {form.HPOldBios.Enabled.ToString(), form.MakeHpBios.Text})
            form.HpManual.Checked = True
            Assert.Equal({"True", "Save Bios"}, {form.HPOldBios.Enabled.ToString(), form.MakeHpBios.Text})
            form.HPAuto.Checked = True
            Assert.Equal({"False", "Save Bios"}, {form.HPOldBios.Enabled.ToString(), form.MakeHpBios.Text})
        End Using
    End Sub

    ' Selects a package holding image as main.bin, saves it in Auto mode into the given files and
    ' gives the lines listed after the unpacking.
    Private Shared Function SaveBios(image As Byte(), messages As List(Of String), ParamArray saves As String()) As String()
        ' The file dialogs take their answers in order: first the package, then one save path for
        ' each chip.
        Using form As New Form1(), modals As New Modals({Images.Package("sp2.exe", Files("main.bin", image))}.Concat(saves).ToArray())
            form.Show()
            Click(form.hpBiosSelectBtn)
            Click(form.MakeHpBios)
            messages.AddRange(modals.Messages)
            ' Skip(2) drops the two lines of a good unpacking, leaving only the lines the save
            ' added.
            Return Lines(form).Skip(2).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub SaveBiosInAutoModeSavesTheChipImage()
        ' 512 KB (0x80000) with a descriptor at 0x10, one chip and size code 0, which the program
        ' reports as 512kb.
        Dim image As Byte() = Flash(&H80000, &H10, 1, 0)
        Dim saved As String = Path.Combine(NewFolder(), "chip.bin")
        Dim messages As New List(Of String)
        Assert.Equal({"File Descriptor Version-2", "Bios use 1 Single Chip structure with 512kb"}, SaveBios(image, messages, saved))
        Assert.Equal(image, File.ReadAllBytes(saved))
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub SaveBiosInAutoModeSavesEachOfTwoChipsFromItsOwnOffset()
        ' 1 MB with two chips whose size code 0 gives 512 KB each, so the second chip starts at
        ' 0x80000.
        Dim image As Byte() = Flash(&H100000, &H10, 2, 0)
        Dim folder As String = NewFolder()
        Dim messages As New List(Of String)
        Assert.Equal("Bios use 2 Chip structure with 512kb and 512kb", SaveBios(image, messages, Path.Combine(folder, "1.bin"), Path.Combine(folder, "2.bin")).Last())
        ' A message box comes between the two save dialogs.
        Assert.Equal({"Click Ok to Save SubBios Secoundry File."}, messages)
        Assert.Equal(Part(image, 0, &H80000), File.ReadAllBytes(Path.Combine(folder, "1.bin")))
        Assert.Equal(Part(image, &H80000, &H80000), File.ReadAllBytes(Path.Combine(folder, "2.bin")))
    End Sub

    <Fact>
    Public Sub SaveBiosDecodesAnImageWithoutADescriptorAtItsStart()
        ' The descriptor is at 0x1010 rather than 0x10, so the chip image starts at 0x1010 - 0x10
        ' = 0x1000, and its 512 KB run to the end of the 0x81000 bytes.
        Dim image As Byte() = Flash(&H81000, &H1010, 1, 0)
        Dim saved As String = Path.Combine(NewFolder(), "chip.bin")
        Assert.Equal({"No Discriptor found", "DeCoding....", "Bios use 1 Single Chip structure with 512kb"}, SaveBios(image, New List(Of String), saved))
        Assert.Equal(Part(image, &H1000, &H80000), File.ReadAllBytes(saved))
    End Sub

    <Fact>
    Public Sub SaveBiosWithoutAChosenBiosSaysSo()
        Using form As New Form1(), modals As New Modals()
            form.Show()
            Click(form.MakeHpBios)
            Assert.Equal({"Bios File not Selected"}, modals.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PackageWithTheRecoveryToolForcesManualModeWhoseSaveIsNotAddedYet()
        ' The recovery tool is itself a zip holding main.bin, and unpacking sp3.exe reaches that
        ' inner main.bin.
        Dim recovery As Byte() = File.ReadAllBytes(Images.Package("rec.zip", Files("main.bin", Flash(8192, 16))))
        Using form As New Form1(), modals As New Modals(Images.Package("sp3.exe", Files("HPBIOSUPDREC.exe", recovery)))
            form.Show()
            Click(form.hpBiosSelectBtn)
            Assert.Equal({"main.bin"}, Listed(form))
            ' Manual mode is forced, and Auto cannot be chosen again.
            Assert.True(form.HpManual.Checked And Not form.HPAuto.Enabled)
            Click(form.MakeHpBios)
            ' Saving in Manual mode without an old BIOS gives both messages, in this order.
            Assert.Equal({"OLD Bios File not Selected", "This Function Not added Yet. Wait For Next Version. Goto C:\Dormevia folder for file."}, modals.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SaveEcBiosSavesThe128KbFirmwareFoundByItsWholeSignatureOrSaysThereIsNone()
        ' No descriptor. The partial signatures at 0x100 and 0x200 must not match, so the EC part
        ' begins at the whole signature: 0x10008 - 8 = 0x10000, and 131072 bytes (128 KB) from
        ' there are saved.
        Dim image As Byte() = Flash(&H40000, -1)
        ' Parts of the signature before the whole one.
        Array.Copy(Text.Encoding.ASCII.GetBytes("EXE Ha"), 0, image, &H100, 6)
        Array.Copy(Text.Encoding.ASCII.GetBytes("ENE Hx"), 0, image, &H200, 6)
        Array.Copy(Text.Encoding.ASCII.GetBytes("ENE Haru"), 0, image, &H10008, 8)
        ' An ITE image without its signature, but with the signature's first byte at its end.
        Dim ite As Byte() = Flash(&H40000, -1)
        Array.Copy(Text.Encoding.ASCII.GetBytes("ITE Tech"), 0, ite, &H100, 8)
        ite(ite.Length - 1) = &HA5
        Dim saved As String = Path.Combine(NewFolder(), "ec.bin")
        ' Answers in order: the first package, the save path for its EC part, then the second
        ' package, which is given no save path.
        Using form As New Form1(), modals As New Modals(Images.Package("sp4.exe", Files("main.bin", image)), saved, Images.Package("sp5.exe", Files("main.bin", ite)))
            form.Show()
            Click(form.hpBiosSelectBtn)
            ' EC mode is set after each selection, because selecting a package checks Auto (as the
            ' unpacking test shows).
            form.ecHpbtn.Checked = True
            Click(form.MakeHpBios)
            Click(form.hpBiosSelectBtn)
            form.ecHpbtn.Checked = True
            Click(form.MakeHpBios)
            ' The ITE text is found, but without its signature nothing is saved.
            Assert.Equal({"ENE Found", "ITE Found", "No Ec Bios Found."}, modals.Messages)
            Assert.Equal(Part(image, &H10000, 131072), File.ReadAllBytes(saved))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheExtractorBringsTheLoginWindowBack()
        ' Not in a Using block, because Close already disposes a shown form.
        Dim form As New Form1()
        form.Show()
        form.Close()
        ' Closing Form1 shows the program's default LoginForm1. It is hidden again so that later
        ' tests start without it.
        Assert.True(MyProject.Forms.LoginForm1.Visible)
        MyProject.Forms.LoginForm1.Hide()
    End Sub
End Class
