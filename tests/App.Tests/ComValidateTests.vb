''' <summary>
''' Drives ComValidate.Validar and RegistrarValidacao end to end, answering the dialog with AoExibir
''' steps queued before the call that shows it. Validar always gets product 1, HD 12345, version
''' "1.0" and 30 days through the helper, with _dias and _manual as its ByRef outputs. The tests
''' then read MyApp.ConexaoClientes, the dialog's fields and the log text.
''' </summary>
Public Class ComValidateTests

    Private ReadOnly _validacao As New ComValidate
    Private _dias As Int16 = 99
    Private _manual As Boolean

    Private Function Validar(ByVal forcar As Boolean) As Boolean
        Return _validacao.Validar(1, 12345, "1.0", 30, _dias, forcar, _manual)
    End Function

    <Fact>
    Public Sub Validar_SemLoginGuardado_MostraODialogoEAnotaOLog()
        Preparar("", "")
        ' The step is queued before Validar because the dialog is modal and Validar does not
        ' return until it closes.
        AoExibir(Sub() Dialogo.btnValidarMaisTarde.PerformClick())

        ' Even with forcar False the dialog appears, since no login is stored.
        Assert.False(Validar(False))
        Assert.Equal(ConexaoClientes.Falhou, MyApp.ConexaoClientes)
        Assert.Contains("Dados do cliente não estão armazenados no Registry, ou estão incompletos.", TextoDoLog)
        Assert.Contains("UI: Usuário optou por 'Validar mais tarde'.", TextoDoLog)
    End Sub

    <Fact>
    Public Sub Validar_ComLoginGuardado_OServicoRecusaEODialogoApareceComOLogin()
        Preparar(CpfValido, "senha")
        Dim campos As String = Nothing
        AoExibir(Sub()
                     campos = String.Join("|", Dialogo.txtProduto.Text, Dialogo.txtVersao.Text, Dialogo.txtDias.Text,
                                          Dialogo.txtIdentCliente.Text, Dialogo.txtSenhaCliente.Text)
                     Dialogo.btnValidarMaisTarde.PerformClick()
                 End Sub)

        Assert.False(Validar(False))
        ' The dialog shows the product name, the version, the 30 days passed to Validar and the
        ' stored login.
        Assert.Equal("Folha de Pagamento|1.0|30|" & CpfValido & "|senha", campos)
        Assert.Equal(ConexaoClientes.ServicoAws, MyApp.ConexaoClientes)
        Assert.Contains("Cliente não encontrado [Identificação = '" & CpfValido & "'.", TextoDoLog)
    End Sub

    <Fact>
    Public Sub RegistrarValidacao_SegueOCanalDoUltimoValidar()
        Preparar(CpfValido, "senha")
        ' Without a channel nothing is sent.
        MyApp.ConexaoClientes = ConexaoClientes.Falhou
        Assert.False(_validacao.RegistrarValidacao(1, 12345, "FP", "CHAVE", 30, "1.0"))
        ' The absence of either channel's write-failure message shows nothing was attempted.
        Assert.DoesNotContain("A gravação da chave", TextoDoLog)

        AoExibir(Sub() Dialogo.btnValidarMaisTarde.PerformClick())
        ' This Validar leaves the channel at ServicoAws, so the next RegistrarValidacao goes to
        ' the service and its refusal is logged.
        Validar(False)
        Assert.False(_validacao.RegistrarValidacao(1, 12345, "FP", "CHAVE", 30, "1.0"))
        Assert.Contains("A gravação da chave de ativação no banco de dados, através do serviço AWS, falhou.", TextoDoLog)
    End Sub

    <Fact>
    Public Sub Finalizar_EncerraOLog()
        Preparar("", "")
        AoExibir(Sub() Dialogo.btnValidarMaisTarde.PerformClick())
        Validar(False)

        _validacao.Finalizar()
        _validacao.Dispose()

        ' The file is closed: it can be opened with no sharing, and a line written now is dropped.
        Using New FileStream(LogExecucao.Caminho, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
        ' A line written after Finalizar must not reach the file.
        MyApp.Log.WriteLine("depois de Finalizar", True)
        Assert.DoesNotContain("depois de Finalizar", TextoDoLog)
    End Sub

End Class
