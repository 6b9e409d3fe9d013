' Shows a modal dialog with the customer's identification, password, product, version and days
' remaining, and reports which of three exits the user took. ExibirDialogo resets two flags, fills
' the fields from MyApp.ClienteProduto, blocks in ShowDialog, then reads the flags that the button
' and link handlers set before closing. Registry information is written only when the login check
' succeeded.
Namespace Validate
Friend Class Validate
    ''' <summary>
    ''' Set True only by a successful login in btnValidarAgora_Click; closing the form any other way
    ''' leaves it False.
    ''' </summary>
    Private _dadosEstaoOk As Boolean
    Private _registrarManualmente As Boolean

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Returns True only after a successful validation; the ByRef argument tells the caller the
    ''' user chose manual key registration, in which case the result is False.
    ''' </summary>
    Public Function ExibirDialogo(ByVal numeroDiasRestantes As Short, ByRef registrarChaveAtivacaoManualmente As Boolean) As Boolean
        ' Both flags are reset on every call so an earlier showing of the same instance cannot
        ' leak its outcome.
        _dadosEstaoOk = False
        _registrarManualmente = False

        txtIdentCliente.Text = MyApp.ClienteProduto.Identificacao
        txtSenhaCliente.Text = MyApp.ClienteProduto.Senha
        txtProduto.Text = MyApp.ClienteProduto.NomeProduto
        txtVersao.Text = MyApp.ClienteProduto.VersaoProduto
        txtDias.Text = numeroDiasRestantes

        ' Blocks until a handler or the window's close box closes the form; the flags are read
        ' only afterwards.
        Me.ShowDialog()

        registrarChaveAtivacaoManualmente = _registrarManualmente

        If _registrarManualmente Then
            MyApp.Log.WriteLine("UI: Usuário optou por 'Registrar chave de ativação manualmente'.", True)
            Return False
        ElseIf Not _dadosEstaoOk Then
            MyApp.Log.WriteLine("UI: Usuário optou por 'Validar mais tarde'.", True)
            Return False
        Else
            MyApp.ClienteProduto.GravarInfosRegistroWindows()
            Return True
        End If
    End Function

    Private Sub btnValidarAgora_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnValidarAgora.Click
        ' Formatting is stripped from the identification before the check, matching what the
        ' Validated handler stores.
        If MyApp.ClienteProduto.ValidarLogin(Edicao.LimparFormatoNumerico(txtIdentCliente.Text), txtSenhaCliente.Text) = ClienteProduto.ConferenciaCliente.ClienteInvalido Then
            ErrorProvider.SetError(txtIdentCliente, "Identificação ou senha do cliente incorretos.")
            ErrorProvider.SetError(txtSenhaCliente, "Identificação ou senha do cliente incorretos.")
            MyApp.Log.WriteLine("UI: Identificação ou senha do cliente incorretos.", True)
            MsgBox("Identificação ou senha do cliente incorretos.")
            Exit Sub
        End If

        ErrorProvider.SetError(txtIdentCliente, String.Empty)
        ErrorProvider.SetError(txtSenhaCliente, String.Empty)
        _dadosEstaoOk = True
        Me.Close()
    End Sub

    Private Sub btnValidarMaisTarde_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnValidarMaisTarde.Click
        _dadosEstaoOk = False
        Me.Close()
    End Sub

    Private Sub lnkRegistrarManualmente_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRegistrarManualmente.LinkClicked
        _dadosEstaoOk = False
        _registrarManualmente = True
        Me.Close()
    End Sub

    Private Sub txtIdentCliente_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdentCliente.Validated
        txtIdentCliente.Text = Edicao.LimparFormatoNumerico(txtIdentCliente.Text)

        ' Either a valid CNPJ or a valid CPF clears the error; Or evaluates both checks.
        If ValidateHelper.ValidarCnpj(txtIdentCliente.Text, True) Or ValidateHelper.ValidarCpf(txtIdentCliente.Text, True) Then
            ErrorProvider.SetError(txtIdentCliente, String.Empty)
        Else
            ErrorProvider.SetError(txtIdentCliente, "CNPJ ou CPF inválido.")
        End If
    End Sub

    Private Sub txtIdentUsuario_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
End Class
End Namespace
