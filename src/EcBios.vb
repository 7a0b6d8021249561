' Finds an embedded-controller image inside a BIOS file by byte-pattern search and saves 131072
' bytes from that offset. Offsets pass between methods as hex strings with no prefix, and callers
' prepend "&H" to turn them back into integers. AutoENE and AutoITE search for a fixed signature,
' step back to the image start and hand off to AutoExtractEcBios. ManualEC instead searches for
' the first 8 bytes of an existing EC file.
Imports System.IO

Public Class EcBios

    Public Function FindByteInBios(ByRef bytesToFind As Byte(), ByRef FromFilePath As String)
        Dim biosBytes As Byte() = File.ReadAllBytes(FromFilePath)
        Dim bytesMatched As Int32 = 0

        For startIndex As Int32 = 0 To biosBytes.Length - bytesToFind.Length
            bytesMatched = 0
            If biosBytes(startIndex) = bytesToFind(0) Then
                For i As Int32 = 0 To bytesToFind.Length - 1
                    If bytesToFind(i) = biosBytes(startIndex + i) Then
                        'found matching byte
                        bytesMatched += 1

                        ' The count starts again at each start index, and only the whole pattern
                        ' is a match.
                        If bytesMatched = bytesToFind.Length Then
                            ' The offset is formatted as uppercase hex with at least two digits,
                            ' so 300 becomes "12C". A hit at offset 0 returns "00", not the "&H0"
                            ' no-match value.
                            Return startIndex.ToString("X2")
                        End If

                    Else
                        bytesMatched = 0
                    End If
                Next
            End If
        Next

        Return "&H0"
    End Function
    Public Function AutoExtractEcBios(ByRef path As String, ByRef FromLocation As String, ByRef SaveFileDialog1 As SaveFileDialog)
        Dim biosBytes As Byte() = File.ReadAllBytes(path)
        Dim extractBytes As Byte()
        ' The hex text is converted implicitly to an integer count. Take yields fewer than 131072
        ' bytes if the file ends sooner.
        extractBytes = biosBytes.Skip("&H" & FromLocation).Take(131072).ToArray


        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            File.WriteAllBytes(SaveFileDialog1.FileName, extractBytes)
        End If

        Return 0
    End Function
    Public Function GetEcLocationOldEC(ByRef fromNewBiospath As String, ByRef oldECpath As String, ByRef fromLocation As String)
        Dim biosBytes As Byte() = File.ReadAllBytes(fromNewBiospath)
        ' Only bytes from fromLocation onward are searched, so a hit index is relative to that
        ' slice.
        biosBytes = biosBytes.Skip("&H" & fromLocation).ToArray
        Dim tofind As Byte() = File.ReadAllBytes(oldECpath)
        tofind = tofind.Take(8).ToArray
        Dim bytesMatched As Int32 = 0

        ' Any exception in the scan is swallowed, and the method falls through to "0".
        Try
            For startIndex As Int32 = 0 To biosBytes.Length - tofind.Length
                bytesMatched = 0
                If biosBytes(startIndex) = tofind(0) Then
                    For i As Int32 = 0 To tofind.Length - 1
                        If tofind(i) = biosBytes(startIndex + i) Then
                            'found matching byte
                            bytesMatched += 1

                            If bytesMatched = tofind.Length Then
                                ' Adding fromLocation back gives an absolute file offset. For
                                ' example, a start of "1000" and a hit at 0x20 gives 0x1020,
                                ' returned as "1020".
                                startIndex = CInt("&H" & fromLocation) + startIndex
                                MessageBox.Show(startIndex.ToString("X2"))
                                'This EC Location Relative 
                                Return startIndex.ToString("X2")
                            End If

                        Else
                            bytesMatched = 0
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try

        ' No match returns "0" rather than "&H0", so ManualEC then extracts from the start of the
        ' file.
        Return "0"
    End Function
    Public Function ManualEC(ByRef fromNewBiospath As String, ByRef oldECpath As String, ByRef fromLocation As String, ByRef SaveFileDialog1 As SaveFileDialog, ByRef ListView2 As ListView)
        Dim extractBytes As Byte()
        ' The fromLocation passed in is overwritten, and the search always begins at offset 0.
        fromLocation = GetEcLocationOldEC(fromNewBiospath, oldECpath, "0")
        extractBytes = File.ReadAllBytes(fromNewBiospath).Skip("&H" & fromLocation).Take(131072).ToArray
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then

            File.WriteAllBytes(SaveFileDialog1.FileName, extractBytes)
            ListView2.Items.Add("File Saved. ")
            ListView2.EnsureVisible(ListView2.Items.Count - 1)
        Else
            MessageBox.Show("Cancle BY User file not saved.")
        End If


        Return 0
    End Function
    Public Function AutoENE(ByRef path As String, ByRef SaveFileDialog1 As SaveFileDialog)
        Dim signature As Byte() = {&H45, &H4E, &H45, &H20, &H48, &H61}
        Dim found As Object
        'ENE Ha
        found = FindByteInBios(signature, path)
        ' The text is compared against FindByteInBios's no-match value. In that case the message
        ' box result is returned instead of "0".
        If found = "&H0" Then Return MessageBox.Show("No Ec Bios Found.")
        Dim start As Int32
        ' The image begins 8 bytes before the signature. For example, a hit at "10008" gives
        ' 0x10000, which is passed as "10000".
        start = CInt("&H" + found) - 8

        AutoExtractEcBios(path, start.ToString("X2"), SaveFileDialog1)
        Return "0"
    End Function
    Public Function AutoITE(ByRef path As String, ByRef SaveFileDialog1 As SaveFileDialog)
        Dim signature As Byte() = {&HA5, &HA5, &HA5, &HA5, &HA5, &HA5}
        Dim start As Int32
        Dim found As Object
        found = FindByteInBios(signature, path)
        If found = "&H0" Then Return MessageBox.Show("No Ec Bios Found.")

        ' For this signature the image begins 0x40 bytes earlier. For example, a hit at "1040"
        ' gives "1000".
        start = CInt("&H" + found) - &H40
        AutoExtractEcBios(path, start.ToString("X2"), SaveFileDialog1)

        Return "0"
    End Function

End Class
