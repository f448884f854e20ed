' Stand-ins for the three servers that the connection tests reach and that can't be had here:
' the licensing server (primary on port 18081, alternate on 18082), the HMRC Transaction Engine
' (live and test address, port 18083) and the Making Tax Digital API (port 18084), all on localhost.
Module StandIns

    Private Const GovTalkEnvelope As String = "http://www.govtalk.gov.uk/CM/envelope"

    Sub Main()
        Dim listener As New HttpListener()
        For Each port As Integer In {18081, 18082, 18083, 18084}
            listener.Prefixes.Add("http://localhost:" & port & "/")
        Next
        listener.Start()
        Console.WriteLine("Stand-ins listening on localhost ports 18081 to 18084")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Select Case context.Request.LocalEndPoint.Port
                    Case 18081, 18082 : AnswerLicensing(context)
                    Case 18083 : AnswerTransactionEngine(context)
                    Case Else : AnswerMakingTaxDigital(context)
                End Select
            Catch ex As ObjectDisposedException
                ' The listener has already answered this request itself (a POST with no length).
            End Try
        Loop
    End Sub

    ' Licensing server: it grants no licence, so a licence request is always refused.
    Private Sub AnswerLicensing(context As HttpListenerContext)
        Dim serial As XmlNode = ReadXml(context).SelectSingleNode("Root/App/Serial")
        If serial Is Nothing Then
            Reply(context, 400, "text/plain", "The body is no licence request.")
            Return
        End If
        Dim answer As New XmlDocument()
        answer.LoadXml("<Root><App><Serial/><FullSerial/><Error/></App></Root>")
        answer.SelectSingleNode("Root/App/Serial").InnerText = serial.InnerText
        answer.SelectSingleNode("Root/App/Error").InnerText = "Licence refused: serial " & serial.InnerText & " is not registered."
        Reply(context, 200, "text/xml", answer.OuterXml)
    End Sub

    ' HMRC Transaction Engine: it holds no sender credentials, so every well-formed submission fails
    ' authentication (1046); anything that is no GovTalk envelope gets 1001.
    Private Sub AnswerTransactionEngine(context As HttpListenerContext)
        Dim request As XmlDocument = ReadXml(context)
        Dim ns As New XmlNamespaceManager(request.NameTable)
        ns.AddNamespace("gt", GovTalkEnvelope)
        Dim requestClass As XmlNode = request.SelectSingleNode("gt:GovTalkMessage/gt:Header/gt:MessageDetails/gt:Class", ns)

        Dim answer As New XmlDocument()
        answer.LoadXml("<GovTalkMessage xmlns='" & GovTalkEnvelope & "'><EnvelopeVersion>2.0</EnvelopeVersion><Header><MessageDetails>" &
                       "<Class/><Qualifier>error</Qualifier><Function>submit</Function><ResponseEndPoint PollInterval='10'/></MessageDetails></Header>" &
                       "<GovTalkDetails><Keys/><GovTalkErrors><Error><RaisedBy>Gateway</RaisedBy><Number/><Type>fatal</Type><Text/></Error></GovTalkErrors></GovTalkDetails><Body/></GovTalkMessage>")
        ns = New XmlNamespaceManager(answer.NameTable)
        ns.AddNamespace("gt", GovTalkEnvelope)
        answer.SelectSingleNode("//gt:ResponseEndPoint", ns).InnerText = New Uri(context.Request.Url, "poll").ToString()
        If requestClass Is Nothing Then
            answer.SelectSingleNode("//gt:Number", ns).InnerText = "1001"
            answer.SelectSingleNode("//gt:Error/gt:Text", ns).InnerText = "The submitted XML document is no well-formed GovTalk envelope."
        Else
            answer.SelectSingleNode("//gt:Class", ns).InnerText = requestClass.InnerText
            answer.SelectSingleNode("//gt:Number", ns).InnerText = "1046"
            answer.SelectSingleNode("//gt:Error/gt:Text", ns).InnerText = "Authentication Failure. The supplied user credentials failed validation for the requested service."
        End If
        Reply(context, 200, "text/xml", answer.OuterXml)
    End Sub

    ' Making Tax Digital API: it holds no API resource, so no request finds one.
    Private Sub AnswerMakingTaxDigital(context As HttpListenerContext)
        Reply(context, 404, "application/json",
              "{""code"":""MATCHING_RESOURCE_NOT_FOUND"",""message"":""No API resource matches " & context.Request.Url.AbsolutePath & """}")
    End Sub

    ' The posted body as XML; an empty document when it is not well formed.
    Private Function ReadXml(context As HttpListenerContext) As XmlDocument
        Dim body As New XmlDocument()
        Try
            Using reader As New StreamReader(context.Request.InputStream)
                body.LoadXml(reader.ReadToEnd())
            End Using
        Catch ex As XmlException
        End Try
        Return body
    End Function

    Private Sub Reply(context As HttpListenerContext, status As Integer, contentType As String, body As String)
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(body)
        context.Response.StatusCode = status
        context.Response.ContentType = contentType & "; charset=utf-8"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

End Module
