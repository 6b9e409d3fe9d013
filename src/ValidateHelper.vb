Imports Microsoft.Win32

Namespace Validate
''' <summary>
''' CNPJ/CPF check and the customer login kept in the current user's registry, under
''' HKEY_CURRENT_USER\Software\Validate. The calling program erases the login at uninstall by
''' calling GravarInfosRegistroWindows with empty values.
''' </summary>
Public Class ValidateHelper

    Private Const ChaveRegistro As String = "Software\Validate"

    ''' <summary>
    ''' True for 14 digits whose two check digits are right; permitirVazio lets an empty value
    ''' pass.
    ''' </summary>
    Public Shared Function ValidarCnpj(ByVal numero As String, ByVal permitirVazio As Boolean) As Boolean
        Return ValidarDigitos(numero, permitirVazio, 14, 9)
    End Function

    ''' <summary>
    ''' True for 11 digits whose two check digits are right; permitirVazio lets an empty value
    ''' pass.
    ''' </summary>
    Public Shared Function ValidarCpf(ByVal numero As String, ByVal permitirVazio As Boolean) As Boolean
        Return ValidarDigitos(numero, permitirVazio, 11, 11)
    End Function

    ''' <summary>
    ''' Modulo-11 rule: weights run from 2 at the rightmost digit up to pesoMaximo, then start
    ''' again at 2. A number made of one repeated digit is invalid.
    ''' </summary>
    Private Shared Function ValidarDigitos(ByVal numero As String, ByVal permitirVazio As Boolean,
            ByVal tamanho As Integer, ByVal pesoMaximo As Integer) As Boolean

        If String.IsNullOrEmpty(numero) Then
            Return permitirVazio
        End If

        If numero.Length <> tamanho OrElse Not numero.All(Function(c) c >= "0"c AndAlso c <= "9"c) OrElse
                numero.Distinct.Count = 1 Then
            Return False
        End If

        For digitos As Integer = tamanho - 2 To tamanho - 1
            Dim soma As Integer = 0
            Dim peso As Integer = 2
            For i As Integer = digitos - 1 To 0 Step -1
                soma += (AscW(numero(i)) - AscW("0"c)) * peso
                peso = If(peso = pesoMaximo, 2, peso + 1)
            Next
            Dim resto As Integer = soma Mod 11
            If AscW(numero(digitos)) - AscW("0"c) <> If(resto < 2, 0, 11 - resto) Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Reads the stored login; with nothing stored both come back empty.
    ''' </summary>
    Public Shared Sub ObterInfosRegistroWindows(ByRef identificacao As String, ByRef senha As String)
        Using chave As RegistryKey = Registry.CurrentUser.OpenSubKey(ChaveRegistro)
            identificacao = If(chave?.GetValue("Identificacao"), "")
            senha = If(chave?.GetValue("Senha"), "")
        End Using
    End Sub

    ''' <summary>
    ''' Stores the login; with identificacao and senha empty the stored login is erased.
    ''' </summary>
    Public Shared Sub GravarInfosRegistroWindows(ByVal identificacao As String, ByVal senha As String, ByVal identUsuario As String)
        If String.IsNullOrEmpty(identificacao) AndAlso String.IsNullOrEmpty(senha) Then
            Registry.CurrentUser.DeleteSubKeyTree(ChaveRegistro, False)
            Return
        End If
        Using chave As RegistryKey = Registry.CurrentUser.CreateSubKey(ChaveRegistro)
            chave.SetValue("Identificacao", If(identificacao, ""))
            chave.SetValue("Senha", If(senha, ""))
            chave.SetValue("IdentUsuario", If(identUsuario, ""))
        End Using
    End Sub

End Class
End Namespace
