' Does the COM client's part: Example idProduto numeroSerialHd versaoProduto numeroDiasRestantes
' [forcarDialogoIdentificacao] [codigoProduto chaveAtivacao]
Imports Validate

Module Example

    <STAThread>
    Sub Main(ByVal args() As String)
        Dim validacao As New ComValidate
        Dim numeroDiasNovaChave As Int16
        Dim registrarChaveAtivacaoManualmente As Boolean

        ' Validar fills numeroDiasNovaChave and registrarChaveAtivacaoManualmente as outputs.
        ' args(4) is read only when a fifth argument exists, and with fewer than four arguments
        ' indexing args(3) throws.
        Dim validado As Boolean = validacao.Validar(CShort(args(0)), CInt(args(1)), args(2), CShort(args(3)),
            numeroDiasNovaChave, args.Length > 4 AndAlso CBool(args(4)), registrarChaveAtivacaoManualmente)
        Console.WriteLine("Validar: {0}, numeroDiasNovaChave: {1}, registrarChaveAtivacaoManualmente: {2}",
            validado, numeroDiasNovaChave, registrarChaveAtivacaoManualmente)

        ' RegistrarValidacao needs codigoProduto and chaveAtivacao at args(5) and args(6), so it
        ' runs only with seven or more arguments, and it reuses the day count Validar returned.
        If args.Length > 6 Then
            Console.WriteLine("RegistrarValidacao: {0}", validacao.RegistrarValidacao(CShort(args(0)), CInt(args(1)),
                args(5), args(6), numeroDiasNovaChave, args(2)))
        End If

        validacao.Finalizar()
    End Sub

End Module
