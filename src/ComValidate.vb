Imports System.Runtime.InteropServices
Imports Validate

Namespace Validate
' ============================================================================

''' <summary>
''' Classe de validação que será exposta via COM, componentizada, 
''' para invocação por outros programas.
''' </summary>
<ComClass(ComValidate.ClassId, ComValidate.InterfaceId, ComValidate.EventsId)>
<ComVisible(True)>
Public Class ComValidate
    Implements IDisposable

    ''' <summary>
    ''' These GUIDs identify the class, its interface and its events to COM clients; changing them
    ''' breaks clients registered against the current values.
    ''' </summary>
    Public Const ClassId As String = "c8eb88be-af98-46c4-a7a5-eb59ef1f8961"
    Public Const InterfaceId As String = "a4aaf28a-7b60-455d-ae75-f7e498430526"
    Public Const EventsId As String = "cbfe5e0a-3def-486a-bffe-68e3fd5669f3"

#Region "Methods"

    Private _disposed As Boolean = False

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Closes the SQL connection only when the direct channel was chosen; _disposed keeps a second
    ''' Dispose from closing it again.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        If Not _disposed Then

            If MyApp.ConexaoClientes = ConexaoClientes.SqlServerDireto Then
                MyApp.ConexaoSql.CloseDatabaseConnection()
            End If

            _disposed = True
        End If

    End Sub

    ''' <summary>
    ''' Efetua a validação do cliente logado no registry do Windows, verificando
    ''' o número serial do HD atual e registra a ativação da chave de acesso.
    ''' </summary>
    ''' <param name="idProduto">Id do produto segundo a tabela VW_TEMPLATES.</param>
    ''' <param name="numeroSerialHd">Número serial da controladora do HD.</param>
    ''' <param name="versaoProduto">Versão do produto nos formatos: x, x.x ou x.x.x</param>
    ''' <param name="numeroDiasRestantes">Número de dias que ainda restam para a expiração da chave vigente.</param>
    ''' <param name="numeroDiasNovaChave">Número de dias de validade da chave a ser registrada, caso a validação mude para o próximo período. Caso retorne zero, não marca a chave.</param>
    ''' <param name="forcarDialogoIdentificacao">Força a exibição do diálogo para o usuário redefinir os dados do cliente, mesmo que os dados vigentes sejam válidos.</param>
    ''' <param name="registrarChaveAtivacaoManualmente">Indica que a exibição do diálogo deve conter a opção para o usuário confirmar, manualmente, com o número de telefone, a liberação de uma nova chave.</param>
    ''' <returns>True, se a validação deu certo, senão False.</returns>
    ''' <remarks>
    ''' Como as informações iniciais são obtidas do registry, recomenda-se que o programador chame 
    ''' ValidateHelper.GravarInfosRegistroWindows no processo de desinstação, para apagar as informações
    ''' de cliente do registry.
    ''' 
    ''' Pré-requisitos:
    ''' Se for utilizado o driver SqlClient, certifique-se que está com o IP do provedor Internet liberado, no Firewall 
    ''' do servidor Sql.
    ''' 
    ''' Se for utilizar um HttpService, certifique-se que está com o IP do provedor Internet liberado no Firewall.
    ''' </remarks>
    Public Function Validar(ByVal idProduto As Int16, ByVal numeroSerialHd As Int32,
            ByVal versaoProduto As String, ByVal numeroDiasRestantes As Int16,
            ByRef numeroDiasNovaChave As Int16, ByVal forcarDialogoIdentificacao As Boolean,
            ByRef registrarChaveAtivacaoManualmente As Boolean) As Boolean

        ' ====================================================================================
        ' = Inicialização do log de execução.
        ' ====================================================================================

        MyApp.InitializeLog()

        ' ====================================================================================
        ' = Inicialização do manipulador global de exceptions.
        ' ====================================================================================

        MyApp.InitializeExceptionHandler()

        ' ====================================================================================
        ' = Validação das informações do cliente.
        ' ====================================================================================

        MyApp.ConexaoClientes = ConexaoClientes.Falhou

        ' Must be stored in MyApp before ValidarLogin, since the service call reads the login
        ' through MyApp.ClienteProduto.
        MyApp.ClienteProduto = New ClienteProduto(idProduto, versaoProduto)

        ' Checks the registry values read by the constructor; any result other than DadosValidos,
        ' including an unreachable server, leads to the dialog.
        Dim mostrarDialogo As Boolean = (MyApp.ClienteProduto.ValidarLogin <> ClienteProduto.ConferenciaCliente.DadosValidos)

        If mostrarDialogo Then
            MyApp.Log.WriteLine("Dados do cliente não estão armazenados no Registry, ou estão incompletos.", True)
        End If

        ' Forcing shows the dialog even when the stored login is valid; the log line above is
        ' written only for invalid data.
        If forcarDialogoIdentificacao Then
            mostrarDialogo = True
        End If

        If mostrarDialogo Then
            ' When the dialog returns False, validation ends before any key check.
            If Not (New Validate).ExibirDialogo(numeroDiasRestantes, registrarChaveAtivacaoManualmente) Then
                Return False
            End If
        End If

        ' ====================================================================================
        ' = Retorno de execução.
        ' ====================================================================================

        If Not MyApp.ClienteProduto.ChecarDisponibilidadeDeChave(idProduto, numeroSerialHd, versaoProduto, numeroDiasNovaChave) Then
            Return False
        End If

        ' True can come with numeroDiasNovaChave = 0, which, per the parameter description, means
        ' no key is to be marked.
        Return True

    End Function

    ''' <summary>
    ''' Executa a gravação efetiva do registro de validação em banco de dados.
    ''' </summary>
    ''' <param name="idProduto">Id do produto segundo a tabela VW_TEMPLATES.</param>
    ''' <param name="numeroSerialHd">Número serial da controladora do HD.</param>
    ''' <param name="codigoProduto">Código que será registrado.</param>
    ''' <param name="chaveAtivacao">Chave de ativação única para o produto e nro serial do hd.</param>
    ''' <param name="numeroDiasNovaChave">Número de dias de validade da chave a ser registrada.</param>
    ''' <param name="versaoProduto">Versão do produto nos formatos: x, x.x ou x.x.x.</param>
    ''' <returns>True, se a gravação deu certo, senão False.</returns>
    ''' <remarks>Este registro funcionará enquanto o webservice e o servidor
    ''' Sql estiverem ativos e acessíveis.
    ''' </remarks>
    Public Function RegistrarValidacao(ByVal idProduto As Int16, ByVal numeroSerialHd As Int32,
            ByVal codigoProduto As String, ByVal chaveAtivacao As String,
            ByVal numeroDiasNovaChave As Int16, ByVal versaoProduto As String) As Boolean

        ' Chama o webservice para efetuar a inserção da chave.

        Select Case MyApp.ConexaoClientes
            ' Uses the channel from the last Validar in this process, so the key is recorded where
            ' availability was checked. With Falhou nothing is sent and False is returned.
            Case ConexaoClientes.ServicoAws
                Return ConexaoClientesAws.GravarChaveNoBd(idProduto, numeroSerialHd, codigoProduto, chaveAtivacao, numeroDiasNovaChave, versaoProduto)
            Case ConexaoClientes.SqlServerDireto
                Return MyApp.ConexaoSql.GravarChaveNoBd(idProduto, numeroSerialHd, codigoProduto, chaveAtivacao, numeroDiasNovaChave, versaoProduto)
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Deve ser invocado para a finalização do uso da classe, de forma a encerrar conexões abertas e/ou o log.
    ''' </summary>
    Public Sub Finalizar()

        ' Unlike Dispose, this also ends the log, pairing with InitializeLog in Validar.
        If MyApp.ConexaoClientes = ConexaoClientes.SqlServerDireto Then
            MyApp.ConexaoSql.CloseDatabaseConnection()
        End If

        MyApp.Log.TerminateLog(False)

    End Sub

#End Region

End Class

End Namespace
