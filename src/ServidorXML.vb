Imports System.Net.Sockets
Imports System.Net
Imports System.Xml
Imports System.IO
Imports System.IO.StreamReader

Public Class WebBridge
    ''' <summary>
    ''' Sent as the account field at the front of every POST body through PostData.
    ''' </summary>
    Private webAccount As String = "ACCOUNT_PLACEHOLDER"
    Public ReadOnly Property Account() As String
        Get
            Return webAccount
        End Get
    End Property
    Private cWebURL As String
    Public Property URL() As String
        Get
            Return cWebURL
        End Get
        Set(ByVal Value As String)
            cWebURL = Value
        End Set
    End Property
    Private oPostData As Object

    Public Property PostData() As Object
        Get
            ' The getter prepends "account=...&" to whatever was set, so setting "param=3" yields
            ' the body account=<Account>&param=3.
            Return ("account=" + Account + "&") & oPostData
        End Get
        Set(ByVal Value As Object)
            oPostData = Value
        End Set
    End Property
    Private cResponseXML As String

    Public ReadOnly Property XMLResponse() As String
        Get
            Return cResponseXML
        End Get
    End Property

    Public Sub Connect()
        'Create a new Web request
        Dim oWebRequester As WebRequest
        'Create the web request using the URL to specify the location
        oWebRequester = WebRequest.Create(URL)
        ' Timeout is in milliseconds, so the request waits at most ten seconds before a
        ' WebException with status Timeout.
        oWebRequester.Timeout = 10000
        With oWebRequester
            .Method = "POST"
            .ContentType = "application/x-www-form-urlencoded"
        End With

        ' The body is written first, and only GetResponse then sends the request and reads the
        ' reply into cResponseXML.
        SubmitPostToServer(oWebRequester, CStr(PostData))
        'Send the message and get the response
        cResponseXML = GetResponse(oWebRequester)

    End Sub
    Private Sub SubmitPostToServer(ByRef oWebRequester As WebRequest, ByVal sMessage As String)

        'Convert the string into a byte array
        Dim byteArray As Byte() = System.Text.Encoding.ASCII.GetBytes(sMessage)
        'Tell the WebRequester how much data is being sent
        oWebRequester.ContentLength = byteArray.Length

        'Send the request by obtaining the stream and writing the byte array to it
        Dim dataStream = oWebRequester.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()

    End Sub

    Private Function GetResponse(ByRef oWebRequester As WebRequest) As String
        'Send the message
        Dim oWebResponder = oWebRequester.GetResponse()
        'Obtain the stream containing the answer
        Dim responseStream = oWebResponder.GetResponseStream()
        'Create a reader for the stream
        Dim oStreamReader As New StreamReader(responseStream)

        'Read the stream to the end
        Dim sResponseText = oStreamReader.ReadToEnd()
        'Return the text
        Return sResponseText
    End Function

End Class
Public Class Servidor
    Public nombre As String
    Public usos As Integer
    Public campo1 As String
    Public fecha As Date
    Public version As Integer

    Public Enum respuesta
        SinConexion
        Timeout
        SinServidor
        SinLicencia
        ConLicencia
    End Enum

    ''' <summary>
    ''' Returns SinConexion without contacting the server when the probe fails. A timeout gives
    ''' Timeout, and any other network or parsing failure gives SinServidor. Otherwise the parsed
    ''' nombre decides between SinLicencia and ConLicencia. View is sent as the param field.
    ''' </summary>
    Public Function ShowMessages(ByVal View As Integer) As respuesta

        If Not internet() Then Return respuesta.SinConexion


        Dim WebBridge As New WebBridge()
        Try
            With WebBridge
                .URL = "http://licencias.example/licencias/leer.asp"
                .PostData = "param=" & View
                .Connect()
                extraerxml(.XMLResponse)
            End With

        Catch ex As Net.WebException


            ' Name-resolution failures and Case Else both map to SinServidor; only Timeout gets
            ' its own result.
            Select Case ex.Status
                Case Net.WebExceptionStatus.NameResolutionFailure
                    Return respuesta.SinServidor
                Case Net.WebExceptionStatus.Timeout
                    Return respuesta.Timeout
                Case Else
                    Return respuesta.SinServidor
            End Select
        Catch ex As Exception
            Return respuesta.SinServidor
        End Try


        ' The server reports an absent licence by sending the name "nada".
        If nombre = "nada" Then
            Return respuesta.SinLicencia
        Else
            Return respuesta.ConLicencia
        End If



    End Function

    Private Sub extraerxml(ByVal tcad As String)
        Dim lector As New StringReader(tcad)
        Dim doc As New XmlDocument
        ' With no resolver, DTDs or external entities referenced by the response are not fetched.
        doc.XmlResolver = Nothing

        doc.LoadXml(tcad)
        ' GetElementsByTagName searches the whole document, and only the first match of each tag
        ' is read below.
        Dim etqnombre As XmlNodeList = doc.GetElementsByTagName("nombre")
        Dim etqusos As XmlNodeList = doc.GetElementsByTagName("usos")
        Dim etqcampo1 As XmlNodeList = doc.GetElementsByTagName("campo1")
        Dim etqfecha As XmlNodeList = doc.GetElementsByTagName("fecha")

        Dim etqversion As XmlNodeList = doc.GetElementsByTagName("version")


        nombre = etqnombre(0).InnerText
        usos = Integer.Parse(etqusos(0).InnerText)
        campo1 = etqcampo1(0).InnerText
        ' Date.Parse uses the current culture, so the date text is interpreted in the machine's
        ' locale format.
        fecha = Date.Parse(etqfecha(0).InnerText)
        version = Integer.Parse(etqversion(0).InnerText)

    End Sub
    ''' <summary>
    ''' Opens and closes a TCP connection to a public web host on port 80. Any exception, including
    ''' a DNS failure, counts as no connection.
    ''' </summary>
    Private Function internet() As Boolean
        Try
            Dim TcpClient As New TcpClient("www.google.es", 80)
            TcpClient.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
