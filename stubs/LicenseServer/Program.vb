' Stand-in for the licence activation server, which is outside code. It listens on 127.0.0.1 at
' the port it is given (default 5829) and answers every activation request with success = False:
' it never grants a licence, whatever it is sent.

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.Json

Module Program
    Sub Main(args As String())
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 5829)
        Using listener As New HttpListener()
            listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
            listener.Start()
            Console.WriteLine("License server stand-in listening on http://127.0.0.1:" & port & "/ (it refuses every activation)")
            While True
                Dim context = listener.GetContext()
                Dim request As String
                Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                    request = reader.ReadToEnd()
                End Using
                Console.WriteLine(context.Request.HttpMethod & " " & context.Request.Url.AbsolutePath & " " & request)
                Dim answer = JsonSerializer.Serialize(New With {
                    .success = False,
                    .message = "This license server is a stand-in that refuses every activation.",
                    .license = CType(Nothing, Object)
                })
                Dim body = Encoding.UTF8.GetBytes(answer)
                context.Response.StatusCode = 403
                context.Response.ContentType = "application/json"
                context.Response.OutputStream.Write(body, 0, body.Length)
                context.Response.Close()
            End While
        End Using
    End Sub
End Module
