Imports System.Net

Public Class Download
    Public Function c(ByRef fileURL As String, ByRef file As String)
        Try
            Using webClient As New WebClient()
                ' The URL is fileURL and file joined as given; the copy keeps file's name under
                ' c:/Dormevia/.
                webClient.DownloadFile(fileURL & file, "c:/Dormevia/" & file)
                If webClient.IsBusy Then
                    MessageBox.Show("Download Fitc from server.. ")
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show("Server File not found. " & fileURL & file)
        End Try

        Return 0
    End Function
End Class
