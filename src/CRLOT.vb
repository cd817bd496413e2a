' A user control that fills the cbLotacao combo with lotação entries read through oLot and, when
' one is chosen, looks that entry up again to expose its code, name, type, parent node and access
' key through the read-only CR_ properties. Callers first set the connection, database class,
' company and the write-only filter properties, then call CR_Inicializa, which checks them,
' prepares oSql and a fresh oLot, and loads the list through CR_Carrega and fBuscaLotacoes. A
' choice made by the user or through CR_SetLotacao runs cbLotacao_Click, which raises Resposta on
' success or for no real choice, and Erro on failure. The loading loop and the click handler share
' oLot, and the mLoading flag keeps a click from running while the list rows are being read.
Option Strict Off
Option Explicit On

Imports ADODB

<System.Runtime.InteropServices.ProgId("BelviTia77.CRLOT"), VBLibrary.VB6ObjectAttribute("BelviTia77.CRLOT"), System.ComponentModel.ToolboxItem(True)> _
Partial Public Class CRLOT

	Inherits VBLibrary.VB6UserControl

	' Variaveis de estado interno
	Private mLoading As Boolean
	''' <summary>
	''' Set to True once a click gets past the initialization and loading guards; CR_SetLotacao
	''' clears it before changing ListIndex, so it can tell whether the handler already ran.
	''' </summary>
	Private mClicado As Boolean
	''' <summary>
	''' Order passed to MontaSet when the full list is built; the single-entry lookup in
	''' cbLotacao_Click always uses code order.
	''' </summary>
	Private mOrdem As crEnumLOTOrdemSet
	
	''' <summary>
	''' When True, the list starts with a placeholder whose text begins with "&lt;", which
	''' cbLotacao_Click treats as no choice.
	''' </summary>
	Private mIncluiMsgSelecao As Boolean
	Private mSelecaoTipo As crEnumLOTTipoSelecao
	''' <summary>
	''' Forced to 0 in fBuscaLotacoes whenever mUsrNivel is 0; the value 3 requires a nonblank user
	''' id and a nonzero branch.
	''' </summary>
	Private mTipoRestricao As Short
	Private mUsrNivel As Short
	Private mUsrID As String = ""
	
	Private mUserPerfis As String = ""
	
	Private mFormato As String = ""
	''' <summary>
	''' When True, codes shorter than mNroPosicoes are right-padded with zeros before display;
	''' CR_Inicializa switches it off when the company check returns 1.
	''' </summary>
	Private mCodigoEstruturado As Boolean
	Private mNroPosicoes As Short
	
	Private mCodEmpresa As String = ""
	
	Private mNrofilial As Short
	
	' Variaveis com infos da lotacao escolhida
	
	Private mCodLotacao As String = ""
	Private mNomeLotacao As String = ""
	Private mNodoPai As String = ""
	Private mTipoLotacao As Short
	Private mChaveAcesso As String = ""
		
	''' <summary>
	''' Tipo is 1 for the validation failures raised in this class, 0 for runtime errors caught by
	''' the handlers, and oLot.TipoErro when oLot reports the error.
	''' </summary>
	Public Event Erro(ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String, ByVal Tipo As Short)
	''' <summary>
	''' Raised True after a successful lookup, and False for an empty list or the placeholder.
	''' </summary>
	Public Event Resposta As VBLibrary.Events.VB6BooleanEventHandler
				
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_CodEmpresa() As String
		Set(ByVal Cod As String)
			mCodEmpresa = Cod
		End Set
	End Property
	
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_NroFilial() As Short
		Set(ByVal Value As Short)
			mNrofilial = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CR_CodLotacao() As String
		Get
			CR_CodLotacao = mCodLotacao
		End Get
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CR_Denominacao() As String
		Get
			CR_Denominacao = mNomeLotacao
		End Get
	End Property
	
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CR_TipoLotacao() As Short
		Get
			CR_TipoLotacao = mTipoLotacao
		End Get
	End Property
	
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CR_NodoPai() As String
		Get
			CR_NodoPai = mNodoPai
		End Get
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CR_ChaveAcesso() As String
		Get
			CR_ChaveAcesso = mChaveAcesso
		End Get
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_IncluiMsgSelecao() As Boolean
		Set(ByVal Valor As Boolean)
			mIncluiMsgSelecao = Valor
		End Set
	End Property

	''' <summary>
	''' CR_Inicializa stops with error 1002 while this connection is Nothing.
	''' </summary>
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property CR_DBConexao() As Connection
		Set(ByVal oADOConx As Connection)
			goDBConexao = oADOConx
		End Set
		Get
			CR_DBConexao = goDBConexao
		End Get
	End Property
	
	''' <summary>
	''' Width is given in twips; the SizeChanged handler sizes the combo from WidthTwips.
	''' </summary>
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_Comprimento() As Single
		Set(ByVal Length As Single)
			Me.WidthTwips = Length
		End Set
	End Property
	
	''' <summary>
	''' Starts at -1 on initialization, and CR_Inicializa stops with error 1020 until it is set.
	''' </summary>
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_DBClasse() As Short
		Set(ByVal Value As Short)
			giDBClasse = Value
		End Set
	End Property
	
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_Habilita() As Boolean
		Set(ByVal Value As Boolean)
			cbLotacao.Enabled = Value
		End Set
	End Property
	
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_UsrID() As String
		Set(ByVal sUsrID As String)
			' Stored upper-cased before it is handed to oLot.
			mUsrID = UCase(sUsrID)
		End Set
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_UsrNivel() As Short
		Set(ByVal iUsrNivel As Short)
			mUsrNivel = iUsrNivel
		End Set
	End Property
	
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_UsrPerfis() As String
		Set(ByVal sUserPerfis As String)
			mUserPerfis = sUserPerfis
		End Set
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_TipoRestricao() As Short
		Set(ByVal iTipoRestricao As Short)
			mTipoRestricao = iTipoRestricao
		End Set
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_OrdemExibicao() As crEnumLOTOrdemSet
		Set(ByVal OrdemExibicao As crEnumLOTOrdemSet)
			mOrdem = OrdemExibicao
		End Set
	End Property
	
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_SelecaoTipo() As crEnumLOTTipoSelecao
		Set(ByVal TypeSelecao As crEnumLOTTipoSelecao)
			mSelecaoTipo = TypeSelecao
		End Set
	End Property
	
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_Formato() As String
		Set(ByVal sFormato As String)
			mFormato = sFormato
		End Set
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_CodigoEstruturado() As Boolean
		Set(ByVal bCodigoEstruturado As Boolean)
			mCodigoEstruturado = bCodigoEstruturado
		End Set
	End Property

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public WriteOnly Property CR_NroPosicoesCodigo() As Short
		Set(ByVal iNroPosicoes As Short)
			mNroPosicoes = iNroPosicoes
		End Set
	End Property

	''' <summary>
	''' Reloads the list with the current property values and discards the True/False result; it
	''' uses the oLot that CR_Inicializa creates.
	''' </summary>
	Public Sub CR_Carrega()

		fBuscaLotacoes()
		
	End Sub
	
	''' <summary>
	''' Checks connection, database class and company in that order; the first one missing raises
	''' Erro with Tipo 1 and stops before oSql, oLot or the list are touched.
	''' </summary>
	Public Sub CR_Inicializa()
		
		On Error GoTo TrataErro
		
		If goDBConexao Is Nothing Then
			ErroEventDispatcher.Raise(Me, "Erro", 1002, "", "Método: Inicializa", 1)
			Exit Sub
		End If

		If giDBClasse = -1 Then
			ErroEventDispatcher.Raise(Me, "Erro", 1020, "", "Método: Inicializa", 1)
			Exit Sub
		End If
		
		If mCodEmpresa = "" Then
			ErroEventDispatcher.Raise(Me, "Erro", 557, "", "Método: Inicializa", 1)
			Exit Sub
		End If
		
		' oSql gets the database class and an empty schema before oLot is created.
		oSql.CR_DBClasse = giDBClasse
		oSql.CR_DBEsquema = ""
		
		oLot = New oLotacao
		oLot.CodEmpresa = mCodEmpresa
		' When the company fails this check, structured codes and the format are switched off
		' whatever the caller set. A later CR_CodigoEstruturado set before CR_Carrega would turn
		' them back on. The check reads its rows with DoEvents too, so a click meanwhile is left aside.
		mLoading = True
		oLot.VerificaCompatibilidade()
		mLoading = False
		If oLot.Retorno = 1 Then
			' Caso positivo, desabilita codigo estruturado
			mCodigoEstruturado = False
			mFormato = ""
		End If
		
		' Set only after every check passes; until then cbLotacao_Click rejects selections with
		' error 1005.
		gfInicializado = True
		
		CR_Carrega()
		
		Exit Sub
		'Tratamento de erro
TrataErro: 
		ErroEventDispatcher.Raise(Me, "Erro", Err.Number, Err.Description, "Método: Inicializa", 0)
		
	End Sub
	
	
	''' <summary>
	''' Returns True only when the list was filled. The combo is cleared first, so any failure
	''' leaves it empty, and each exit passes through MontaSaida, which clears mLoading so clicks
	''' are not blocked afterwards.
	''' </summary>
	Private Function fBuscaLotacoes() As Boolean
		' DESCRICAO: 	Busca lotacoes compativeis com flags setados
		'				Retornado em combo
		'				Retorna True ou False
		
		Dim sCodLot As String
		
		On Error GoTo TrataErro
		
		sCodLot = ""
		fBuscaLotacoes = False
		cbLotacao.Clear()
		
		' The field itself is overwritten, so a later nonzero user level does not restore the old
		' restriction. Example: level 0 with restriction 3 loads without checking user id or
		' branch.
		If mUsrNivel = 0 Then
			mTipoRestricao = 0
		End If
		If mTipoRestricao = 3 Then
			If Trim(mUsrID) = "" Then
				ErroEventDispatcher.Raise(Me, "Erro", 517, "", "Método: BuscaLotações", 1)
				GoTo MontaSaida
			End If
			
			If mNrofilial = 0 Then
				ErroEventDispatcher.Raise(Me, "Erro", 134, "", "Método: BuscaLotações", 1)
				GoTo MontaSaida
			End If
			
		End If

		' Every filter is copied again on each load because the click lookup changes CodLotacao
		' and TotalSet on the same oLot.
		oLot.CodEmpresa = mCodEmpresa
		oLot.SelecaoTipoLotacao = mSelecaoTipo
		oLot.TipoRestricao = mTipoRestricao
		oLot.UsrID = mUsrID
		oLot.UsrNivel = mUsrNivel
		oLot.NroFilial = mNrofilial
		oLot.TotalSet = True
		oLot.MontaSet(mOrdem)
		
		' Retorno 2 forwards oLot's own error, 1 raises error 723 with the branch number as its
		' description, and 0 means rows are ready to read.
		If oLot.Retorno = 2 Then
			ErroEventDispatcher.Raise(Me, "Erro", oLot.CodErro, oLot.MsgErro, oLot.OndeOcorreu, oLot.TipoErro)
			GoTo MontaSaida
		ElseIf oLot.Retorno = 1 Then
			ErroEventDispatcher.Raise(Me, "Erro", 723, CStr(mNrofilial), "Método: BuscaLotações", 1)
			GoTo MontaSaida
		End If
		
		mLoading = True
		
		If mIncluiMsgSelecao Then
			' The placeholder's value is "0" and its text has no code prefix.
			cbLotacao.Items.Add(New MeuItemData("0", "<Selecione uma Lotação>"))
		End If
		
		' Rows are read until Retorno leaves 0. DoEvents lets pending window messages run between
		' rows; a click among them is left aside by cbLotacao_Click while mLoading is set.
		Do While oLot.Retorno = 0
			sCodLot = fFormataCodigo(oLot.CodLotacao)
			' The item value is the formatted code and its text is code, "-" and name;
			' CR_SetLotacao reads the code back from the text before the first "-".
			cbLotacao.Items.Add(New MeuItemData(sCodLot, sCodLot & "-" & oLot.Denominacao))
			
			oLot.LeProximo()
			VBLibrary.VB6Methods.DoEvents6()
		Loop 
		mLoading = False
		
		' Runs after mLoading is cleared, so if this selection raises Click, the lookup for the
		' first item is not skipped.
		If cbLotacao.ListCount > 0 Then
			cbLotacao.ListIndex = 0
		End If
		
		fBuscaLotacoes = True
		
MontaSaida: 

		mLoading = False
		
		Exit Function
		'Tratamento de erro
TrataErro: 
		' A runtime error is reported with Tipo 0, and execution resumes at MontaSaida so mLoading
		' is cleared and the function returns False.
		ErroEventDispatcher.Raise(Me, "Erro", Err.Number, Err.Description, "Método: BuscaLotações", 0)
		Resume MontaSaida
		
	End Function
	
	''' <summary>
	''' Guards run in order: not initialized, list still loading, empty list, placeholder. Only past
	''' them does the handler set mClicado and query oLot for the chosen code.
	''' </summary>
	Private Sub cbLotacao_Click() Handles cbLotacao.Click
		Dim sCodLotacao As String = ""
		
		On Error GoTo TrataErro
		
		If Not gfInicializado Then
			ErroEventDispatcher.Raise(Me, "Erro", 1005, "", "Seleção", 1)
			Exit Sub
		End If
		
		' While oLot's rows are read (mLoading), a lookup would reset its cursor and cut them short.
		If mLoading Then Exit Sub
		
		mClicado = True
		
		' Le variaveis e seta determinas propriedades
		If cbLotacao.ListCount = 0 Then
			VBLibrary.Events.VB6BooleanEventDispatcher.Raise(Me, "Resposta", False)
			Exit Sub
		End If

		If cbLotacao.ListCount = -1 Then
			VBLibrary.Events.VB6BooleanEventDispatcher.Raise(Me, "Resposta", False)
			Exit Sub
		End If
		
		' Any item whose text starts with "<" counts as no choice; formatted items start with
		' their code.
		If Strings.Left(cbLotacao.Text, 1) = "<" Then
			VBLibrary.Events.VB6BooleanEventDispatcher.Raise(Me, "Resposta", False)
			Exit Sub
		End If
		
		sCodLotacao = ""
		If cbLotacao.Text.Trim <> "" Then
			' Valor holds the formatted code, so with structured codes the lookup and mCodLotacao
			' use the padded form, e.g. "12300" rather than "123".
			sCodLotacao = cbLotacao.SelectedItem.Valor
		End If
		
		oLot.CodEmpresa = mCodEmpresa
		oLot.CodLotacao = sCodLotacao
		oLot.TotalSet = False
		' TotalSet False with only CodLotacao set gives a single-entry lookup; this resets oLot,
		' which is why loading blocks clicks.
		oLot.MontaSet(crEnumLOTOrdemSet.cr0OrdemCodigo)
		
		' Any Retorno other than 0 or 2 raises no event and leaves the stored fields as they were.
		If oLot.Retorno = 0 Then
			mCodLotacao = sCodLotacao
			mNomeLotacao = oLot.Denominacao
			mTipoLotacao = oLot.TipoLotacao
			mNodoPai = oLot.NodoPai
			mChaveAcesso = oLot.ChaveAcesso
			VBLibrary.Events.VB6BooleanEventDispatcher.Raise(Me, "Resposta", True)
		ElseIf oLot.Retorno = 2 Then
			mCodLotacao = ""
			mNomeLotacao = ""
			mTipoLotacao = 0
			mNodoPai = ""
			mChaveAcesso = ""
			ErroEventDispatcher.Raise(Me, "Erro", oLot.CodErro, oLot.MsgErro, oLot.OndeOcorreu, oLot.TipoErro)
		End If
		
		Exit Sub
		'Tratamento de erro
TrataErro: 
		ErroEventDispatcher.Raise(Me, "Erro", Err.Number, Err.Description, "Seleção", 0)
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Pads on the right with "0" up to mNroPosicoes when structured codes are on. Example:
	''' mNroPosicoes 5 turns "123" into "12300", while "123456", an empty code or an unstructured
	''' code come back unchanged.
	''' </summary>
	Private Function fFormataCodigo(ByVal pCodigo As String) As String
		' DESCRICAO: 	Formata o codigo de lotacao
		
		Dim iTamanho As Short
		Dim sFormatado As String
		
		On Error GoTo TrataErro
		
		sFormatado = pCodigo
		
		If mCodigoEstruturado Then
			If pCodigo <> "" Then
				iTamanho = VBLibrary.VB6Methods.Len6(pCodigo)
				
				If iTamanho < mNroPosicoes Then
					sFormatado = pCodigo & VBLibrary.VB6Methods.String6(mNroPosicoes - iTamanho, "0")
				Else
					sFormatado = pCodigo
				End If
			End If
		End If
		
MontaSaida:
		fFormataCodigo = sFormatado
		
		Exit Function
		'Tratamento de erro
TrataErro: 
		' On any error the code is returned unchanged, because sFormatado was set to pCodigo
		' before the first step that can fail.
		Resume MontaSaida
	End Function
	
	''' <summary>
	''' Clears the selection only; errors are ignored, and the stored entry fields keep their
	''' values.
	''' </summary>
	Public Sub CR_ResetLotacao()
		On Error Resume Next
		
		cbLotacao.ListIndex = -1
		
	End Sub
	
	''' <summary>
	''' An empty code selects the first item, which is the placeholder when one is included.
	''' Otherwise the code is compared with each item's text before its first "-", so the caller
	''' must pass the formatted code. When no item matches, nothing changes and no event is raised.
	''' </summary>
	Public Sub CR_SetLotacao(ByVal pCodLotacao As String)
		Dim k1 As Short
		Dim sCodigo As String = ""
		
		On Error Resume Next
		
		If cbLotacao.ListCount = 0 Then
			VBLibrary.Events.VB6BooleanEventDispatcher.Raise(Me, "Resposta", False)
			Exit Sub
		End If
		
		mClicado = False
		
		If pCodLotacao = "" Then
			cbLotacao.ListIndex = 0
			' Setting ListIndex does not raise Click when the index is unchanged, so the handler
			' is called directly unless mClicado shows it already ran; this way the lookup runs
			' once.
			If Not mClicado Then
				cbLotacao_Click()
				mClicado = False
			End If
			
			Exit Sub
		End If
		
		For k1 = 0 To cbLotacao.ListCount - 1
			sCodigo = cbLotacao.Items(k1).ToString().Substring(0, cbLotacao.Items(k1).ToString.IndexOf("-")).Trim()
			If sCodigo = pCodLotacao Then
				cbLotacao.ListIndex = k1
				If Not mClicado Then
					cbLotacao_Click()
					mClicado = False
				End If
				Exit Sub
			End If
		Next k1
		
	End Sub

	''' <summary>
	''' Defaults leave no connection, class -1 and not initialized, so CR_Inicializa fails until the
	''' caller sets them; the default width is 5475 twips.
	''' </summary>
	Protected Overrides Sub UserControl_Initialize_VB6()
		On Error Resume Next
		
		Application.EnableVisualStyles()
		VisualBasic6_Support.EnsureVB6LibraryInitialization()
		
		gfInicializado = False
		goDBConexao = Nothing
		giDBClasse = -1
		
		mIncluiMsgSelecao = False
		
		oSql = New CRSql80.CRSql
		
		WidthTwips = 5475
		
	End Sub
	
	Protected Overrides Sub UserControl_Terminate_VB6()
		On Error Resume Next
		oSql = Nothing
		
	End Sub

	''' <summary>
	''' Releasing resources is routed through the terminate handler, which drops oSql.
	''' </summary>
	Private Sub ClearDisposableFields()
		UserControl_Terminate_VB6()
	End Sub

	''' <summary>
	''' The combo is pinned at the top-left and kept 45 twips narrower than the control; errors
	''' during resizing are ignored.
	''' </summary>
	Private Sub CRLOT_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
		On Error Resume Next
		With cbLotacao
			.Top = 0
			.Left = 0
			.Width = TwipsToScale(WidthTwips - 45)
		End With
	End Sub

#Region " VB6 UserControl "

	''' <summary>
	''' In design mode twips are divided by 15, the twips-per-pixel ratio at 96 dpi, and at run time
	''' the value passes through unchanged. Example: 5475 - 45 = 5430 gives 362 in design mode.
	''' </summary>
	Private Function TwipsToScale(ByVal value As Single) As Single
		Dim scale As Single
		If Me.DesignMode Then
			scale = value / 15
		Else
			scale = value
		End If
		Return scale
	End Function
#End Region

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponents()

	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub InitializeComponents()
		ObjectIsInitializing = True
		InitializeComponent()
		ObjectIsInitializing = False
	End Sub

	''' <summary>
	''' Packs the four Erro arguments into an object array in a fixed order, and Dispatch unpacks
	''' them in that same order; a negative index calls the plain handler, otherwise the array
	''' handler gets the index first.
	''' </summary>
	Public Class ErroEventDispatcher
		Inherits VBLibrary.Events.VB6EventDispatcherBase

		Public Delegate Sub ArrayEventHandler(ByRef index_ As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String, ByVal Tipo As Short)

		Public Sub EventHandler(ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String, ByVal Tipo As Short)
			Dim args_(3) As Object
			args_(0) = CodErro
			args_(1) = Descricao
			args_(2) = OndeOcorreu
			args_(3) = Tipo
			Interceptor.DispatchEvent(args_)
		End Sub

		Public Shared Sub Raise(ByVal sender As VBLibrary.IVB6Component, ByVal eventName As String, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String, ByVal Tipo As Short)
			Dim args_(3) As Object
			args_(0) = CodErro
			args_(1) = Descricao
			args_(2) = OndeOcorreu
			args_(3) = Tipo
			VBLibrary.VB6Utils.DispatchEvent(sender, eventName, args_)
		End Sub

		Public Overrides Sub Dispatch(ByVal handler_ As System.Delegate, ByVal index_ As Short, ByVal ParamArray args_() As Object)

			Dim CodErro As Integer = args_(0)
			Dim Descricao As String = args_(1)
			Dim OndeOcorreu As String = args_(2)
			Dim Tipo As Short = args_(3)

			If index_ < 0 Then
				DirectCast(handler_, ErroEventHandler).Invoke(CodErro, Descricao, OndeOcorreu, Tipo)
			Else
				DirectCast(handler_, ArrayEventHandler).Invoke(index_, CodErro, Descricao, OndeOcorreu, Tipo)
			End If
		End Sub
	End Class
End Class

''' <summary>
''' Combo item pairing a value with display text; ToString returns the text, which the combo shows
''' and CR_SetLotacao parses.
''' </summary>
Public Class MeuItemData
	Public Valor As Object
	Public Descricao As String
	Public Sub New(ByVal NovoValor As Object, ByVal NovaDescricao As String)
		Me.Valor = NovoValor
		Me.Descricao = NovaDescricao
	End Sub

	Public Overrides Function ToString() As String
		Return Me.Descricao
	End Function
End Class
