' The example host: a form holding CRLOT on the database that CYBEVEX_DB names, for the company
' given on the command line (else the sample company 1). Every Erro and Resposta goes to the console.
Public Class Exemplo
    Inherits Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach oCRLOT_Erro and oCRLOT_Resposta to
    ''' the control's events.
    ''' </summary>
    Private WithEvents oCRLOT As New CRLOT
    Private ReadOnly mCodEmpresa As String

    Public Sub New(ByVal sCodEmpresa As String)
        mCodEmpresa = sCodEmpresa
        Text = "CybeVex - CRLOT"
        ClientSize = New Size(400, 40)
        oCRLOT.Location = New Point(8, 8)
        Controls.Add(oCRLOT)
    End Sub

    Private Sub Exemplo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim oCon As New ADODB.Connection
        ' CYBEVEX_DB is used when that variable is set; when it is unset the call returns Nothing
        ' and the loopback default takes its place.
        oCon.Open(If(Environment.GetEnvironmentVariable("CYBEVEX_DB"), "Host=127.0.0.1;Username=cybevex;Password=cybevex;Database=cybevex"))
        oCRLOT.CR_DBConexao = oCon
        oCRLOT.CR_DBClasse = 0
        oCRLOT.CR_CodEmpresa = mCodEmpresa
        oCRLOT.CR_IncluiMsgSelecao = True
        ' All the CR_ settings above must be set before CR_Inicializa, which raises Erro instead
        ' of loading when the connection, class or company is missing.
        oCRLOT.CR_Inicializa()
    End Sub

    Private Sub oCRLOT_Erro(ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String, ByVal Tipo As Short) Handles oCRLOT.Erro
        Console.WriteLine("Erro " & CodErro & ": " & Descricao & " (" & OndeOcorreu & ")")
    End Sub

    Private Sub oCRLOT_Resposta(ByVal Value As Boolean) Handles oCRLOT.Resposta
        Console.WriteLine("Resposta " & Value)
        If Value Then
            ' These members are printed only on a True answer, which comes once a unit is
            ' selected.
            Console.WriteLine("  CodLotacao=" & oCRLOT.CR_CodLotacao & " Denominacao=" & oCRLOT.CR_Denominacao & " TipoLotacao=" & oCRLOT.CR_TipoLotacao & " NodoPai=" & oCRLOT.CR_NodoPai & " ChaveAcesso=" & oCRLOT.CR_ChaveAcesso)
        End If
    End Sub

    <STAThread>
    Public Shared Sub Main(ByVal args() As String)
        Application.Run(New Exemplo(If(args.Length > 0, args(0), "1")))
    End Sub
End Class
