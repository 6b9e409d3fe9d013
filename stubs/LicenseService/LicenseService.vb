' Stand-in of the licence web service that ALWAYS REFUSES: unknown customer, no contracted
' licences, key not inserted, whatever it is sent. The real service can't be had here.
' Usage: LicenseService [port]   (listens on http://127.0.0.1:port/, default port 5080)
Imports System.IO
Imports System.Net

Module LicenseService

    Sub Main(ByVal args() As String)
        Dim porta As String = If(args.Length > 0, args(0), "5080")
        Dim servidor As New HttpListener
        servidor.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", porta))
        servidor.Start()
        Console.WriteLine("Licence service stand-in (always refuses) on http://127.0.0.1:{0}/", porta)

        Do
            Dim contexto As HttpListenerContext = servidor.GetContext
            Dim pedido As HttpListenerRequest = contexto.Request
            Dim corpo As String
            Using leitor As New StreamReader(pedido.InputStream)
                corpo = leitor.ReadToEnd
            End Using
            Dim campos = corpo.Split({"&"c}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(campo) Uri.UnescapeDataString(campo.Replace("+", " ")))
            Console.WriteLine("{0} {1} {2}", pedido.HttpMethod, pedido.Url.AbsolutePath, String.Join(" ", campos))

            Dim resposta As String = Nothing
            Select Case pedido.HttpMethod & " " & pedido.Url.AbsolutePath.TrimEnd("/"c)
                Case "POST /Licenses/customer"
                    resposta = String.Format("{{""serverDateTime"":""{0:yyyy-MM-dd HH:mm:ss}"",""customerId"":""0"",""customerPwdMatch"":""false""}}", Date.Now)
                Case "POST /Licenses"
                    resposta = "{""productHiredLicenses"":""0""}"
                Case "PUT /Licenses"
                    resposta = "{""keyWasInserted"":""false""}"
            End Select

            contexto.Response.StatusCode = If(resposta Is Nothing, 404, 200)
            Using escritor As New StreamWriter(contexto.Response.OutputStream)
                escritor.Write(resposta)
            End Using
        Loop
    End Sub

End Module
