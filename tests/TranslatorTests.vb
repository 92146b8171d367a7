Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports stubs
Imports xlate
Imports Xunit

' Each test runs Translator against the service's stand-in, reached as the HTTP proxy.
Public Class TranslatorTests
    Shared Sub New()
        ' Port 0 lets the OS pick a free port, which LocalEndpoint reports once Start has run.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        ' The thread is a background thread so that Serve's endless loop cannot keep the test
        ' process alive.
        Dim serving As New Thread(Sub() Service.Serve(listener)) With {.IsBackground = True}
        serving.Start()
        WebRequest.DefaultWebProxy = New WebProxy(New Uri("http://" & listener.LocalEndpoint.ToString()))
    End Sub

    <Fact>
    Public Sub TranslatesEscapedTextWordByWord()
        ' "Hello" matches the glossary case-insensitively, and text outside \w+ passes through
        ' unchanged.
        Assert.Equal("hola <mundo> & gracias, bueno mañana!",
                     New Translator().Xlate("Hello <world> & thanks, good morning!", "en", "es"))
    End Sub

    <Fact>
    Public Sub ServiceErrorThrowsWebException()
        ' "xx" is not in the stub's Languages, so the stub answers 400 Bad Request.
        Assert.Throws(Of WebException)(Function() New Translator().Xlate("hello", "en", "xx"))
    End Sub
End Class
