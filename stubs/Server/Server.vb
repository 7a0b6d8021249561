' Stand-in for the key server and the ad server that HPBsetup posts to, on 127.0.0.1 at the port
' given as the argument. It prints each request it gets. The key server is a licence check, so
' this stand-in refuses every login, key request and re-send. The ad server is not rebuilt: a
' banner request gets the address of the blank image served here, a click gets an http address.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Text

Public Module Server
    Sub Main(args As String())
        Dim root As String = "http://127.0.0.1:" & args(0) & "/"
        Dim listener As New HttpListener()
        listener.Prefixes.Add(root)
        listener.Start()
        Console.WriteLine("Listening on " & root)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim body As String = New StreamReader(context.Request.InputStream).ReadToEnd()
            Console.WriteLine(context.Request.HttpMethod & " " & context.Request.RawUrl & " " & body)
            Dim reply As Byte() = Encoding.UTF8.GetBytes("Refused: this stand-in of the key server accepts no licence.")
            If context.Request.HttpMethod = "GET" Then
                reply = New Byte() {}
                If context.Request.RawUrl = "/blank.png" Then
                    reply = BlankImage()
                Else
                    context.Response.StatusCode = 404
                End If
            ElseIf body.Contains("ASCAdsclick=yes") Then
                reply = Encoding.UTF8.GetBytes(root)
            ElseIf body.Contains("ASCsideAds=submit") Then
                reply = Encoding.UTF8.GetBytes(root & "blank.png")
            End If
            context.Response.OutputStream.Write(reply, 0, reply.Length)
            context.Response.Close()
        Loop
    End Sub

    Private Function BlankImage() As Byte()
        Using banner As New Bitmap(200, 400), image As New MemoryStream()
            Graphics.FromImage(banner).Clear(Color.White)
            banner.Save(image, ImageFormat.Png)
            Return image.ToArray()
        End Using
    End Function
End Module
