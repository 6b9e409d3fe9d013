''' <summary>
''' Checks ValidarCnpj and ValidarCpf against known valid numbers and one-change variants. The
''' variants are a wrong first or second check digit, one repeated digit, a wrong length, a mask,
''' the other document type, and empty input with and without permitirVazio.
''' </summary>
Public Class ValidateHelperTests

    <Fact>
    Public Sub ValidarCnpj_ConfereOsDigitos()
        Assert.True(ValidateHelper.ValidarCnpj("11222333000181", False))
        Assert.False(ValidateHelper.ValidarCnpj("11222333000182", False))  ' second check digit
        ' The first digits 112223330001, weighted 2 to 9 from the right and then 2 to 5, sum to
        ' 102. Since 102 mod 11 = 3, the check digit is 11 - 3 = 8, not 7.
        Assert.False(ValidateHelper.ValidarCnpj("11222333000171", False))  ' first check digit
        Assert.False(ValidateHelper.ValidarCnpj("11111111111111", False))  ' repeated digits
        Assert.False(ValidateHelper.ValidarCnpj("1122233300018", False))   ' length
        Assert.False(ValidateHelper.ValidarCnpj("11.222.333/0001-81", False))
        Assert.False(ValidateHelper.ValidarCnpj("12345678909", False))    ' a CPF
        Assert.False(ValidateHelper.ValidarCnpj("", False))
        Assert.True(ValidateHelper.ValidarCnpj("", True))
    End Sub

    <Fact>
    Public Sub ValidarCpf_ConfereOsDigitos()
        ' For 123456789 weighted 2 to 10 from the right the sum is 210, and 210 mod 11 = 1 gives
        ' 0. For 1234567890 the sum is 255, and 255 mod 11 = 2 gives 9.
        Assert.True(ValidateHelper.ValidarCpf(CpfValido, False))
        Assert.True(ValidateHelper.ValidarCpf("52998224725", False))
        Assert.False(ValidateHelper.ValidarCpf("12345678908", False))  ' second check digit
        Assert.False(ValidateHelper.ValidarCpf("12345678919", False))  ' first check digit
        Assert.False(ValidateHelper.ValidarCpf("00000000000", False))  ' repeated digits
        Assert.False(ValidateHelper.ValidarCpf("1234567890", False))   ' length
        Assert.False(ValidateHelper.ValidarCpf("11222333000181", False))  ' a CNPJ
        ' Nothing is treated like an empty string.
        Assert.False(ValidateHelper.ValidarCpf(Nothing, False))
        Assert.True(ValidateHelper.ValidarCpf(Nothing, True))
    End Sub

End Class
