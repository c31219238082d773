''' <summary>
''' Stand-in for the registration service that 003_CyvinexT4R's Regist calls (SOAP 1.1, namespace
''' http://cyvinex.co.jp/). "mono T4R.exe PORT" listens on http://localhost:PORT/ (any path),
''' reads each request's envelope and SOAPAction and answers HellowWorld with a greeting.
''' Being a registration (licence) server, it refuses every Tatsujin4Regist, whatever is sent:
''' the result is empty, no code is issued. Anything else gets a SOAP fault.
''' </summary>
Module T4R

    Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Const ServiceNs As String = "http://cyvinex.co.jp/"

    Sub Main(ByVal CmdArgs() As String)
        Dim Prefix As String = "http://localhost:" & CInt(CmdArgs(0)) & "/"
        Dim Listener As New Net.HttpListener()
        Listener.Prefixes.Add(Prefix)
        Listener.Start()
        Console.WriteLine("T4R stand-in listening on " & Prefix)
        Do
            Answer(Listener.GetContext())
        Loop
    End Sub

    ' One request: the operation is the Body's first element, and SOAPAction must name the same.
    Private Sub Answer(ByVal Ctx As Net.HttpListenerContext)
        Dim Status As Integer = 200
        Dim Body As String
        Try
            Dim Doc As New Xml.XmlDocument()
            Doc.Load(Ctx.Request.InputStream)
            Dim Ns As New Xml.XmlNamespaceManager(Doc.NameTable)
            Ns.AddNamespace("s", SoapNs)
            Dim Op As Xml.XmlElement = CType(Doc.SelectSingleNode("/s:Envelope/s:Body/*", Ns), Xml.XmlElement)
            Dim Action As String = If(Ctx.Request.Headers("SOAPAction"), "").Trim(""""c)
            If Op Is Nothing OrElse Op.NamespaceURI <> ServiceNs OrElse Action <> ServiceNs & Op.LocalName Then
                Throw New InvalidOperationException("Unknown operation: " & Action)
            End If
            Dim Fields As String = ""
            For Each Field As Xml.XmlElement In Op.SelectNodes("*")
                Fields = Fields & " " & Field.LocalName & "=" & Field.InnerText
            Next
            Select Case Op.LocalName
                Case "HellowWorld"
                    Body = Result(Op.LocalName, "Hello World")
                Case "Tatsujin4Regist"
                    Body = Result(Op.LocalName, "")
                    Fields = Fields & " -> refused"
                Case Else
                    Throw New InvalidOperationException("Unknown operation: " & Op.LocalName)
            End Select
            Console.WriteLine(Op.LocalName & Fields)
        Catch ex As Exception
            Status = 500
            Body = "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & _
                Security.SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"
            Console.WriteLine("Fault: " & ex.Message)
        End Try
        Dim Bytes() As Byte = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & _
            "<soap:Envelope xmlns:soap=""" & SoapNs & """><soap:Body>" & Body & "</soap:Body></soap:Envelope>")
        Ctx.Response.StatusCode = Status
        Ctx.Response.ContentType = "text/xml; charset=utf-8"
        Ctx.Response.ContentLength64 = Bytes.Length
        Ctx.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
        Ctx.Response.Close()
    End Sub

    Private Function Result(ByVal Operation As String, ByVal Value As String) As String
        Return "<" & Operation & "Response xmlns=""" & ServiceNs & """><" & Operation & "Result>" & _
            Security.SecurityElement.Escape(Value) & "</" & Operation & "Result></" & Operation & "Response>"
    End Function

End Module
