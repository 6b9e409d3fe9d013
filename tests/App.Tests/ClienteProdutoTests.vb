''' <summary>
''' Tests ClienteProduto's login steps against the shared state in MyApp. Each test resets the
''' registry login and the log through Preparar and puts a fresh ClienteProduto(1, "1.0") into
''' MyApp.ClienteProduto. It then checks the channel left in MyApp.ConexaoClientes and the log text.
''' Incomplete or invalid logins must be refused before any lookup, a refusal from the service keeps
''' the service channel, and an unreachable service falls back to SQL Server.
''' </summary>
Public Class ClienteProdutoTests

    Private Function NovoClienteProduto() As ClienteProduto
        ' The product is also stored in MyApp.ClienteProduto because ConexaoClientesSqlServer
        ' reads the customer and password from there.
        MyApp.ClienteProduto = New ClienteProduto(1, "1.0")
        Return MyApp.ClienteProduto
    End Function

    <Fact>
    Public Sub ValidarLogin_RecusaDadosIncompletosSemConsultar()
        Preparar("", "")
        Dim cliente = NovoClienteProduto()
        MyApp.ConexaoClientes = ConexaoClientes.Falhou

        ' The cases are an empty or Nothing identification, a CPF with wrong check digits, a CPF
        ' of one repeated digit, and a valid CPF with an empty or Nothing password.
        For Each login In {({"", "senha"}), ({Nothing, "senha"}), ({"12345678900", "senha"}), ({"11111111111", "senha"}),
                           ({CpfValido, ""}), ({CpfValido, Nothing})}
            Assert.Equal(ClienteProduto.ConferenciaCliente.ClienteInvalido, cliente.ValidarLogin(login(0), login(1)))
        Next
        Assert.Equal(ClienteProduto.ConferenciaCliente.ClienteInvalido, cliente.ValidarLogin)
        ' An empty log shows that no channel was tried for any of these logins.
        Assert.Equal("", TextoDoLog)
    End Sub

    <Fact>
    Public Sub ChecarDisponibilidadeDeChave_PeloServico_SemLicencasContratadas()
        Preparar(CpfValido, "senha")
        Dim cliente = NovoClienteProduto()
        ' It starts at 7 so that the assertion of 0 shows the method reset it.
        Dim dias As Int16 = 7

        Assert.Equal(ClienteProduto.ConferenciaCliente.ClienteInvalido, cliente.ValidarLogin)
        ' The service answered (customer not found), so its channel is kept even though the login
        ' is refused.
        Assert.Equal(ConexaoClientes.ServicoAws, MyApp.ConexaoClientes)
        Assert.False(cliente.ChecarDisponibilidadeDeChave(1, 12345, "1.0", dias))
        Assert.Equal(0, dias)
        Assert.Contains("Não há licenças cnotratadas para o módulo 'Folha de Pagamento'.", TextoDoLog)
    End Sub

    <Fact>
    Public Sub ValidarLogin_ServicoInalcancavel_RecorreAoSqlServer()
        Preparar(CpfValido, "senha")
        ' ServiceRootUri is a private shared field reached by reflection. Port 1 on loopback makes
        ' the POST fail, and Finally restores the address for the other tests.
        Dim endereco = GetType(ConexaoClientesAws).GetField("ServiceRootUri", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim original = endereco.GetValue(Nothing)
        endereco.SetValue(Nothing, "http://127.0.0.1:1")
        Try
            Assert.Equal(ClienteProduto.ConferenciaCliente.ClienteInvalido, NovoClienteProduto.ValidarLogin)
        Finally
            endereco.SetValue(Nothing, original)
        End Try

        ' ConexaoSql was created, but opening SQL Server also failed, so no channel is chosen.
        Assert.Equal(ConexaoClientes.Falhou, MyApp.ConexaoClientes)
        Assert.NotNull(MyApp.ConexaoSql)
        Assert.Contains("ConexaoClientesAws.GetCustomerInfo() : client.PostAsync()", TextoDoLog)
        Assert.Contains("ConexaoClientesSqlServer.OpenDatabaseConnection()", TextoDoLog)
    End Sub

    <Fact>
    Public Sub LoginGuardadoNoRegistry_EOPontoDePartida_EApagaComValoresVazios()
        ValidateHelper.GravarInfosRegistroWindows("11222333000181", "abc", "usuario")
        Dim cliente = NovoClienteProduto()
        Assert.Equal("11222333000181", cliente.Identificacao)
        Assert.Equal("abc", cliente.Senha)

        ValidateHelper.GravarInfosRegistroWindows("", "", "")
        Dim identificacao As String = Nothing, senha As String = Nothing
        ValidateHelper.ObterInfosRegistroWindows(identificacao, senha)
        Assert.Equal("", identificacao)
        Assert.Equal("", senha)
    End Sub

End Class
