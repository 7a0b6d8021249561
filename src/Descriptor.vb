' Finds and decodes the descriptor of a firmware image file by its four-byte signature, then
' reports what it finds in a WinForms ListView. Most methods take the file path and an offset as
' hex text without "&H". They reread the whole file with File.ReadAllBytes and return hex text, so
' the offset FindDescriptor returns can be passed on as Descriptorlocation to FCBA, FMBA and
' GetSizeOfBiosChips. GetSizeOfBiosChips calls FCBA itself to find the byte it decodes.
' ReadDataFromFile works on its own from fixed offsets, stores the region bounds in class fields,
' and uses HpBios.ReadData and MeRegionFunctions.PullMeDetails for the values it lists. Offsets
' are parsed with CInt("&H" + ...), so non-hex text throws.
Imports System.IO
Imports System.Windows.Forms
Public Class Descriptor
    ''' <summary>
    ''' Signature bytes in file order; CheckDescriptor and FindDescriptor compare against this
    ''' array, while ReadDataFromFile compares the same bytes as the text "5AA5F00F".
    ''' </summary>
    Private ReadOnly Descriptor_Signature As Byte() = {&H5A, &HA5, &HF0, &HF}
    ''' <summary>
    ''' Declared without a type, so these are Object; only ReadDataFromFile fills them, and they
    ''' keep the last image's hex bounds between calls, while the GBE, PDR and UKN ranges are
    ''' locals.
    ''' </summary>
    Dim descriptorAddress_start, descriptorAddress_end, biosRegionAddress_start, biosRegionAddress_end, meRegionAddress_start, meRegionAddress_end, ecRegionAddress_start, ecRegionAddress_end
    ''' <summary>
    ''' Starts True; ReadDataFromFile sets it False when the signature at 0x10 is missing and True
    ''' when it is present.
    ''' </summary>
    Dim allow = True

    ''' <summary>
    ''' Scans from hex offset fromLocation and returns the absolute offset of the signature's first
    ''' byte as hex text of at least two digits; e.g. fromLocation "1000" with a match 0x10 bytes
    ''' into the skipped buffer gives "1010".
    ''' </summary>
    Public Function FindDescriptor(ByRef path As String, ByRef fromLocation As String)
        Try
            ' Skipping past the end of the file gives an empty array, so the loop does not run and
            ' "ff" is returned without a message.
            Dim buff = File.ReadAllBytes(path).Skip(CInt("&H" + fromLocation)).ToArray
            Dim temp = 0
            For loc As Integer = 0 To buff.Length - 1
                temp = 0
                If buff(loc) = Descriptor_Signature(0) Then
                    For i = 0 To 3
                        ' buff(loc + i) is read without a bounds check, so a first signature byte
                        ' within the last three bytes raises an exception; the Catch shows the
                        ' message and execution falls through to "ff".
                        If Descriptor_Signature(i) = buff(loc + i) Then
                            temp = temp + 1
                            ' Returns once the count reaches 4, so a hit needs all four
                            ' signature bytes.
                            If temp = 4 Then
                                loc = CInt("&H" + fromLocation) + loc
                                Return loc.ToString("X2")
                            End If
                        Else
                            ' Only four comparisons are made per position, so after any mismatch
                            ' the count cannot reach 4 at this position.
                            temp = 0
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("maybe older version. Descriptor not found. error-1")
        End Try


        ' "ff" marks both a clean miss and a caught error; if it is passed on as
        ' Descriptorlocation it is read as offset 0xFF.
        Return "ff"
    End Function
    Public Function GetNumberOfBiosChips(ByRef path As String, ByRef Descriptorlocation As String)
        ' Returns a one-element Byte array holding the byte five past the descriptor, not a
        ' scalar; a file shorter than that gives an empty array.
        Dim NumberOfBiosChips_Current As Byte() = File.ReadAllBytes(path).Skip(CInt("&H" + Descriptorlocation) + 5).Take(1).ToArray
        Return NumberOfBiosChips_Current
    End Function

    ''' <summary>
    ''' Decodes the byte at the FCBA address into chip sizes written as the last byte offset in hex
    ''' (size minus one): code 0 is 7FFFF, which is 512 KiB minus one, and each step doubles. Entry
    ''' 1 stays "Not Used" unless num is 2, and a code missing from the table leaves entry 0 as "".
    ''' </summary>
    Public Function GetSizeOfBiosChips(ByRef path As String, ByRef Descriptorlocation As String, ByRef num As Integer)
        Dim sizeAddress_HEX_0 As Object
        Dim sizeAddress_Binary_0 As String
        Dim SizeOfBiosChips As String()
        ' The byte at descriptor+7 decides between the 3-bit and the 4-bit size fields below.
        Dim NumberOfRegions As Byte() = File.ReadAllBytes(path).Skip(CInt("&H" + Descriptorlocation) + 7).Take(1).ToArray

        sizeAddress_HEX_0 = FCBA(path, Descriptorlocation) ' Figure out bios address in hex.
        ' Convert.ToString with base 2 drops leading zeros, hence the PadLeft to 8; character 0 is
        ' then bit 7 and character 7 is bit 0.
        sizeAddress_Binary_0 = Convert.ToString(File.ReadAllBytes(path).Skip(CInt("&H" + sizeAddress_HEX_0.ToString) + 0).Take(1).ToArray(0), 2)
        sizeAddress_Binary_0 = sizeAddress_Binary_0.PadLeft(8, "0")

        ' 3-bit layout: chip 1 comes from bits 2-0 and chip 2 from bits 5-3; e.g. byte 0x25 =
        ' "00100101" gives "101" → FFFFFF and "100" → 7FFFFF.
        If NumberOfRegions(0) < 3 Then 'for single and dual channel separate calculation is required.
            Dim s1_0, s2_0 As String
            s1_0 = (sizeAddress_Binary_0(5) & sizeAddress_Binary_0(6) & sizeAddress_Binary_0(7))
            s2_0 = (sizeAddress_Binary_0(2) & sizeAddress_Binary_0(3) & sizeAddress_Binary_0(4))
            SizeOfBiosChips = {"", "Not Used"}
            Select Case s1_0
                Case "000"
                    SizeOfBiosChips(0) = "7FFFF"
                Case "001"
                    SizeOfBiosChips(0) = "FFFFF"
                Case "010"
                    SizeOfBiosChips(0) = "1FFFFF"
                Case "011"
                    SizeOfBiosChips(0) = "3FFFFF"
                Case "100"
                    SizeOfBiosChips(0) = "7FFFFF"

                Case "101"
                    SizeOfBiosChips(0) = "FFFFFF"
            End Select
            If num = 2 Then
                Select Case s2_0
                    Case "000"
                        SizeOfBiosChips(1) = "7FFFF"
                    Case "001"
                        SizeOfBiosChips(1) = "FFFFF"
                    Case "010"
                        SizeOfBiosChips(1) = "1FFFFF"
                    Case "011"
                        SizeOfBiosChips(1) = "3FFFFF"
                    Case "100"
                        SizeOfBiosChips(1) = "7FFFFF"
                    Case "101"
                        SizeOfBiosChips(1) = "FFFFFF"
                End Select
            End If
            Return SizeOfBiosChips
        Else
            ' 4-bit layout: chip 1 is the low nibble and chip 2 the high nibble; the same byte
            ' 0x25 gives "0101" → FFFFFF and "0010" → 1FFFFF, and codes 0110 and 0111 add 1FFFFFF
            ' and 3FFFFFF.
            Dim s1, s2 As String
            s1 = (sizeAddress_Binary_0(4) & sizeAddress_Binary_0(5) & sizeAddress_Binary_0(6) & sizeAddress_Binary_0(7))
            s2 = (sizeAddress_Binary_0(0) & sizeAddress_Binary_0(1) & sizeAddress_Binary_0(2) & sizeAddress_Binary_0(3))
            SizeOfBiosChips = {"", "Not Used"}
            Select Case s1
                Case "0000"
                    SizeOfBiosChips(0) = "7FFFF"
                Case "0001"
                    SizeOfBiosChips(0) = "FFFFF"
                Case "0010"
                    SizeOfBiosChips(0) = "1FFFFF"
                Case "0011"
                    SizeOfBiosChips(0) = "3FFFFF"
                Case "0100"
                    SizeOfBiosChips(0) = "7FFFFF"
                Case "0101"
                    SizeOfBiosChips(0) = "FFFFFF"
                Case "0110"
                    SizeOfBiosChips(0) = "1FFFFFF"
                Case "0111"
                    SizeOfBiosChips(0) = "3FFFFFF"
            End Select
            If num = 2 Then
                Select Case s2
                    Case "0000"
                        SizeOfBiosChips(1) = "7FFFF"
                    Case "0001"
                        SizeOfBiosChips(1) = "FFFFF"
                    Case "0010"
                        SizeOfBiosChips(1) = "1FFFFF"
                    Case "0011"
                        SizeOfBiosChips(1) = "3FFFFF"
                    Case "0100"
                        SizeOfBiosChips(1) = "7FFFFF"
                    Case "0101"
                        SizeOfBiosChips(1) = "FFFFFF"
                    Case "0110"
                        SizeOfBiosChips(1) = "1FFFFFF"
                    Case "0111"
                        SizeOfBiosChips(1) = "3FFFFFF"
                End Select
            End If
            Return SizeOfBiosChips
        End If

    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''fmba'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Validatefmba(ByRef filePath As String, ByRef fmba As String) ' Validate FMBA
        ' Reads the two bytes two past the given hex address and returns fmba unchanged when both
        ' are 0xFF, otherwise "0".
        Dim fmba_Hex_Address As Byte() = File.ReadAllBytes(filePath).Skip(CInt("&H" + fmba) + 2).Take(2).ToArray
        ' And evaluates both sides; near the end of the file Take(2) yields fewer bytes, so index
        ' 1 throws, and nothing here catches it.
        If fmba_Hex_Address(0).ToString("X2") = "FF" And fmba_Hex_Address(1).ToString("X2") = "FF" Then
            Return fmba
        End If
        Return "0"
    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''descriptor''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function CheckDescriptor(ByRef filePath As String)
        ' The signature is checked at offset 0 first, then at offset 16, labelled Version-1 and
        ' Version-2; a file too short yields fewer bytes, so SequenceEqual is False. The file is
        ' read twice.
        Dim descriptorSignatureV1() As Byte = File.ReadAllBytes(filePath).Take(4).ToArray
        Dim descriptorSignatureV2() As Byte = File.ReadAllBytes(filePath).Skip(16).Take(4).ToArray
        If descriptorSignatureV1.SequenceEqual(Descriptor_Signature) = True Then
            Return "File Descriptor Version-1"
        ElseIf descriptorSignatureV2.SequenceEqual(Descriptor_Signature) Then
            Return "File Descriptor Version-2"
        Else
            Return "No Discriptor found"
        End If
    End Function

    ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function FCBA(ByRef filePath As String, ByRef Descriptorlocation As String) ' Figure out FCBA Address
        ' The byte at descriptor+4 gets a "0" appended in hex, which multiplies it by 16, and is
        ' counted from 0x10 before the descriptor; e.g. descriptor "10" and byte 03 give 0x10 -
        ' 0x10 + 0x30 = "30".
        Dim FCBA_Hex_Address_0 As Byte() = File.ReadAllBytes(filePath).Skip(CInt("&H" + Descriptorlocation) + 4).Take(1).ToArray
        Dim FCBA_Hex_Address_1 As String
        FCBA_Hex_Address_1 = FCBA_Hex_Address_0(0).ToString("X2") & "0"
        Return (CInt("&H" + Descriptorlocation) - &H10 + CInt("&H" + FCBA_Hex_Address_1)).ToString("X2")
    End Function

    ''' <summary>
    ''' Uses the same formula with the byte at descriptor+8, but Hex() adds no padding, so a zero
    ''' result is "0", the same text Validatefmba returns when its check fails.
    ''' </summary>
    Public Function FMBA(ByRef filePath As String, ByRef Descriptorlocation As String) ' Figure out fMBA Address
        Dim FMBA_Hex_Address_2 As Byte() = File.ReadAllBytes(filePath).Skip(CInt("&H" + Descriptorlocation) + 8).Take(1).ToArray
        Dim FMBA_Hex2 As String
        FMBA_Hex2 = FMBA_Hex_Address_2(0).ToString("X2") & "0"
        Dim value = CInt("&H" + Descriptorlocation) + CInt("&H" + FMBA_Hex2) - &H10
        Return Hex(value)
    End Function
    ''' <summary>
    ''' Checks the signature at fixed offset 0x10, reads the version byte and the region table, and
    ''' writes a report to listview2; it always returns 0, and a file under 8192 (0x2000) bytes only
    ''' gets a rejection line.
    ''' </summary>
    Public Function ReadDataFromFile(ByRef listview2 As ListView, ByRef filepath As String)
        Dim Validate_Hex = ""
        Dim pick_Hex_values = "5AA5F00F"
        ' Opened read-only; on the short-file path it stays open until the close at leave_finally.
        Dim bios_FileStream As FileStream = New FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read)
        Dim BINARY_SIGNATURE As BinaryReader = New BinaryReader(bios_FileStream)
        Dim bios_Class As HpBios = New HpBios()
        Dim me_Class As MeRegionFunctions = New MeRegionFunctions()
        If bios_FileStream.Length < 8192 Then
            listview2.Items.Add("No Bios Fit for Editting.")
        Else
            Dim descriptor_location_decimal As String
            Dim Descriptor_version As String

            '------------------------------------Signature Check Segment----------------------------------------------
            For i = &H10 To &H13 'This area contains the validation signature.
                BINARY_SIGNATURE.BaseStream.Position = i
                ' Each byte becomes two uppercase hex digits, so the text equals "5AA5F00F" only
                ' when the signature sits at 0x10.
                Validate_Hex += BINARY_SIGNATURE.ReadByte.ToString("X2")
            Next
            If Validate_Hex = pick_Hex_values Then
                listview2.Items.Add("Bios Valid Signature Found")
                allow = True
            Else
                listview2.Items.Add("No Bios Fit for Editting.")
                allow = False
                ' Skips the report and goes straight to the closes at leave_finally.
                GoTo leave_finally
            End If

            '------------------------------------DESCRIPTOR VERSION CHECK----------------------------------------------
            BINARY_SIGNATURE.BaseStream.Position = &H16
            ' The byte at 0x16 with "0" appended is multiplied by 16; e.g. 04 gives "&H040" =
            ' 0x40, the table base used by every ReadData call below.
            descriptor_location_decimal = "&H" + BINARY_SIGNATURE.ReadByte.ToString("X2") & "0"
            BINARY_SIGNATURE.BaseStream.Position = &H18
            Descriptor_version = BINARY_SIGNATURE.ReadByte.ToString("X2")

            ' The version byte is read from 0x18; only 06 and 08 add a line, but any value still
            ' steers the region filters below.
            If Descriptor_version = "06" Then
                listview2.Items.Add("FDv1 Found ")
            ElseIf Descriptor_version = "08" Then
                listview2.Items.Add(" FDv2 Found ")
            End If

            ' Closed before ReadData is called with the path; the second Close at leave_finally
            ' then runs on an already closed reader and stream, which Stream and BinaryReader
            ' allow.
            BINARY_SIGNATURE.Close() : bios_FileStream.Close()

            '--------------------------------starting address of each bios region-----------------------------------------------
            descriptorAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 1, CInt(descriptor_location_decimal) + 0) + "000"  'BIOS_region(Descriptor) start base address
            descriptorAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 3, CInt(descriptor_location_decimal) + 2) + "FFF"    'BIOS_region(Descriptor) end address
            biosRegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 5, CInt(descriptor_location_decimal) + 4) + "000"  'BIOS_region(Bios) start base address
            biosRegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 7, CInt(descriptor_location_decimal) + 6) + "FFF"      'BIOS_region(Bios) end address
            meRegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 9, CInt(descriptor_location_decimal) + 8) + "000"
            meRegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 11, CInt(descriptor_location_decimal) + 10) + "FFF"
            Dim gbeRegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 13, CInt(descriptor_location_decimal) + 12) + "000"
            Dim gbeRegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 15, CInt(descriptor_location_decimal) + 14) + "FFF"
            Dim pdrRegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 17, CInt(descriptor_location_decimal) + 16) + "000"
            Dim pdrRegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 19, CInt(descriptor_location_decimal) + 18) + "FFF"
            Dim UKN5RegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 21, CInt(descriptor_location_decimal) + 20) + "000"
            Dim UKN5RegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 23, CInt(descriptor_location_decimal) + 22) + "FFF"
            Dim UKN6RegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 25, CInt(descriptor_location_decimal) + 24) + "000"
            Dim UKN6RegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 27, CInt(descriptor_location_decimal) + 26) + "FFF"
            Dim UKN7RegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 29, CInt(descriptor_location_decimal) + 28) + "000"
            Dim UKN7RegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 31, CInt(descriptor_location_decimal) + 30) + "FFF"
            ecRegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 33, CInt(descriptor_location_decimal) + 32) + "000"
            ecRegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 35, CInt(descriptor_location_decimal) + 34) + "FFF"
            Dim UKN9RegionAddress_start = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 37, CInt(descriptor_location_decimal) + 36) + "000"
            Dim UKN9RegionAddress_end = bios_Class.ReadData(filepath, CInt(descriptor_location_decimal) + 39, CInt(descriptor_location_decimal) + 38) + "FFF"

            listview2.Items.Add(" ")
            listview2.Items.Add("-----Bios Details-----") 'ListView2 items 

            listview2.Items.Add("Descriptor Region: " + descriptorAddress_start + "-" + descriptorAddress_end)

            listview2.Items.Add("Bios Region:       " + biosRegionAddress_start + "-" + biosRegionAddress_end)

            listview2.Items.Add("Me Region:         " + meRegionAddress_start + "-" + meRegionAddress_end)

            ' A range is listed only when its start does not compare above its end; ranges that
            ' fail this are left out of the report.
            If gbeRegionAddress_start <= gbeRegionAddress_end Then
                listview2.Items.Add("GBE Region:        " + gbeRegionAddress_start + "-" + gbeRegionAddress_end)
            End If
            If pdrRegionAddress_start <= pdrRegionAddress_end Then
                listview2.Items.Add("PDR Region:        " + pdrRegionAddress_start + "-" + pdrRegionAddress_end)
            End If
            ' Together with the inner test: version 06 never lists UKN5-UKN9 or EC, version 08
            ' lists each only when start <= end, and any other version byte lists them regardless.
            If UKN5RegionAddress_start <= UKN5RegionAddress_end OrElse Descriptor_version <> "08" Then
                If Descriptor_version <> "06" Then
                    listview2.Items.Add("UKN5 Region:        " + UKN5RegionAddress_start + "-" + UKN5RegionAddress_end)
                End If
            End If

            If UKN6RegionAddress_start <= UKN6RegionAddress_end OrElse Descriptor_version <> "08" Then
                If Descriptor_version <> "06" Then
                    listview2.Items.Add("UKN6 Region:        " + UKN6RegionAddress_start + "-" + UKN6RegionAddress_end)
                End If
            End If
            If UKN7RegionAddress_start <= UKN7RegionAddress_end OrElse Descriptor_version <> "08" Then
                If Descriptor_version <> "06" Then
                    listview2.Items.Add("UKN7 Region:        " + UKN7RegionAddress_start + "-" + UKN7RegionAddress_end)
                End If
            End If
            If ecRegionAddress_start <= ecRegionAddress_end OrElse Descriptor_version <> "08" Then
                If Descriptor_version <> "06" Then
                    listview2.Items.Add("EC Region:        " + ecRegionAddress_start + "-" + ecRegionAddress_end)
                End If
            End If
            If UKN9RegionAddress_start <= UKN9RegionAddress_end OrElse Descriptor_version <> "08" Then
                If Descriptor_version <> "06" Then
                    listview2.Items.Add("UKN9 Region:        " + UKN9RegionAddress_start + "-" + UKN9RegionAddress_end)
                End If
            End If

            '----------------------------------------------------  ME version -----------------------------
            listview2.Items.Add(" ")
            listview2.Items.Add("------ME-Region Details-------")
            ' Only element 0 of the PullMeDetails result is shown.
            listview2.Items.Add("Me Version: " + me_Class.PullMeDetails(filepath)(0))
            ' Scrolls listview2 so the last added line is visible.
            listview2.EnsureVisible((listview2.Items.Count) - 1)

        End If


' Shared exit for the short-file path, the failed signature check and the finished report.
leave_finally:

        BINARY_SIGNATURE.Close()
        bios_FileStream.Close()
        Return 0
    End Function


End Class
