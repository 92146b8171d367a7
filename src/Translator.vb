Imports System.IO
Imports System.Net
Imports System.Runtime.Serialization


<ComClass(Translator.ClassId, Translator.InterfaceId, Translator.EventsId)> _
Public Class Translator

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "6DB79AF2-F661-44AC-8458-62B06BFDD9E4"
    Public Const InterfaceId As String = "EDED909C-9271-4670-BA32-109AE917B1D7"
    Public Const EventsId As String = "17C731B8-CE61-4B5F-B114-10F3E46153AC"
#End Region

    ''' <summary>
    ''' Only text is escaped, so fromlang and tolang must already be URL-safe; null text throws.
    ''' </summary>
    Public Function Xlate(ByVal text As String, ByVal fromlang As String, ByVal tolang As String) As String

        'The query we want to make
        Dim query As String = "http://api.microsofttranslator.com/v2/Http.svc/Translate?appId=YOUR_APP_ID&text=" + Uri.EscapeDataString(text) + "&from=" + fromlang + "&to=" + tolang

        'Make the request, get the response
        Dim request As HttpWebRequest = HttpWebRequest.Create(query)
        ' An error status from the service is thrown here as a WebException.
        Dim Response As WebResponse = request.GetResponse()
        ' Built for String, so the body must hold one serialized string;
        ' anything else makes ReadObject throw.
        Dim Stream As Stream = Response.GetResponseStream()

        'Create an object to deserialise the result
        Dim Serializer As New DataContractSerializer(GetType(String))
        'Read the result set.  Note:  result is serialised as XML
        Dim result As String
        Try
            result = Serializer.ReadObject(Stream)
        Finally
            'Close the stream, which releases the connection, even if reading fails
            Stream.Close()
        End Try
        Return result
    End Function

End Class
