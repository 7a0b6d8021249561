' A Windows Forms window that guides the user from an HP/Compaq BIOS executable to a saved BIOS
' image or embedded-controller image. Picking the executable extracts it into c:/Dormevia, fills
' HpBiosSelection with radio buttons for the candidate files and sets a mode. MakeHpBios then
' reads the checked button and sends it to HpBios or EcBios according to that mode. SelectorBtn
' carries the chosen file between these handlers. At startup the form also POSTs to the HadsUrl
' setting to load a side banner, and a click on the banner opens the link the server returns.
Imports System.IO
Imports System.Net
Public Class Form1
    ''' <summary>
    ''' Starts as a detached RadioButton until a handler replaces it with a checked one; its Name is
    ''' later joined to c:/Dormevia to form file paths.
    ''' </summary>
    Dim SelectorBtn As New RadioButton
    Public Sub BiosFile_Click(sender As Object, e As EventArgs)
        ' DirectCast throws InvalidCastException if this handler is attached to anything other
        ' than a RadioButton.
        SelectorBtn = DirectCast(sender, RadioButton)
    End Sub
    Private Sub HpBiosSelectBtn_Click(sender As Object, e As EventArgs) Handles hpBiosSelectBtn.Click
        ' Clears the log, locks the HpBios panel while work runs and defaults the mode to
        ' automatic.
        ListView3.Clear()
        HpBios.Enabled = False
        HPAuto.Checked = True
        HPAuto.Enabled = True

        Try
            ProgressBar5.Value = 0

            If OpenFileDialog1.ShowDialog() <> DialogResult.Cancel Then
                hpBiosSelectBtn.Text = OpenFileDialog1.FileName
                ProgressBar5.Value = 100
                ' The whole executable is read as text so a plain substring search can find an
                ' embedded name; this read happens before the extension check.
                Dim BiosContent = File.ReadAllText(hpBiosSelectBtn.Text)
                If Path.GetExtension(hpBiosSelectBtn.Text).ToLower = ".exe" Then
                    Dim extractor As New HpBios
                    extractor.Extract(OpenFileDialog1.FileName, ListView3)
                    extractor.GetBiosFiles("c:/Dormevia", HpBiosSelection, SelectorBtn)
                    ' An executable containing "HPBIOSUPDREC.exe" forces manual mode, and
                    ' HpManual_CheckedChanged then enables the old-BIOS picker.
                    If BiosContent.Contains("HPBIOSUPDREC.exe") Then
                        HpManual.Checked = True
                        HPAuto.Enabled = False
                    End If
                    ' No buttons means extraction yielded nothing; the button text goes back to
                    ' "Select HP Bios", which MakeHpBios treats as "no file chosen".
                    If HpBiosSelection.Controls.Count = 0 Then
                        hpBiosSelectBtn.Text = "Select HP Bios"
                        MessageBox.Show("No Files - Cancle")
                    End If
                Else
                    hpBiosSelectBtn.Text = "Select HP Bios"
                    MessageBox.Show("Please Select Proper HP/Compaq Executable Bios File.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' Placed after Try/Catch so an exception never leaves the panel disabled.
        HpBios.Enabled = True
    End Sub
    Private Sub HPOldBios_Click(sender As Object, e As EventArgs) Handles HPOldBios.Click
        HpBios.Enabled = False
        Try
            ProgressBar5.Value = 0
            If OpenFileDialog2.ShowDialog() <> DialogResult.Cancel Then
                HPOldBios.Text = OpenFileDialog2.FileName
                ProgressBar5.Value = 100
                ListView3.Items.Add("OLD Bios Loaded Successfully.")
                ListView3.EnsureVisible(ListView3.Items.Count - 1)
                Dim MEinfo As New MeRegionFunctions
                ' Logs only element 0 of the result from PullMeDetails; EnsureVisible scrolls the
                ' list to the newest line.
                ListView3.Items.Add(MEinfo.PullMeDetails(HPOldBios.Text)(0).ToString)
                ListView3.EnsureVisible(ListView3.Items.Count - 1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        HpBios.Enabled = True
    End Sub
    ''' <summary>
    ''' Each of the three mode handlers acts only when its button becomes checked, so the button
    ''' just checked sets the state. Auto and EC modes disable HPOldBios, while manual mode enables
    ''' it.
    ''' </summary>
    Private Sub HPAuto_CheckedChanged(sender As Object, e As EventArgs) Handles HPAuto.CheckedChanged
        If HPAuto.Checked = True Then
            HPOldBios.Enabled = False
            MakeHpBios.Enabled = True
            MakeHpBios.Text = "Save Bios"
        End If
    End Sub

    Private Sub HpManual_CheckedChanged(sender As Object, e As EventArgs) Handles HpManual.CheckedChanged
        If HpManual.Checked = True Then
            HPOldBios.Enabled = True
            MakeHpBios.Enabled = True
            MakeHpBios.Text = "Save Bios"
        End If
    End Sub

    Private Sub EcHpbtn_CheckedChanged(sender As Object, e As EventArgs) Handles ecHpbtn.CheckedChanged
        If ecHpbtn.Checked = True Then
            HPOldBios.Enabled = False
            MakeHpBios.Enabled = True
            MakeHpBios.Text = "Save EC Bios"
        End If
    End Sub

    Private Sub MakeHpBios_Click(sender As Object, e As EventArgs) Handles MakeHpBios.Click
        HpBios.Enabled = False
        Try
            ' item is late-bound, so .checked is resolved at run time. If several buttons are
            ' checked, the last one wins. If none is checked, SelectorBtn keeps its earlier value.
            For Each item In HpBiosSelection.Controls
                If item.checked Then
                    SelectorBtn = item
                End If
            Next

            ' Compares against the same sentinel text that HpBiosSelectBtn_Click restores on
            ' failure.
            If hpBiosSelectBtn.Text = "Select HP Bios" Then
                MessageBox.Show("Bios File not Selected")
            Else
                If HPAuto.Checked Then
                    Dim Autofix As New HpBios
                    Autofix.Autochecked(ListView3, SelectorBtn, SaveFileDialog1)
                ElseIf HpManual.Checked Then
                    If HPOldBios.Text = "Select HP Old Bios" Then
                        MessageBox.Show("OLD Bios File not Selected")
                    End If
                    MessageBox.Show("This Function Not added Yet. Wait For Next Version. Goto C:\Dormevia folder for file.")
                ElseIf ecHpbtn.Checked = True Then
                    Dim newec As New HpBios
                    Dim BiosContent = ""
                    Dim Filename = ""
                    Dim extfile = "c:/Dormevia/" + SelectorBtn.Name
                    Dim decfile = "c:/Dormevia/" + SelectorBtn.Name + ".dec"
                    Dim ecb As New EcBios
                    ' After Ecdecode runs, the ".dec" file is preferred over the raw extracted
                    ' file. If neither exists, BiosContent stays empty and the check below reaches
                    ' "No Ec Bios Found."
                    newec.Ecdecode(SelectorBtn)
                    If File.Exists(decfile) Then
                        BiosContent = IO.File.ReadAllText(decfile)
                        Filename = decfile
                    ElseIf File.Exists(extfile) Then
                        BiosContent = IO.File.ReadAllText(extfile)
                        Filename = extfile
                    End If
                    ' ENE is tested first, so a file holding both signatures counts as ENE. For
                    ' example, a button named "X" gives the suggested save name "ENE_128kb_X".
                    If BiosContent.Contains("ENE Haru") Then
                        MessageBox.Show("ENE Found")
                        SaveFileDialog1.FileName = "ENE_128kb_" + SelectorBtn.Name
                        ecb.AutoENE(Filename, SaveFileDialog1)
                    ElseIf BiosContent.Contains("ITE Tech") Then
                        MessageBox.Show("ITE Found")
                        SaveFileDialog1.FileName = "ITE_128kb_" + SelectorBtn.Name
                        ecb.AutoITE(Filename, SaveFileDialog1)
                    Else
                        MessageBox.Show("No Ec Bios Found.")
                    End If
                End If
                ' Runs after every mode branch, including the manual and not-found paths, and
                ' selects whatever name SaveFileDialog1 currently holds.
                System.Diagnostics.Process.Start("explorer.exe", "/select," & SaveFileDialog1.FileName)
            End If
        Catch ex As Exception
            MsgBox(ex.Message + ex.ToString)
        End Try
        HpBios.Enabled = True
    End Sub
    ''' <summary>
    ''' Returns the response body as a string. On any exception it shows a message and returns the
    ''' sentinel "Notice:". The ByRef arguments are never reassigned.
    ''' </summary>
    Function Loaddata(ByRef url As String, ByRef urlPostdata As String)
        Try
            Dim request As WebRequest = WebRequest.Create(url)
            request.Method = "POST"
            Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(urlPostdata)
            request.ContentType = "application/x-www-form-urlencoded"
            ' ContentLength must match the UTF-8 byte count actually written; "ASCsideAds=submit"
            ' is 17 bytes.
            request.ContentLength = byteArray.Length

            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()

            Dim response As WebResponse = request.GetResponse()
            dataStream = response.GetResponseStream()

            ' Using disposes the response stream even though Return leaves the block.
            Using dataStream
                Return New StreamReader(dataStream).ReadToEnd()
            End Using
        Catch ex As Exception
            MessageBox.Show("WebSite UnReachable. Check your Internet connection.")
        End Try
        Return "Notice:"
    End Function

    Sub loadAdsBanner()

        Dim urlPostData As String = "ASCsideAds=submit"
        Dim reply As String
        Dim url As String = My.Settings.HadsUrl

        reply = Loaddata(url, urlPostData)
        ' Loaddata returns exactly "Notice:" on any failure, so the POST is tried once more; a
        ' second failure is shown and the form loads without a banner.
        While reply.Contains("Notice:")
            reply = Loaddata(url, urlPostData)
            If reply.Contains("Notice:") Then
                MsgBox(reply)
                Exit While
            End If
        End While

        ' Whatever text remains in reply, including the sentinel after two failures, becomes the
        ' banner image location.
        SideAds.ImageLocation = reply
    End Sub

    Private Sub SideAds_Click(sender As Object, e As EventArgs) Handles SideAds.Click
        Dim urlPostData As String = "ASCsideAds=submit&ASCAdsclick=yes"
        Dim url As String = My.Settings.HadsUrl
        Dim target As String = Loaddata(url, urlPostData)
        Dim link As Uri = Nothing
        ' Only absolute http or https targets are launched, so the "Notice:" sentinel and any
        ' other scheme are ignored.
        If Uri.TryCreate(target, UriKind.Absolute, link) AndAlso (link.Scheme = Uri.UriSchemeHttp OrElse link.Scheme = Uri.UriSchemeHttps) Then
            Process.Start(target)
        End If
    End Sub

    ''' <summary>
    ''' Closing this form brings LoginForm1 back into view.
    ''' </summary>
    Private Sub Form1_close(sender As Object, e As EventArgs) Handles Me.Closed
        LoginForm1.Show()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The banner requests are synchronous, so slow or failing network calls delay the form's
        ' first display.
        loadAdsBanner()
    End Sub
End Class
