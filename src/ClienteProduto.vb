' Holds a customer's identification and password for one product and checks them against the
' licence web service, falling back to a direct SQL Server connection when the service cannot be
' reached. The constructor loads the stored credentials. ValidarLogin rejects empty or malformed
' input, stores the pair and runs ChecarCliente, which records the chosen channel in
' MyApp.ConexaoClientes. ChecarDisponibilidadeDeChave reaches a backend only after that channel
' has been set. The lookup code reads the credentials back through MyApp.ClienteProduto, so this
' instance has to be the one assigned there.
Imports System.Data.SqlClient


Namespace Validate
Friend Class ClienteProduto

#Region "Enums"

    Enum ConferenciaCliente
        DadosValidos
        ClienteInvalido
        UsuarioInvalido
    End Enum

#End Region

#Region "Variáveis internas"

    Private mIdentCliente As String
    Private mSenhaCliente As String
    Private mIdentUsuario As String

#End Region

#Region "Properties"

    Public Property CodCliente As Integer

    Public Property Situacao As EStatus

    Public ReadOnly Property IdProduto As Int16

    Public ReadOnly Property VersaoProduto As String

    Public Property NomeProduto As String

    Public ReadOnly Property Identificacao As String
        Get
            Return mIdentCliente
        End Get
    End Property

    Public ReadOnly Property Senha As String
        Get
            Return mSenhaCliente
        End Get
    End Property

#End Region

#Region "Constructor-Destructor"

    Sub New(ByVal idProduto As Int16, ByVal versaoProduto As String)
        _IdProduto = idProduto
        _VersaoProduto = versaoProduto

        ' The two fields passed here are what the parameterless ValidarLogin later checks.
        ValidateHelper.ObterInfosRegistroWindows(mIdentCliente, mSenhaCliente)

    End Sub

#End Region

#Region "Métodos públicos"

    Public Function ValidarLogin()
        Return ValidarLogin(mIdentCliente, mSenhaCliente)
    End Function

    ''' <summary>
    ''' Returns ClienteInvalido for a null or empty identification, one that passes neither the CNPJ
    ''' nor the CPF check, a null or empty password, or a failed lookup; otherwise returns
    ''' DadosValidos.
    ''' </summary>
    Public Function ValidarLogin(ByVal identCliente As String, ByVal senhaCliente As String) As ConferenciaCliente

        If identCliente Is Nothing Then
            Return ConferenciaCliente.ClienteInvalido
        End If

        If identCliente.Length = 0 Then
            Return ConferenciaCliente.ClienteInvalido
        End If

        If Not (ValidateHelper.ValidarCnpj(identCliente, False) Or ValidateHelper.ValidarCpf(identCliente, False)) Then
            Return ConferenciaCliente.ClienteInvalido
        End If

        If senhaCliente Is Nothing Then
            Return ConferenciaCliente.ClienteInvalido
        End If

        If senhaCliente.Length = 0 Then
            Return ConferenciaCliente.ClienteInvalido
        End If

        ' Stored before ChecarCliente because the lookups read Identificacao and Senha from
        ' MyApp.ClienteProduto; they stay stored even when the lookup then fails.
        mIdentCliente = identCliente
        mSenhaCliente = senhaCliente

        If Not ChecarCliente() Then
            Return ConferenciaCliente.ClienteInvalido
        End If

        Return ConferenciaCliente.DadosValidos

    End Function

    Public Sub GravarInfosRegistroWindows()
        ValidateHelper.GravarInfosRegistroWindows(mIdentCliente, mSenhaCliente, mIdentUsuario)
    End Sub

    Private Function ChecarCliente() As Boolean

        Dim resultadoConsulta As RetornoConsultaCliente

        ' Reset first so that a failed run never leaves an earlier channel in place for the key
        ' and registration calls, nor an earlier direct connection open.
        MyApp.ConexaoClientes = ConexaoClientes.Falhou
        If MyApp.ConexaoSql IsNot Nothing Then MyApp.ConexaoSql.CloseDatabaseConnection()

        ' Only ConexaoFalhou triggers the SQL Server fallback; a reply such as
        ' ClienteNaoEncontrado means the service answered, so the service channel is kept and the
        ' method returns False below.
        resultadoConsulta = ConexaoClientesAws.GetCustomerInfo

        If resultadoConsulta <> RetornoConsultaCliente.ConexaoFalhou Then
            MyApp.ConexaoClientes = ConexaoClientes.ServicoAws
        Else

            MyApp.ConexaoSql = New ConexaoClientesSqlServer

            ' If the connection does not open, the channel stays Falhou and resultadoConsulta
            ' keeps ConexaoFalhou, so the method returns False.
            If MyApp.ConexaoSql.OpenDatabaseConnection Then
                MyApp.ConexaoClientes = ConexaoClientes.SqlServerDireto
                resultadoConsulta = MyApp.ConexaoSql.GetCustomerInfo
            End If

        End If

        ' === [ Obtenção do nome do produto, caso não tenha sido setado acima.

        If String.IsNullOrEmpty(NomeProduto) Then
            ' Used when the lookup left the name empty.
            NomeProduto = ObterNomeProduto(IdProduto)
        End If

        ' Para maior compatibilidade com a versão anterior, que não utilizava o webservice, 
        ' será validada a data atual da máquina, gravando apenas uma mensagem de alerta,
        ' ao invés de barrar o uso.

        ' ====================================================================================
        ' = Checagem da data atual.
        ' ====================================================================================

        If MyApp.ConexaoClientes = ConexaoClientes.Falhou OrElse resultadoConsulta <> RetornoConsultaCliente.ClienteSenhaCorrespondem Then
            Return False
        Else

            Dim thenow As Date = MyApp.DataHoraServidor.Date

            Dim Diff As TimeSpan = thenow.Subtract(Date.Today)
            ' Duration makes the gap absolute, and both dates are day-only, so a machine clock two
            ' days ahead of or behind the server gives 2 and is logged, while any time on the same
            ' day gives 0; the mismatch only writes a log line and never fails the check.
            Diff = Diff.Duration
            Dim Days = Diff.TotalDays

            If Days >= 1 Then
                MyApp.Log.WriteLine(String.Format("Data da máquina local ({0})", Date.Today.ToString("dd/MM/yyyy")) &
                    String.Format(" está diferente da data atual ({0}).", MyApp.DataHoraServidor.Date.ToString("dd/MM/yyyy")), True)
            End If

            Return True

        End If

    End Function

    Private Function ObterNomeProduto(ByVal idProduto As Int16) As String

        Dim nomeProduto As String

        ' Ids 0 to 8 map to fixed names; any other id, negative ones included, gives an empty
        ' string.
        Select Case idProduto

            Case 0 : nomeProduto = "eSocial"
            Case 1 : nomeProduto = "Folha de Pagamento"
            Case 2 : nomeProduto = "Registro Eletrônico"
            Case 3 : nomeProduto = "Ponto Eletrônico"
            Case 4 : nomeProduto = "Banco de Horas"
            Case 5 : nomeProduto = "Segurança e Saúde"
            Case 6 : nomeProduto = "Benefícios"
            Case 7 : nomeProduto = "Treinamento"
            Case 8 : nomeProduto = "Tomador de Serviços"

            Case Else
                nomeProduto = ""

        End Select

        Return nomeProduto

    End Function

    Public Function ChecarDisponibilidadeDeChave(ByVal idProduto As Int16,
            ByVal numeroSerialHd As Integer,
            ByVal versaoProduto As String,
            ByRef numeroDiasNovaChave As Int16) As Boolean

        ' Uses the channel ChecarCliente left in MyApp.ConexaoClientes; with Falhou no backend is
        ' contacted and the answer is False, and otherwise the chosen backend fills
        ' numeroDiasNovaChave.
        Select Case MyApp.ConexaoClientes
            Case ConexaoClientes.ServicoAws
                Return ConexaoClientesAws.GetLicenseInfo(idProduto, numeroSerialHd, versaoProduto, numeroDiasNovaChave)
            Case ConexaoClientes.SqlServerDireto
                Return MyApp.ConexaoSql.ChecarDisponibilidadeDeChave(idProduto, numeroSerialHd, versaoProduto, numeroDiasNovaChave)
            Case Else
                Return False
        End Select

    End Function

#End Region

End Class
End Namespace
