' Runs the licence checks straight against SQL Server over the one connection held in _conexao.
' OpenDatabaseConnection has to succeed before any query, each query builds a parameterised
' command through CriarComando, and CloseDatabaseConnection ends the session. GetCustomerInfo
' looks up the customer of MyApp.ClienteProduto and fills in its code, status, product name and
' the server clock. ChecarDisponibilidadeDeChave reads one row of contract and usage figures and
' decides whether a new key may be issued and for how many days, and GravarChaveNoBd inserts the
' issued key. Query errors are logged through MyApp.Log and returned as a failure result rather
' than thrown.
Imports System.Configuration
Imports System.Data.SqlClient

Namespace Validate
''' <summary>
''' Direct SQL Server channel, used when the licence web service can't be reached. Each method is
''' the counterpart of the same step in ConexaoClientesAws; the tables and the VW_TEMPLATES view
''' are created by Clientes.sql. The connection string is the one named Clientes in the settings.
''' </summary>
Friend Class ConexaoClientesSqlServer

    ''' <summary>
    ''' This is set only by OpenDatabaseConnection; a query run before that fails in ExecuteReader
    ''' and ends in that method's Catch.
    ''' </summary>
    Private _conexao As SqlConnection

    Public Function OpenDatabaseConnection() As Boolean
        Try
            ' If no connection string is named Clientes, the lookup gives Nothing and the
            ' NullReferenceException is caught here, so the method returns False.
            _conexao = New SqlConnection(ConfigurationManager.ConnectionStrings("Clientes").ConnectionString)
            _conexao.Open()
            Return True
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesSqlServer.OpenDatabaseConnection() : {0}{1}",
                Environment.NewLine, ex), True)
            Return False
        End Try
    End Function

    Public Sub CloseDatabaseConnection()
        ' The guard allows a call even when opening was never attempted, and SqlConnection.Close
        ' may be repeated on a closed connection.
        If _conexao IsNot Nothing Then
            _conexao.Close()
        End If
    End Sub

    Private Function CriarComando(ByVal sql As String, ParamArray parametros() As Object) As SqlCommand
        ' parametros holds name and value pairs.
        Dim comando As New SqlCommand(sql, _conexao)
        ' Step 2 walks name and value pairs, so index i is a name and i + 1 its value; an odd
        ' count makes parametros(i + 1) go out of range.
        For i As Integer = 0 To parametros.Length - 1 Step 2
            ' A parameter whose value is Nothing would not be sent at all, and the query would
            ' fail for a missing parameter; sending DBNull.Value makes it NULL. For example, a
            ' Nothing Senha makes "c.Senha = @Senha" never true, so SenhaConfere comes back 0.
            comando.Parameters.AddWithValue(parametros(i), If(parametros(i + 1), DBNull.Value))
        Next
        Return comando
    End Function

    Public Function GetCustomerInfo() As RetornoConsultaCliente

        ' CodCliente is reset first, so a customer with no row, or a failed query, leaves 0 rather
        ' than the code of an earlier lookup.
        MyApp.ClienteProduto.CodCliente = 0

        Dim senhaConfere As Boolean

        Try
            Using comando = CriarComando(
                "SELECT c.CodCliente, c.Situacao, CASE WHEN c.Senha = @Senha THEN 1 ELSE 0 END AS SenhaConfere, " &
                "(SELECT t.NomeProduto FROM VW_TEMPLATES t WHERE t.IdProduto = @IdProduto) AS NomeProduto, " &
                "GETDATE() AS DataHoraServidor FROM Clientes c WHERE c.Identificacao = @Identificacao",
                "@Senha", MyApp.ClienteProduto.Senha, "@IdProduto", MyApp.ClienteProduto.IdProduto,
                "@Identificacao", MyApp.ClienteProduto.Identificacao)

                Using leitor = comando.ExecuteReader
                    ' Only the first row is read. With no row every field keeps its value and
                    ' senhaConfere stays False.
                    If leitor.Read Then
                        MyApp.ClienteProduto.CodCliente = leitor("CodCliente")
                        MyApp.ClienteProduto.Situacao = leitor("Situacao")
                        senhaConfere = (leitor("SenhaConfere") = 1)
                        ' NomeProduto is NULL when IdProduto has no row in VW_TEMPLATES, and then
                        ' the name already held is kept.
                        If Not IsDBNull(leitor("NomeProduto")) Then
                            MyApp.ClienteProduto.NomeProduto = leitor("NomeProduto")
                        End If
                        MyApp.DataHoraServidor = leitor("DataHoraServidor")
                    End If
                End Using
            End Using
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesSqlServer.GetCustomerInfo() : {0}{1}",
                Environment.NewLine, ex), True)
            Return RetornoConsultaCliente.ConexaoFalhou
        End Try

        ' The verdict comes from ConexaoClientesAws.ConferirCliente, given the password flag;
        ' CodCliente and Situacao have already been set above.
        Return ConexaoClientesAws.ConferirCliente(senhaConfere)

    End Function

    ''' <summary>
    ''' The rules of ConexaoClientesAws.GetLicenseInfo: a special rule with a day count grants
    ''' (positive) or blocks (zero) at once; otherwise the product needs contracted licences,
    ''' more than the other HDs already holding keys, and the days come from VW_TEMPLATES, or
    ''' from the special rule when those are not positive.
    ''' </summary>
    Public Function ChecarDisponibilidadeDeChave(ByVal idProduto As Int16,
            ByVal numeroSerialHd As Int32,
            ByVal versaoProduto As String,
            ByRef numeroDiasNovaChave As Int16) As Boolean

        ' Reset first so that every False return leaves 0 days.
        numeroDiasNovaChave = 0

        ' These defaults matter when no row comes back (idProduto missing from VW_TEMPLATES):
        ' regraEspecial stays False and licencasContratadas stays 0, so the method ends in the
        ' no-licences branch.
        Dim regraEspecial As Boolean, diasRegraEspecial, licencasContratadas, licencasUsadas, diasNovaChave As Integer

        Try
            ' The LEFT JOIN returns the product row even when the customer has no contract for it,
            ' and ISNULL then turns its columns into 0. LicencasUsadas counts distinct HDs holding
            ' keys for this customer and product other than numeroSerialHd, so a machine asking
            ' again does not count against itself.
            Using comando = CriarComando(
                "SELECT CASE WHEN cp.RegraEspecial = 1 AND cp.DiasNovaChaveRegraEspecial IS NOT NULL THEN 1 ELSE 0 END AS RegraEspecial, " &
                "ISNULL(cp.DiasNovaChaveRegraEspecial, 0) AS DiasRegraEspecial, ISNULL(cp.LicencasContratadas, 0) AS LicencasContratadas, " &
                "CASE WHEN t.DiasNovaChave > 0 THEN t.DiasNovaChave ELSE ISNULL(cp.DiasNovaChaveRegraEspecial, 0) END AS DiasNovaChave, " &
                "(SELECT COUNT(DISTINCT k.NumeroSerialHd) FROM ChavesAtivacao k WHERE k.CodCliente = @CodCliente " &
                "AND k.IdProduto = @IdProduto AND k.NumeroSerialHd <> @NumeroSerialHd) AS LicencasUsadas " &
                "FROM VW_TEMPLATES t LEFT JOIN ClientesProdutos cp ON cp.IdProduto = t.IdProduto AND cp.CodCliente = @CodCliente " &
                "WHERE t.IdProduto = @IdProduto",
                "@CodCliente", MyApp.ClienteProduto.CodCliente, "@IdProduto", idProduto, "@NumeroSerialHd", numeroSerialHd)

                Using leitor = comando.ExecuteReader
                    If leitor.Read Then
                        regraEspecial = (leitor("RegraEspecial") = 1)
                        diasRegraEspecial = leitor("DiasRegraEspecial")
                        licencasContratadas = leitor("LicencasContratadas")
                        licencasUsadas = leitor("LicencasUsadas")
                        diasNovaChave = leitor("DiasNovaChave")
                    End If
                End Using
            End Using
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesSqlServer.ChecarDisponibilidadeDeChave() : {0}{1}",
                Environment.NewLine, ex), True)
            Return False
        End Try

        ' For example, a special rule with 15 days grants 15 days whatever the licence counts,
        ' while one with 0 days blocks activation.
        If regraEspecial Then
            If diasRegraEspecial > 0 Then
                numeroDiasNovaChave = diasRegraEspecial
                Return True
            End If
            MyApp.Log.WriteLine("Ativação bloqueada por regra.", True)
            Return False
        End If

        If licencasContratadas = 0 Then
            MyApp.Log.WriteLine(String.Format("Não há licenças cnotratadas para o módulo '{0}'.", MyApp.ClienteProduto.NomeProduto), True)
            Return False
        End If

        ' For example, with 3 licences contracted, 3 other HDs with keys means refusal and 2 means
        ' a key is allowed.
        If licencasUsadas >= licencasContratadas Then
            MyApp.Log.WriteLine(String.Format("O número de licenças disponíveis para o módulo '{0}' já foi esgotado.",
                MyApp.ClienteProduto.NomeProduto), True)
            Return False
        End If

        ' This can be 0 when the template days are not positive and there is no special day count,
        ' and the method still returns True.
        numeroDiasNovaChave = diasNovaChave
        Return True

    End Function

    Public Function GravarChaveNoBd(ByVal idProduto As Int16,
            ByVal numeroSerialHd As Integer,
            ByVal codigoProduto As String,
            ByVal chaveAtivacao As String,
            ByVal numeroDias As Int16,
            versaoProduto As String) As Boolean

        ' The flag starts False, so an exception leaves it False and also produces the summary log
        ' line below.
        Dim keyWasInserted As Boolean

        Try
            Using comando = CriarComando(
                "INSERT INTO ChavesAtivacao (CodCliente, IdProduto, NumeroSerialHd, CodigoProduto, ChaveAtivacao, NumeroDias, VersaoProduto) " &
                "VALUES (@CodCliente, @IdProduto, @NumeroSerialHd, @CodigoProduto, @ChaveAtivacao, @NumeroDias, @VersaoProduto)",
                "@CodCliente", MyApp.ClienteProduto.CodCliente, "@IdProduto", idProduto, "@NumeroSerialHd", numeroSerialHd,
                "@CodigoProduto", codigoProduto, "@ChaveAtivacao", chaveAtivacao, "@NumeroDias", numeroDias,
                "@VersaoProduto", versaoProduto)

                ' Success means exactly one row affected.
                keyWasInserted = (comando.ExecuteNonQuery = 1)
            End Using
        Catch ex As Exception
            MyApp.Log.WriteLine(String.Format("ConexaoClientesSqlServer.GravarChaveNoBd() : {0}{1}",
                Environment.NewLine, ex), True)
        End Try

        If Not keyWasInserted Then
            MyApp.Log.WriteLine("A gravação da chave de ativação no banco de dados, através do Sql Server, falhou.", True)
        End If

        Return keyWasInserted

    End Function

End Class
End Namespace
