' Stand-in for the update server named by URL/SystemCheck and URL/SystemFile in TorbenorRun.xml,
' and for the outside site that basWeb.PF_WEBCHECK asks for through the http_proxy setting.
' Usage: UpdateServer.exe FOLDER [PORT]. Serves the files of FOLDER by name (GET and HEAD, with
' Content-Length), answers 200 to any site's root page and 404 to anything else.
Imports System.IO
Imports System.Net

Module Program
    Sub Main(ByVal args As String())
        Dim folder As String = Path.GetFullPath(args(0))
        Dim port As String = If(args.Length > 1, args(1), "8765")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Console.WriteLine("UpdateServer: serving " & folder & " on port " & port)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Answer(context, folder)
            Catch ex As Exception
                Console.WriteLine("UpdateServer: " & ex.Message)
            End Try
        Loop
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext, ByVal folder As String)
        Dim request As HttpListenerRequest = context.Request
        Dim response As HttpListenerResponse = context.Response
        Dim name As String = Path.GetFileName(Uri.UnescapeDataString(request.Url.AbsolutePath))
        Dim file As String = Path.Combine(folder, name)
        Console.WriteLine("UpdateServer: " & request.HttpMethod & " " & request.Url.ToString())
        If name = "" Then
            response.StatusCode = 200
            response.ContentLength64 = 0
        ElseIf IO.File.Exists(file) Then
            Dim data As Byte() = IO.File.ReadAllBytes(file)
            response.StatusCode = 200
            response.ContentLength64 = data.Length
            If request.HttpMethod <> "HEAD" Then
                response.OutputStream.Write(data, 0, data.Length)
            End If
        Else
            response.StatusCode = 404
            response.ContentLength64 = 0
        End If
        response.Close()
    End Sub
End Module
