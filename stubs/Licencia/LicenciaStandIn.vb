' Stand-in for the licence web service (SOAP 1.1, IService.GetLicenseBySerial) that the program
' checks its licence against; it serves running and testing the program here. It logs every
' request and ALWAYS refuses it with a SOAP fault: no input makes it accept.
Imports System.Net
Imports System.Text

Module LicenciaStandIn
    Const Fault As String = "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body><s:Fault>" &
        "<faultcode>s:Client</faultcode><faultstring xml:lang=""es-VE"">Licencia no válida</faultstring>" &
        "</s:Fault></s:Body></s:Envelope>"

    Function Field(doc As XDocument, name As String) As String
        Dim e = doc?.Descendants().FirstOrDefault(Function(x) x.Name.LocalName = name)
        Return If(e Is Nothing, "(none)", e.Value)
    End Function

    Sub Main()
        Dim http As New HttpListener()
        http.Prefixes.Add("http://127.0.0.1:8733/")
        http.Start()
        Console.WriteLine("Licence stand-in on http://127.0.0.1:8733/ (refuses every request)")
        Do
            Dim ctx = http.GetContext()
            Try
                Dim body As String
                Using r As New IO.StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                    body = r.ReadToEnd()
                End Using
                Dim doc As XDocument = Nothing
                Try
                    doc = XDocument.Parse(body)
                Catch
                End Try
                Console.WriteLine($"{Now:s} {ctx.Request.HttpMethod} {ctx.Request.Url.PathAndQuery} " &
                    $"SOAPAction={ctx.Request.Headers("SOAPAction")} serial={Field(doc, "serial")} " &
                    $"apikey={Field(doc, "apikey")} -> refused")
                Dim bytes = Encoding.UTF8.GetBytes(Fault)
                ctx.Response.StatusCode = 500
                ctx.Response.ContentType = "text/xml; charset=utf-8"
                ctx.Response.ContentLength64 = bytes.Length
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                ctx.Response.Close()
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
            End Try
        Loop
    End Sub
End Module
