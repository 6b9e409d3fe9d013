' Talks to the licence web service through form-encoded POST and PUT requests and reads the flat
' JSON replies into string dictionaries. GetCustomerInfo looks the customer up, writes the
' returned name, code, status and server time into MyApp.ClienteProduto and
' MyApp.DataHoraServidor, and hands the outcome to ConferirCliente. A transport error or a non-200
' status becomes ConexaoFalhou, and that result is what makes ClienteProduto fall back to SQL
' Server. GetLicenseInfo decides whether a new key may be issued and for how many days, and
' GravarChaveNoBd records the key. Every request sends the credentials held in
' MyApp.ClienteProduto, so that object must be set before any call.
Imports System.Web.Script.Serialization
Imports System.Net.Http

Namespace Validate
Friend Class ConexaoClientesAws

    ' The appSettings key ServiceRootUri of the calling program's settings, else this address.
    Shared ReadOnly ServiceRootUri As String = If(Configuration.ConfigurationManager.AppSettings("ServiceRootUri"), "https://servico-licencas.example")

    ''' <summary>
    ''' Returns ConexaoFalhou for transport or status failures and otherwise the ConferirCliente
    ''' verdict; the fields of MyApp.ClienteProduto are updated even when that verdict is negative.
    ''' </summary>
    Public Shared Function GetCustomerInfo() As RetornoConsultaCliente

        ' Reset so that a reply without customerId leaves 0, which ConferirCliente reports as
        ' ClienteNaoEncontrado, instead of keeping a code from an earlier lookup.
        MyApp.ClienteProduto.CodCliente = 0

        ' ====================================================================================
        ' = Realização do requerimento POST usando HttpClient do .NET Framework, 
        ' via FormUrlEncodedContent como argumento.
        ' ====================================================================================

        Dim requestUri As String = String.Format("{0}/Licenses/customer", ServiceRootUri)

        ' The keys cid, pk and pid are the service's field names; the Int16 product id is sent as
        ' its decimal text.
        Dim content As New FormUrlEncodedContent(New Dictionary(Of String, String) From
        {
            {"cid", MyApp.ClienteProduto.Identificacao},
            {"pk", MyApp.ClienteProduto.Senha},
            {"pid", MyApp.ClienteProduto.IdProduto}
        })

        ' ====================================================================================

        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

        Dim client As New HttpClient
        Dim response As HttpResponseMessage

        Try
            ' .Result blocks until the request finishes; a network failure surfaces as an
            ' exception and is caught below.
            response = client.PostAsync(requestUri, content).Result
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GetCustomerInfo() : client.PostAsync() : {0}{1}",
                Environment.NewLine, ex), True)
            Return RetornoConsultaCliente.ConexaoFalhou
        End Try

        ' Any status other than 200, including other success codes, counts as a connection
        ' failure, so it also triggers the SQL Server fallback.
        If response.StatusCode <> Net.HttpStatusCode.OK Then
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GetCustomerInfo() : client.PostAsync() : response.StatusCode = {0}", response.StatusCode), True)
            Return RetornoConsultaCliente.ConexaoFalhou
        End If

        ' ------------------------------------------------------------------------------------
        ' Obtenção da mensagem com a resposta do webservice
        ' (usando FormUrlEncodedContent não há suporte a outro tipo de conteúdo)
        ' ------------------------------------------------------------------------------------

        Dim resposta As String

        Try
            resposta = response.Content.ReadAsStringAsync.Result
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GetCustomerInfo() : response.Content.ReadAsStringAsync().Result : {0}{1}",
                Environment.NewLine, ex), True)
            Return RetornoConsultaCliente.ConexaoFalhou
        End Try

        Dim parameters As Dictionary(Of String, String)
        Dim jss = New JavaScriptSerializer
        ' Every key read below is optional; a missing one leaves the matching value unchanged.
        parameters = jss.Deserialize(Of Dictionary(Of String, String))(resposta)

        If parameters.ContainsKey("serverDateTime") Then
            ' The text is converted to a date on assignment; ChecarCliente compares this value
            ' with the machine's date.
            MyApp.DataHoraServidor = parameters("serverDateTime")
        End If

        If parameters.ContainsKey("productName") Then
            MyApp.ClienteProduto.NomeProduto = parameters("productName")
        End If

        If parameters.ContainsKey("customerId") Then
            MyApp.ClienteProduto.CodCliente = parameters("customerId")
        End If

        If parameters.ContainsKey("customerStatus") Then
            MyApp.ClienteProduto.Situacao = parameters("customerStatus")
        End If

        Dim senhaConfere As Boolean = False

        If parameters.ContainsKey("customerPwdMatch") Then
            ' The text is converted to Boolean; when the key is missing, the password counts as
            ' not matching.
            senhaConfere = parameters("customerPwdMatch")
        End If

        ' ====================================================================================
        ' = Retorno de execução.
        ' ====================================================================================

        Return ConferirCliente(senhaConfere)

    End Function

    ''' <summary>
    ''' The answer to a customer lookup, from the code and the password match it filled in;
    ''' ConexaoClientesSqlServer answers the same way.
    ''' </summary>
    Friend Shared Function ConferirCliente(ByVal senhaConfere As Boolean) As RetornoConsultaCliente

        ' The customer check comes first: a code of 0 gives ClienteNaoEncontrado even when the
        ' password flag is true, and only a nonzero code with a true flag gives
        ' ClienteSenhaCorrespondem.
        If MyApp.ClienteProduto.CodCliente = 0 Then
            MyApp.Log.WriteLine(String.Format("Cliente não encontrado [Identificação = '{0}'.", MyApp.ClienteProduto.Identificacao), True)
            Return RetornoConsultaCliente.ClienteNaoEncontrado
        ElseIf Not senhaConfere Then
            MyApp.Log.WriteLine(String.Format("Senha incorreta [Identificação = '{0}'.", MyApp.ClienteProduto.Identificacao), True)
            Return RetornoConsultaCliente.SenhaNaoCorresponde
        End If

        Return RetornoConsultaCliente.ClienteSenhaCorrespondem

    End Function

    ''' <summary>
    ''' Returns True when a key may be issued, with nrDiasDisponiveis holding its validity in days;
    ''' returns False when the request fails, a rule blocks activation, no licences are hired or all
    ''' of them are in use.
    ''' </summary>
    Public Shared Function GetLicenseInfo(ByVal idProduto As Int16,
            ByVal numeroSerialHd As Int32,
            ByVal versaoProduto As String,
            ByRef nrDiasDisponiveis As Int32) As Boolean

        ' Zeroed first so that every False return, and a True one with no day count in the reply,
        ' leaves 0 days.
        nrDiasDisponiveis = 0

        ' ====================================================================================
        ' = Realização do requerimento POST usando HttpClient do .NET Framework, 
        ' via FormUrlEncodedContent como argumento.
        ' ====================================================================================

        Dim requestUri As String = String.Format("{0}/Licenses", ServiceRootUri)

        ' Sends the same credentials as the customer lookup, plus the version (pv) and the disk
        ' serial (hdsn).
        Dim content As New FormUrlEncodedContent(New Dictionary(Of String, String) From
        {
            {"cid", MyApp.ClienteProduto.Identificacao},
            {"pk", MyApp.ClienteProduto.Senha},
            {"pv", versaoProduto},
            {"pid", idProduto},
            {"hdsn", numeroSerialHd}
        })

        ' ====================================================================================

        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

        Dim client As New HttpClient
        Dim response As HttpResponseMessage

        Try
            response = client.PostAsync(requestUri, content).Result
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GetLicenseInfo() : client.PostAsync() : {0}{1}",
                Environment.NewLine, ex), True)
            ' Failures here only return False; unlike GetCustomerInfo, there is no separate
            ' connection-failure result.
            Return False
        End Try

        If response.StatusCode <> Net.HttpStatusCode.OK Then
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GetLicenseInfo() : client.PostAsync() : response.StatusCode = {0}", response.StatusCode), True)
            Return False
        End If

        ' ------------------------------------------------------------------------------------
        ' Obtenção da mensagem com a resposta do webservice
        ' (usando FormUrlEncodedContent não há suporte a outro tipo de conteúdo)
        ' ------------------------------------------------------------------------------------

        Dim resposta As String

        Try
            resposta = response.Content.ReadAsStringAsync.Result
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GetLicenseInfo() : response.Content.ReadAsStringAsync().Result : {0}{1}",
                Environment.NewLine, ex), True)
            Return False
        End Try

        Dim parameters As Dictionary(Of String, String)
        Dim jss = New JavaScriptSerializer
        parameters = jss.Deserialize(Of Dictionary(Of String, String))(resposta)

        ' ====================================================================================

        If parameters.ContainsKey("hasSpecialRule") AndAlso parameters("hasSpecialRule") Then

            If parameters.ContainsKey("daysNewKeySpecialRule") Then

                If Val(parameters("daysNewKeySpecialRule")) > 0 Then
                    nrDiasDisponiveis = Val(parameters("daysNewKeySpecialRule"))
                    Return True
                Else
                    MyApp.Log.WriteLine("Ativação bloqueada por regra.", True)
                    Return False
                End If

            End If

        End If

        ' Val reads the leading number of the text, so "0" and non-numeric text both count as no
        ' licences hired.
        If parameters.ContainsKey("productHiredLicenses") AndAlso Val(parameters("productHiredLicenses")) = 0 Then
            MyApp.Log.WriteLine(String.Format("Não há licenças cnotratadas para o módulo '{0}'.", MyApp.ClienteProduto.NomeProduto), True)
            Return False
        End If

        ' With 5 hired and 5 used, 5 >= 5 and activation is refused; 4 used would pass.
        If parameters.ContainsKey("productUsedLicenses") AndAlso
                Val(parameters("productUsedLicenses")) >= Val(parameters("productHiredLicenses")) Then
            MyApp.Log.WriteLine(String.Format("O número de licenças disponíveis para o módulo '{0}' já foi esgotado.",
                MyApp.ClienteProduto.NomeProduto), True)
            Return False
        End If

        ' daysNewKey wins when it is positive; otherwise daysNewKeySpecialRule is tried, so
        ' daysNewKey "0" with daysNewKeySpecialRule "15" gives 15. If neither is positive, the
        ' call still returns True with 0 days.
        For Each strKey In {"daysNewKey", "daysNewKeySpecialRule"}
            If parameters.ContainsKey(strKey) Then
                nrDiasDisponiveis = Val(parameters(strKey))
            End If
            If nrDiasDisponiveis > 0 Then Exit For
        Next

        Return True

    End Function

    Public Shared Function GravarChaveNoBd(ByVal idProduto As Int16,
            ByVal numeroSerialHd As Integer,
            ByVal codigoProduto As String,
            ByVal chaveAtivacao As String,
            ByVal numeroDias As Int16,
            versaoProduto As String) As Boolean

        ' ====================================================================================
        ' = Realização do requerimento PUT usando HttpClient do .NET Framework, 
        ' via FormUrlEncodedContent como argumento.
        ' ====================================================================================

        Dim requestUri As String = String.Format("{0}/Licenses", ServiceRootUri)

        ' The PUT uses its own field names rather than the short keys of the POST calls.
        Dim content As New FormUrlEncodedContent(New Dictionary(Of String, String) From
        {
            {"Login", MyApp.ClienteProduto.Identificacao},
            {"Password", MyApp.ClienteProduto.Senha},
            {"ProductId", idProduto},
            {"HdSerialNumber", numeroSerialHd},
            {"ProductCodeForKey", codigoProduto},
            {"ActivationKey", chaveAtivacao},
            {"KeyDays", numeroDias},
            {"ProductVersion", versaoProduto}
        })

        ' ====================================================================================

        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

        Dim client As New HttpClient
        Dim response As HttpResponseMessage

        Try
            ' PUT to the same Licenses address that GetLicenseInfo POSTs to.
            response = client.PutAsync(requestUri, content).Result
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GravarChaveNoBd() : client.PutAsync() : {0}{1}",
                Environment.NewLine, ex), True)
            Return False
        End Try

        ' As with the POST calls, a non-200 status or an unreadable body returns False before the
        ' reply is inspected.
        If response.StatusCode <> Net.HttpStatusCode.OK Then
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GravarChaveNoBd() : client.PutAsync() : response.StatusCode = {0}", response.StatusCode), True)
            Return False
        End If

        ' ------------------------------------------------------------------------------------
        ' Obtenção da mensagem com a resposta do webservice
        ' (usando FormUrlEncodedContent não há suporte a outro tipo de conteúdo)
        ' ------------------------------------------------------------------------------------

        Dim resposta As String

        Try
            resposta = response.Content.ReadAsStringAsync.Result
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesAws.GravarChaveNoBd() : response.Content.ReadAsStringAsync().Result : {0}{1}",
                Environment.NewLine, ex), True)
            Return False
        End Try

        Dim parameters As Dictionary(Of String, String)
        Dim jss = New JavaScriptSerializer
        parameters = jss.Deserialize(Of Dictionary(Of String, String))(resposta)

        ' ====================================================================================

        Dim keyWasInserted As Boolean

        ' A reply without keyWasInserted leaves the flag False, so it is treated as a failed
        ' insert and logged.
        If parameters.ContainsKey("keyWasInserted") Then
            keyWasInserted = parameters("keyWasInserted")
        End If

        If Not keyWasInserted Then
            MyApp.Log.WriteLine("A gravação da chave de ativação no banco de dados, através do serviço AWS, falhou.", True)
        End If

        Return keyWasInserted

    End Function

End Class
End Namespace
