''' <summary>
''' Shows the Validate.Validate dialog directly through ExibirDialogo with 30 days and answers it
''' with AoExibir steps. It checks the error marks on the fields, the log lines and the
''' manual-registration flag returned in _manual. Each step runs on its own timer tick, so a step
''' can close a message box that the previous step's click left open.
''' </summary>
Public Class DialogoTests

    Private _manual As Boolean

    Private Function Exibir() As Boolean
        MyApp.ClienteProduto = New ClienteProduto(1, "1.0")
        Return (New Validate.Validate).ExibirDialogo(30, _manual)
    End Function

    <Fact>
    Public Sub ValidarAgora_ComLoginRecusado_MarcaOsCamposEMantemODialogo()
        Preparar("", "")
        Dim mensagemAberta As Boolean, marcas As String = Nothing, aberto As Boolean
        AoExibir(Sub()
                     Dialogo.txtIdentCliente.Text = CpfValido
                     Dialogo.txtSenhaCliente.Text = "errada"
                     ' The click blocks in the refusal message box, and the next step runs on its
                     ' own timer to close it.
                     Dialogo.btnValidarAgora.PerformClick()
                 End Sub,
                 Sub()
                     ' The last open form is taken as the message box, and the check confirms it
                     ' is not the dialog itself.
                     Dim mensagem = Application.OpenForms.Cast(Of Form).Last
                     mensagemAberta = Not TypeOf mensagem Is Validate.Validate
                     mensagem.Close()
                 End Sub,
                 Sub()
                     ' After the refusal the dialog must still be open, with both fields marked.
                     aberto = Dialogo.Visible
                     marcas = Dialogo.ErrorProvider.GetError(Dialogo.txtIdentCliente) & "|" &
                         Dialogo.ErrorProvider.GetError(Dialogo.txtSenhaCliente)
                     Dialogo.btnValidarMaisTarde.PerformClick()
                 End Sub)

        Assert.False(Exibir())
        Assert.True(mensagemAberta)
        Assert.True(aberto)
        Assert.Equal("Identificação ou senha do cliente incorretos.|Identificação ou senha do cliente incorretos.", marcas)
        Assert.Contains("UI: Identificação ou senha do cliente incorretos.", TextoDoLog)
        ' A refused login does not set the manual-registration flag.
        Assert.False(_manual)
    End Sub

    <Fact>
    Public Sub Link_RegistrarManualmente_DaFalsoComAMarca()
        Preparar("", "")
        AoExibir(Sub()
                     Dim link = Dialogo.lnkRegistrarManualmente
                     ' OnLinkClicked is protected, so it is invoked by reflection with the first
                     ' link, raising LinkClicked as a user click would.
                     GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                         Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
                 End Sub)

        Assert.False(Exibir())
        ' Choosing manual registration returns False but sets the flag.
        Assert.True(_manual)
        Assert.Contains("UI: Usuário optou por 'Registrar chave de ativação manualmente'.", TextoDoLog)
    End Sub

    <Fact>
    Public Sub SairDoCampo_MarcaNumeroInvalido_EFecharDaFalso()
        Preparar("", "")
        Dim marcas As New List(Of String), texto As String = Nothing
        AoExibir(Sub()
                     ' The first number's CPF check digits are wrong. The second is a valid
                     ' formatted CNPJ, which must leave no mark.
                     For Each numero In {"123.456.789-00", "11.222.333/0001-81"}
                         Dialogo.txtIdentCliente.Text = numero
                         ' ValidateChildren raises the Validating events without moving focus.
                         Dialogo.ValidateChildren()
                         marcas.Add(Dialogo.ErrorProvider.GetError(Dialogo.txtIdentCliente))
                     Next
                     texto = Dialogo.txtIdentCliente.Text
                     Dialogo.Close()
                 End Sub)

        ' Closing the dialog without either button also gives False.
        Assert.False(Exibir())
        Assert.Equal({"CNPJ ou CPF inválido.", ""}, marcas)
        ' The field keeps digits only, so leaving it strips the mask.
        Assert.Equal("11222333000181", texto)
        Assert.False(_manual)
    End Sub

End Class
