' Stand-in for the licence server behind QMRemote.ScoringKeyService: a SOAP 1.1 listener at
' http://127.0.0.1:8731/ScoringKeyService.asmx (another port may be given as the first argument).
' It REFUSES EVERY ACTIVATION and makes no key: IsWebServiceOnline answers True, GetActivationKey
' a KeyPackage with Success False, an ErrorMessage and no EncryptedKey, RegisterActivationKey
' False, and the GenerateActivationKey calls (and anything else) a SOAP fault.
Module LicenseServer
    Private Const SERVICE_NS As String = "http://www.draletra.com/api/ScoringKeyService"

    Sub Main(ByVal args() As String)
        Dim port As Integer = 8731
        If args.Length > 0 Then port = CInt(args(0))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/ScoringKeyService.asmx/")
        listener.Start()
        Console.WriteLine("Licence server stand-in (refuses every activation) on http://127.0.0.1:" & port & "/ScoringKeyService.asmx")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Answer(context)
            Catch ex As Exception
                Console.WriteLine("Error: " & ex.Message)
                context.Response.Abort()
            End Try
        Loop
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim operation As String = ""
        Dim soapAction As String = context.Request.Headers("SOAPAction")
        If soapAction IsNot Nothing AndAlso soapAction.Trim(""""c).Length > 0 Then
            operation = soapAction.Trim(""""c)
            operation = operation.Substring(operation.LastIndexOf("/"c) + 1)
        ElseIf context.Request.HttpMethod = "POST" Then
            ' No action header: the operation is the first element inside the SOAP Body.
            ' An unreadable body names no operation, so it gets a fault.
            Dim request As New XmlDocument
            Try
                request.Load(context.Request.InputStream)
                Dim soapBody As XmlNode = request.DocumentElement.Item("Body", "http://schemas.xmlsoap.org/soap/envelope/")
                If soapBody IsNot Nothing AndAlso soapBody.FirstChild IsNot Nothing Then operation = soapBody.FirstChild.LocalName
            Catch ex As XmlException
            End Try
        End If
        Console.WriteLine(context.Request.HttpMethod & " " & If(operation = "", "(no operation)", operation))

        Dim result As String
        Select Case operation
            Case "IsWebServiceOnline"
                result = "<IsWebServiceOnlineResult>true</IsWebServiceOnlineResult>"
            Case "GetActivationKey"
                result = "<GetActivationKeyResult><Success>false</Success><ErrorMessage>This activation key is not valid.</ErrorMessage></GetActivationKeyResult>"
            Case "RegisterActivationKey"
                result = "<RegisterActivationKeyResult>false</RegisterActivationKeyResult>"
            Case Else
                result = Nothing
        End Select

        Dim body As String
        If result Is Nothing Then
            context.Response.StatusCode = 500
            body = "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>This service makes no activation keys.</faultstring><detail /></soap:Fault>"
        Else
            body = "<" & operation & "Response xmlns=""" & SERVICE_NS & """>" & result & "</" & operation & "Response>"
        End If
        Dim bytes() As Byte = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & _
            "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" & body & "</soap:Body></soap:Envelope>")
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Module
