' CRLOT as a host uses it: its CR_ members, its events Erro and Resposta, and its combo picked
' as a user picks.
Public Class CRLOTTests
    Implements IClassFixture(Of Banco), IDisposable

    Private ReadOnly mCon As New ADODB.Connection
    Private ReadOnly mErros As New List(Of String)
    Private ReadOnly mRespostas As New List(Of Boolean)

    Public Sub New(ByVal oBanco As Banco)
        mCon.Open(oBanco.Conexao)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mCon.Close()
    End Sub

    ' A control as a host sets it up for company 1, before CR_Inicializa.
    Private Function NovoCRLOT() As CRLOT
        Dim oCRLOT As New CRLOT
        AddHandler oCRLOT.Erro, Sub(iCod As Integer, sDescricao As String, sOnde As String, iTipo As Short) mErros.Add(iCod & "/" & iTipo)
        AddHandler oCRLOT.Resposta, Sub(fValor As Boolean) mRespostas.Add(fValor)
        oCRLOT.CR_DBConexao = mCon
        oCRLOT.CR_DBClasse = 0
        oCRLOT.CR_CodEmpresa = "1"
        Return oCRLOT
    End Function

    Private Shared Function Combo(ByVal oCRLOT As CRLOT) As ComboBox
        Return CType(oCRLOT.Controls(0), ComboBox)
    End Function

    Private Shared Function Linhas(ByVal oCRLOT As CRLOT) As String()
        Return Combo(oCRLOT).Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub Inicializa_CarregaAsLotacoesDaEmpresa()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_Inicializa()

        Assert.Empty(mErros)
        Assert.Equal({"10-Financeiro", "11-Contas a Pagar", "20-Bens"}, Linhas(oCRLOT))
        Assert.Equal({True}, mRespostas)
        Assert.Equal("10", oCRLOT.CR_CodLotacao)
    End Sub
End Class
