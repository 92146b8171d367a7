' Stand-in for Microsoft Translator's v2 HTTP service, which can't be reached here.
' Started as `dotnet run --project stubs -- PORT`, it listens on 127.0.0.1 and answers the
' requests that reach it as their HTTP proxy, translating word by word from a small glossary.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

Public Module Service
    ReadOnly Languages As String() = {"en", "de", "fr", "es"}
    ' One row a word, in the order of Languages.
    ReadOnly Glossary As String()() = {
        New String() {"hello", "hallo", "bonjour", "hola"},
        New String() {"world", "welt", "monde", "mundo"},
        New String() {"good", "gut", "bon", "bueno"},
        New String() {"morning", "morgen", "matin", "mañana"},
        New String() {"thanks", "danke", "merci", "gracias"},
        New String() {"and", "und", "et", "y"}}

    Sub Main(args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Serve(listener)
    End Sub

    Public Sub Serve(listener As TcpListener)
        Do
            Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim target = reader.ReadLine().Split(" "c)(1)
                While reader.ReadLine() <> ""
                End While
                Dim status As HttpStatusCode
                Dim body = Encoding.UTF8.GetBytes(Answer(New Uri(target), status))
                Dim head = $"HTTP/1.1 {CInt(status)} {status}" & vbCrLf &
                    $"Content-Type: {If(status = HttpStatusCode.OK, "application/xml", "text/plain")}; charset=utf-8" & vbCrLf &
                    $"Content-Length: {body.Length}" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
                stream.Write(Encoding.ASCII.GetBytes(head))
                stream.Write(body)
            End Using
        Loop
    End Sub

    Function Answer(url As Uri, ByRef status As HttpStatusCode) As String
        status = HttpStatusCode.NotFound
        If url.AbsolutePath <> "/v2/Http.svc/Translate" Then Return "Not found"
        ' Any appid or Authorization header is ignored in this stub, and only text, from and to
        ' are read, unlike the real service, which rejects requests without valid credentials.
        Dim query = HttpUtility.ParseQueryString(url.Query)
        Dim text = query("text")
        Dim from = Array.IndexOf(Languages, query("from")), [to] = Array.IndexOf(Languages, query("to"))
        status = HttpStatusCode.BadRequest
        If String.IsNullOrEmpty(text) OrElse from < 0 OrElse [to] < 0 Then Return "Argument Exception: text, from or to"
        status = HttpStatusCode.OK
        Dim translation = Regex.Replace(text, "\w+",
            Function(word)
                Dim row = Glossary.FirstOrDefault(Function(r) String.Equals(r(from), word.Value, StringComparison.OrdinalIgnoreCase))
                Return If(row Is Nothing, word.Value, row([to]))
            End Function)
        Return "<string xmlns=""http://schemas.microsoft.com/2003/10/Serialization/"">" & SecurityElement.Escape(translation) & "</string>"
    End Function
End Module
