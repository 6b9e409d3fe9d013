Public Class EdicaoTests

    <Fact>
    Public Sub FormatarCpfECnpj_AplicamAMascara()
        Assert.Equal("123.456.789-09", Edicao.FormatarCpf("12345678909"))
        Assert.Equal("11.222.333/0001-81", Edicao.FormatarCnpj("11222333000181"))
        ' Already formatted input is cleaned first; a short one fills from the left.
        Assert.Equal("123.456.789-09", Edicao.FormatarCpf("123.456.789-09"))
        Assert.Equal("123.4  .   -  ", Edicao.FormatarCpf("1234"))
    End Sub

End Class
