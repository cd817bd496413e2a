' CRLOT as a host uses it: its CR_ members, its events Erro and Resposta, and its combo picked
' as a user picks.
Public Class CRLOTTests
    Implements IClassFixture(Of Banco), IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test opens its own connection here and
    ''' closes it in Dispose, while the Banco fixture is built once for the whole class.
    ''' </summary>
    Private ReadOnly mCon As New ADODB.Connection
    ''' <summary>
    ''' Each Erro is kept as its code and type joined by a slash, e.g. 1002/1, so asserts compare
    ''' plain strings; Resposta values are kept in the order they are raised.
    ''' </summary>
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
        ' Each row as displayed, in code-name form, e.g. 10-Financeiro.
        Return Combo(oCRLOT).Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub Inicializa_CarregaAsLotacoesDaEmpresa()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_Inicializa()

        Assert.Empty(mErros)
        ' Company 1 has units 10, 11 and 20 in the fixture; with no message row, initialising
        ' selects the first row, hence a single True answer and code 10.
        Assert.Equal({"10-Financeiro", "11-Contas a Pagar", "20-Bens"}, Linhas(oCRLOT))
        Assert.Equal({True}, mRespostas)
        Assert.Equal("10", oCRLOT.CR_CodLotacao)
    End Sub

    <Theory>
    <InlineData(1002)>
    <InlineData(1020)>
    <InlineData(557)>
    Public Sub Inicializa_SemPreRequisito_AvisaENaoCarrega(ByVal iErro As Integer)
        Dim oCRLOT As CRLOT = NovoCRLOT()
        ' Each case undoes one prerequisite that NovoCRLOT set, and the matching code must come
        ' with type 1 while the list stays empty and no Resposta is raised.
        Select Case iErro
            Case 1002 : oCRLOT.CR_DBConexao = Nothing
            Case 1020 : oCRLOT.CR_DBClasse = -1
            Case 557 : oCRLOT.CR_CodEmpresa = ""
        End Select
        oCRLOT.CR_Inicializa()

        Assert.Equal({iErro & "/1"}, mErros)
        Assert.Empty(Linhas(oCRLOT))
        Assert.Empty(mRespostas)
    End Sub

    <Fact>
    Public Sub Inicializa_CodigoNaoNumerico_DesligaCodigoEstruturado()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_CodEmpresa = "2"
        oCRLOT.CR_CodigoEstruturado = True
        oCRLOT.CR_NroPosicoesCodigo = 4
        oCRLOT.CR_Inicializa()

        ' Company 2 has code A1, which is not numeric, so structured codes are turned off and the
        ' codes show as stored instead of padded to 4 positions.
        Assert.Equal({"12-Doze", "A1-Alfa"}, Linhas(oCRLOT))

        ' Company 1's codes are numeric; a pick of "A1" while they are checked leaves the codes structured.
        oCRLOT.CR_CodEmpresa = "1"
        oCRLOT.CR_CodigoEstruturado = True
        ' BeginInvoke needs the window handle that CreateControl makes; the posted pick runs only
        ' when messages are pumped, so it lands during CR_Inicializa rather than before it.
        oCRLOT.CreateControl()
        Combo(oCRLOT).BeginInvoke(Sub() Combo(oCRLOT).SelectedIndex = 1)
        oCRLOT.CR_Inicializa()
        ' Padded on the right to 4 positions: 10 becomes 1000, 11 becomes 1100 and 20 becomes
        ' 2000.
        Assert.Equal({"1000-Financeiro", "1100-Contas a Pagar", "2000-Bens"}, Linhas(oCRLOT))
    End Sub

    <Fact>
    Public Sub Carrega_AplicaTipoOrdemMensagemECodigoEstruturado()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_Inicializa()
        oCRLOT.CR_SelecaoTipo = crEnumLOTTipoSelecao.cr2TipoSintetico
        oCRLOT.CR_OrdemExibicao = crEnumLOTOrdemSet.cr1OrdemNome
        oCRLOT.CR_IncluiMsgSelecao = True
        oCRLOT.CR_CodigoEstruturado = True
        oCRLOT.CR_NroPosicoesCodigo = 3
        ' A user's pick that arrives while the rows are read leaves the list whole.
        oCRLOT.CreateControl()
        Combo(oCRLOT).BeginInvoke(Sub() Combo(oCRLOT).SelectedIndex = 1)
        oCRLOT.CR_Carrega()

        ' The synthetic filter keeps the type 1 units 10 and 11, name order puts Contas before
        ' Financeiro, and 3 positions turn 11 into 110 and 10 into 100, all under the message row.
        Assert.Equal({"<Selecione uma Lotação>", "110-Contas a Pagar", "100-Financeiro"}, Linhas(oCRLOT))
        Assert.Equal(0, Combo(oCRLOT).SelectedIndex)
        ' True comes from CR_Inicializa selecting unit 10, and False from the reload, which leaves
        ' the message row at index 0 selected.
        Assert.Equal({True, False}, mRespostas)
    End Sub

    <Theory>
    <InlineData(crEnumLOTTipoSelecao.cr1TipoAnalitico, crEnumLOTOrdemSet.cr0OrdemCodigo, "20-Bens")>
    <InlineData(crEnumLOTTipoSelecao.cr0Todos, crEnumLOTOrdemSet.cr2OrdemChave, "11-Contas a Pagar|20-Bens|10-Financeiro")>
    Public Sub Carrega_FiltraPorTipoEOrdena(ByVal iTipo As crEnumLOTTipoSelecao, ByVal iOrdem As crEnumLOTOrdemSet, ByVal sLinhas As String)
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_SelecaoTipo = iTipo
        oCRLOT.CR_OrdemExibicao = iOrdem
        oCRLOT.CR_Inicializa()

        ' The analytic filter keeps only unit 20, of type 0; key order sorts by ChaveAcesso, which
        ' is A for 11, B for 20 and C for 10.
        Assert.Equal(sLinhas.Split("|"c), Linhas(oCRLOT))
    End Sub

    <Fact>
    Public Sub Carrega_EmpresaSemLotacoes_Erro723()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_CodEmpresa = "9"
        oCRLOT.CR_Inicializa()

        ' Company 9 has no units in the fixture, so loading raises 723 and leaves the list empty.
        Assert.Equal({"723/1"}, mErros)
        Assert.Empty(Linhas(oCRLOT))
    End Sub

    ' Restriction 3 lists the units granted to the user's profiles on the branch; a blank user id
    ' or branch 0 is refused, and user level 0 drops the restriction.
    <Theory>
    <InlineData("ana", 1, 1, "", "11-Contas a Pagar")>
    <InlineData(" ", 1, 1, "517/1", "")>
    <InlineData("ana", 1, 0, "134/1", "")>
    <InlineData("ana", 0, 0, "", "10-Financeiro|11-Contas a Pagar|20-Bens")>
    Public Sub Restricao_PerfisDoUsuarioNaFilial(ByVal sUsrID As String, ByVal iNivel As Short, ByVal iFilial As Short, ByVal sErros As String, ByVal sLinhas As String)
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_TipoRestricao = 3
        oCRLOT.CR_UsrID = sUsrID
        oCRLOT.CR_UsrNivel = iNivel
        oCRLOT.CR_NroFilial = iFilial
        oCRLOT.CR_Inicializa()

        ' Lowercase ana still finds fixture user ANA; branch 1 grants only unit 11, since unit 20
        ' is granted on branch 2; at level 0, branch 0 raises no 134 and all three units show.
        Assert.Equal(sErros, String.Join("|", mErros))
        Assert.Equal(sLinhas, String.Join("|", Linhas(oCRLOT)))
    End Sub

    <Fact>
    Public Sub Escolha_PreencheALotacaoEResponde()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_IncluiMsgSelecao = True
        oCRLOT.CR_Inicializa()
        Combo(oCRLOT).SelectedIndex = 2

        ' False comes from CR_Inicializa, which selects the message row, and True from the pick;
        ' index 2 is unit 11 because the message row sits at 0, ahead of 10.
        Assert.Equal({False, True}, mRespostas)
        Assert.Equal("11", oCRLOT.CR_CodLotacao)
        Assert.Equal("Contas a Pagar", oCRLOT.CR_Denominacao)
        Assert.Equal(1S, oCRLOT.CR_TipoLotacao)
        Assert.Equal("10", oCRLOT.CR_NodoPai)
        Assert.Equal("A", oCRLOT.CR_ChaveAcesso)
    End Sub

    ' A new control resets the state that all controls share, so the first one is no longer
    ' initialised.
    <Fact>
    Public Sub Escolha_AntesDeInicializar_Erro1005()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_Inicializa()
        ' Only building this second control matters: it resets the shared state, so the pick on
        ' the first control raises 1005 and leaves its code at 10.
        Dim oOutro As New CRLOT
        Combo(oCRLOT).SelectedIndex = 1

        Assert.Equal({"1005/1"}, mErros)
        Assert.Equal("10", oCRLOT.CR_CodLotacao)
    End Sub

    <Fact>
    Public Sub SetLotacao_SelecionaPeloCodigoOuAPrimeira()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_Inicializa()
        oCRLOT.CR_SetLotacao("20")
        Assert.Equal(2, Combo(oCRLOT).SelectedIndex)
        Assert.Equal("20", oCRLOT.CR_CodLotacao)

        oCRLOT.CR_SetLotacao("")
        oCRLOT.CR_SetLotacao("")
        Assert.Equal(0, Combo(oCRLOT).SelectedIndex)
        Assert.Equal("10", oCRLOT.CR_CodLotacao)
        ' Each of the four calls answers True, including the second blank code, which leaves the
        ' selection at index 0 unchanged.
        Assert.Equal({True, True, True, True}, mRespostas)
    End Sub

    <Fact>
    Public Sub ResetLotacao_LimpaSoASelecaoVisivel()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_Inicializa()
        oCRLOT.CR_ResetLotacao()

        Assert.Equal(-1, Combo(oCRLOT).SelectedIndex)
        ' Only the combo loses its selection; the values from the earlier selection, such as code
        ' 10, stay, and no error is raised.
        Assert.Equal("10", oCRLOT.CR_CodLotacao)
        Assert.Empty(mErros)
    End Sub

    <Fact>
    Public Sub HabilitaEComprimento_AjustamOCombo()
        Dim oCRLOT As CRLOT = NovoCRLOT()
        oCRLOT.CR_Habilita = False
        oCRLOT.CR_Comprimento = 3000

        Assert.False(Combo(oCRLOT).Enabled)
        ' 3000 twips at 15 to a pixel make the control 200 pixels wide, and the combo inside it is
        ' 3 pixels narrower.
        Assert.Equal(200, oCRLOT.Width)
        Assert.Equal(197, Combo(oCRLOT).Width)
    End Sub
End Class
