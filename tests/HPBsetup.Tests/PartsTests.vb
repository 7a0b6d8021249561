<Collection("Program")>
Public Class PartsTests
    Private ReadOnly standIns As StandIns

    Public Sub New(standIns As StandIns)
        Me.standIns = standIns
    End Sub

    ''' <summary>
    ''' Each call writes into its own new folder, so two files of one test never share a path even
    ''' though both are named image.bin.
    ''' </summary>
    Private Shared Function Saved(image As Byte()) As String
        Dim file As String = Path.Combine(NewFolder(), "image.bin")
        IO.File.WriteAllBytes(file, image)
        Return file
    End Function

    ''' <summary>
    ''' ReadDataFromFile writes its findings into the given ListView, and their texts are returned
    ''' in order.
    ''' </summary>
    Private Shared Function Read(image As Byte()) As String()
        Dim list As New ListView()
        Call New Descriptor().ReadDataFromFile(list, Saved(image))
        Return list.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray()
    End Function

    <Fact>
    Public Sub ReadDataFromFileListsTheDescriptorRegionsAndTheMeVersion()
        Dim image(8191) As Byte
        ' The byte 4 at 0x16 puts the region table at 4 × 0x10 = 0x40, where the entries below are
        ' written.
        Array.Copy(New Byte() {&H5A, &HA5, &HF0, &HF}, 0, image, &H10, 4)
        image(&H16) = 4
        image(&H18) = 6
        ' Each entry holds two 16-bit little-endian counts of 4 KB blocks, base then limit. For
        ' example, 00 02 FF 07 gives base 0x200 and limit 0x7FF, that is 0200000-07FFFFF. The two
        ' FF 7F 00 00 entries have a base above their limit and are not listed.
        Array.Copy(New Byte() {0, 0, 0, 0, 0, 2, &HFF, 7, 1, 0, &HFF, 1, &HFF, &H7F, 0, 0, &HFF, &H7F, 0, 0}, 0, image, &H40, 20)
        MeVersion(image, &H1000)
        Assert.Equal({"Bios Valid Signature Found", "FDv1 Found ", " ", "-----Bios Details-----",
                      "Descriptor Region: 0000000-0000FFF", "Bios Region:       0200000-07FFFFF", "Me Region:         0001000-01FFFFF",
                      " ", "------ME-Region Details-------", "Me Version: 11.8.50.3425"}, Read(image))
    End Sub

    <Fact>
    Public Sub ReadDataFromFileRefusesSmallImagesAndImagesWithoutTheSignature()
        ' A 4 KB image is refused even with a signature, and an 8 KB image is refused without one.
        Assert.Equal({"No Bios Fit for Editting."}, Read(Flash(4096, &H10)))
        Assert.Equal({"No Bios Fit for Editting."}, Read(Flash(8192, -1)))
    End Sub

    <Fact>
    Public Sub ManualEcSavesFromWhereTheOldEcStartsOrSaysTheUserCancelled()
        Dim oldEc As Byte() = {&HEC, &HE1, &HE2, &HE3, &HE4, &HE5, &HE6, &HE7, &HE8}
        Dim newBios As Byte() = Flash(&H30000, -1)
        ' The old EC's first two bytes before its whole start.
        Array.Copy(oldEc, 0, newBios, &H1000, 2)
        ' The program reports and saves from the whole start at 0x2000, not from the two-byte
        ' match at 0x1000.
        Array.Copy(oldEc, 0, newBios, &H2000, 8)
        Dim target As String = Path.Combine(NewFolder(), "ec.bin")
        Dim list As New ListView()
        ' Answers: the save path for the first call, then a cancel for the second.
        Using modals As New Modals(target, Nothing), dialog As New SaveFileDialog()
            Dim location As String = "0"
            Call New EcBios().ManualEC(Saved(newBios), Saved(oldEc), location, dialog, list)
            Call New EcBios().ManualEC(Saved(newBios), Saved(oldEc), location, dialog, list)
            Assert.Equal({"2000", "2000", "Cancle BY User file not saved."}, modals.Messages)
        End Using
        ' Only the first call logs a save.
        Assert.Equal({"File Saved. "}, list.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text))
        ' 128 KB taken from 0x2000.
        Assert.Equal(Part(newBios, &H2000, 131072), File.ReadAllBytes(target))
    End Sub

    <Fact>
    Public Sub DownloadSavesTheServersFileInTheWorkFolderOrNamesTheMissingOne()
        Directory.CreateDirectory("c:/Dormevia")
        ' Deleted first, so that the file's existence afterwards shows that this download wrote
        ' it.
        File.Delete("c:/Dormevia/blank.png")
        Using modals As New Modals()
            Call New Download().c(standIns.Root, "blank.png")
            ' The server answers 404 to every GET except blank.png, and the message names the full
            ' address.
            Call New Download().c(standIns.Root, "missing.fd")
            Assert.Equal({"Server File not found. " & standIns.Root & "missing.fd"}, modals.Messages)
        End Using
        Assert.True(File.Exists("c:/Dormevia/blank.png"))
    End Sub

    <Fact>
    Public Sub HpMaunalBtnCaptionsTheOldBiosButtonByTheRadioButtonsName()
        Dim captions As New List(Of String)
        Dim button As New Button With {.Text = "Select HP Old Bios"}
        ' A name other than the three known ones leaves the caption as it was.
        For Each name In {"other", "ecHpbtn", "mainHpBtn", "subHPbtn"}
            Call New HpBios().HpMaunalBtn(New RadioButton With {.Name = name}, button)
            captions.Add(button.Text)
        Next
        Assert.Equal({"Select HP Old Bios", "Select your Old EC bios.", "Select your Old Main bios.", "Select your Old Sub bios."}, captions)
    End Sub

    <Fact>
    Public Sub ChipSizesTakeFourBitCodesWhenTheRegionCountIsThreeOrMore()
        Dim image As Byte() = Flash(8192, &H10, 2)
        ' A region count of 3 makes the byte at 0x30 hold a 4-bit code for each chip: 0x56 gives 6
        ' for the first chip, shown as 32MB, and 5 for the second, shown as 16MB.
        image(&H17) = 3
        image(&H30) = &H56
        Dim sizes As String() = New Descriptor().GetSizeOfBiosChips(Saved(image), "10", 2)
        Assert.Equal({"32MB", "16MB"}, sizes.Select(Function(size) CStr(New HpBios().Chipsize(size))))
    End Sub

    <Fact>
    Public Sub FindDescriptorGivesTheFileOffsetFromALaterStartOrFfWhenNoneFollows()
        Dim file As String = Saved(Flash(&H2000, &H1010))
        ' From 0x1000, the descriptor at 0x1010 is found and given as a hex offset. From 0x1011
        ' none follows, and the answer is "ff".
        Assert.Equal({"1010", "ff"}, {New Descriptor().FindDescriptor(file, "1000"), New Descriptor().FindDescriptor(file, "1011")})
    End Sub
End Class
