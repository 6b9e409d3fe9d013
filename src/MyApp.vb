Namespace Validate
''' <summary>
''' Shared state of the component for the current process: the product being validated, the
''' channel chosen by the last login check and the execution log.
''' </summary>
Friend NotInheritable Class MyApp

    Public Shared Property ClienteProduto As ClienteProduto

    ''' <summary>
    ''' Channel chosen by ClienteProduto.ChecarCliente; Falhou until a check picks one.
    ''' </summary>
    Public Shared Property ConexaoClientes As ConexaoClientes = ConexaoClientes.Falhou

    Public Shared Property ConexaoSql As ConexaoClientesSqlServer

    ''' <summary>
    ''' Clock of the licence server, as sent with the customer data.
    ''' </summary>
    Public Shared Property DataHoraServidor As Date

    Public Shared ReadOnly Property Log As New LogExecucao

    Private Shared _manipuladorInstalado As Boolean = False

    Public Shared Sub InitializeLog()
        Log.Abrir()
    End Sub

    ''' <summary>
    ''' Writes the process's unhandled exceptions to the log; hooked only once, however often
    ''' Validar runs.
    ''' </summary>
    Public Shared Sub InitializeExceptionHandler()
        If _manipuladorInstalado Then Return
        AddHandler AppDomain.CurrentDomain.UnhandledException,
            Sub(sender As Object, e As UnhandledExceptionEventArgs)
                Log.WriteLine(String.Format("Exceção não tratada : {0}{1}", Environment.NewLine, e.ExceptionObject), True)
            End Sub
        _manipuladorInstalado = True
    End Sub

End Class

Enum ConexaoClientes
    Falhou
    ServicoAws
    SqlServerDireto
End Enum

Enum RetornoConsultaCliente
    ConexaoFalhou
    ClienteNaoEncontrado
    SenhaNaoCorresponde
    ClienteSenhaCorrespondem
End Enum

''' <summary>
''' Customer status, as the number in the service's customerStatus field.
''' </summary>
Enum EStatus
    Inativo = 0
    Ativo = 1
End Enum
End Namespace
