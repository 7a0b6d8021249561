''' <summary>
''' Finds the "$MN2" marker in a binary file and decodes the four 16-bit fields that follow it into
''' a dotted version string. FindByte returns the marker's offset as hex text. PullMeDetails turns
''' that text back into a number by prefixing "&amp;H", then asks ReadData for each field's two
''' bytes.
''' </summary>
Public Class MeRegionFunctions
    Public Function ReadData(ByRef path As String, ByRef STARTADD As Integer, ByRef ENDADD As Integer)

        Dim fs As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
        Dim br As New IO.BinaryReader(fs)
        Dim str As String = ""

        Try
            ' Walks from the higher address down to the lower one, so a little-endian field comes
            ' out as big-endian hex. When STARTADD is less than ENDADD, nothing is read and the
            ' result is "".
            For i As Integer = STARTADD To ENDADD Step -1
                br.BaseStream.Position = i
                str = str & br.ReadByte().ToString("X2")

            Next

        Finally
            fs.Close()
            br.Close()
        End Try

        Return str

    End Function

    Public Function FindByte(ByRef path As String, ByRef searchText As String, ByRef fromLocation As Integer)

        Dim FileBinaryContent As Byte() = System.IO.File.ReadAllBytes(path)
        Dim searchByteTextBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(searchText)
        Dim foundPattern As Integer = 0

        For index = fromLocation To FileBinaryContent.Length() - searchByteTextBytes.Length

            If (FileBinaryContent(index) = searchByteTextBytes(0)) Then

                For searchIndex = 0 To searchText.Length() - 1

                    If (FileBinaryContent(index + searchIndex) = searchByteTextBytes(searchIndex)) Then
                        foundPattern += 1
                        ' A hit is reported only once more than three consecutive bytes have
                        ' matched.
                        If (searchIndex = searchText.Length() - 1 AndAlso foundPattern > 3) Then
                            Return index.ToString("X2")
                        End If
                    Else
                        foundPattern = 0
                    End If
                Next
            End If
        Next

        ' "0" is the not-found result that PullMeDetails checks for.
        Return "0"

    End Function

    Public Function PullMeDetails(ByRef path As String)

        Dim beginpoint = FindByte(path, "$MN2", 0)
        If (beginpoint = "0") Then
            Return New Object() {"No Me-Region Found", False}
        End If

        ' With the marker at 0x10, "&H10"+9 gives 25, so bytes 25 and 24 are read; the bytes 0B
        ' and 00 at offsets 24 and 25 yield "000B".
        Dim versionA = ReadData(path, "&H" + beginpoint + 9, "&H" + beginpoint + 8)
        Dim versionB = ReadData(path, "&H" + beginpoint + 11, "&H" + beginpoint + 10)
        Dim versionC = ReadData(path, "&H" + beginpoint + 13, "&H" + beginpoint + 12)
        Dim versionD = ReadData(path, "&H" + beginpoint + 15, "&H" + beginpoint + 14)

        ' CDec("&H000B") gives 11, so each field prints in decimal.
        Dim versionlong As String = (CDec("&H" + versionA)).ToString & "." & (CDec("&H" + versionB)).ToString & "." & (CDec("&H" + versionC)).ToString & "." & (CDec("&H" + versionD)).ToString
        Dim versionshort As String = (CDec("&H" + versionA)).ToString & "." & (CDec("&H" + versionB)).ToString

        Return New String() {versionlong, versionshort}

    End Function

End Class
