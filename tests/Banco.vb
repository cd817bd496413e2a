Imports Npgsql

' A fresh database on the local PostgreSQL, loaded from src/schema.sql with the rows the tests use.
' The server and login come from CYBEVEX_DB, a connection string for loopback by default.
Public Class Banco
    Public ReadOnly Conexao As String

    Public Sub New()
        Dim oBuilder As New NpgsqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("CYBEVEX_DB"), "Host=127.0.0.1;Username=cybevex;Password=cybevex;Database=cybevex"))
        oBuilder.Database = "postgres"
        Executa(oBuilder.ConnectionString, "DROP DATABASE IF EXISTS cybevex_test", "CREATE DATABASE cybevex_test")
        oBuilder.Database = "cybevex_test"
        Conexao = oBuilder.ConnectionString
        Executa(Conexao, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")))
        Insere("EMPRESA_DESCRITOR", "1", "1")
        Insere("LOTACAO", "1", "10", "Financeiro", 1S, "", "C")
        Insere("LOTACAO", "1", "11", "Contas a Pagar", 1S, "10", "A")
        Insere("LOTACAO", "1", "20", "Bens", 0S, "", "B")
        ' Company 2 has a unit code that is not numeric.
        Insere("EMPRESA_DESCRITOR", "2", "2")
        Insere("LOTACAO", "2", "12", "Doze", 0S, "", "")
        Insere("LOTACAO", "2", "A1", "Alfa", 0S, "", "")
        ' User ANA's profile grants unit 11 on branch 1 and unit 20 on branch 2.
        Insere("SIS_USUARIO_PERFIL", "ANA", "P1")
        Insere("SIS_PERFIL_LOTACAO", "P1", "1", 1S, "11")
        Insere("SIS_PERFIL_LOTACAO", "P1", "1", 2S, "20")
    End Sub

    Private Sub Insere(ByVal sTabela As String, ByVal ParamArray aValores() As Object)
        Using oCon As New NpgsqlConnection(Conexao), oCmd As New NpgsqlCommand("", oCon)
            oCon.Open()
            For i As Integer = 0 To aValores.Length - 1
                oCmd.Parameters.AddWithValue(aValores(i))
            Next
            oCmd.CommandText = "INSERT INTO " & sTabela & " VALUES (" & String.Join(",", Enumerable.Range(1, aValores.Length).Select(Function(i) "$" & i)) & ")"
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Sub Executa(ByVal sConexao As String, ByVal ParamArray aSql() As String)
        Using oCon As New NpgsqlConnection(sConexao)
            oCon.Open()
            For Each sSql As String In aSql
                Using oCmd As New NpgsqlCommand(sSql, oCon)
                    oCmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub
End Class
