' Stand-in for CRSql80, the SQL translator that is not to be had here. It turns the markers of
' the SQL it is given into the SQL sent to the database: $[text] into a string literal, %n into
' the number.
Imports System.Text.RegularExpressions

Namespace CRSql80
    Public Class CRSql
        Public CR_DBClasse As Short
        Public CR_DBEsquema As String = ""
        Public CR_SQLGerado As String = ""
        Public CR_MsgErro As String = ""

        ' Returns False, with CR_MsgErro set, for an unclosed $[ or a % with no number.
        Public Function CR_Traduz(ByVal sSql As String, ByVal fFlag As Boolean) As Boolean
            Dim sErro As String = ""
            CR_SQLGerado = Regex.Replace(sSql, "\$\[([^\]]*)\]|%(-?\d+)|\$\[|%",
                Function(m As Match) As String
                    If m.Groups(1).Success Then Return "'" & m.Groups(1).Value.Replace("'", "''") & "'"
                    If m.Groups(2).Success Then Return m.Groups(2).Value
                    If sErro = "" Then sErro = "Marcador sem tradução na posição " & (m.Index + 1) & ": " & m.Value
                    Return m.Value
                End Function)
            CR_MsgErro = sErro
            Return sErro = ""
        End Function
    End Class
End Namespace
