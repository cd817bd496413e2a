Imports VBLibrary.VB6Methods

''' <summary>
''' Loads lotação rows for one company. MontaSet opens a forward-only recordset and copies its first
''' row into the fields, and LeProximo then advances one row at a time. Outcomes are reported
''' through Retorno rather than raised errors: 0 means a row was loaded, 1 means no row or end
''' reached, and 2 means failure, with CodErro and MsgErro set, plus OndeOcorreu for runtime errors.
''' </summary>
Friend Class oLotacao
    ''' <summary>
    ''' Replaced by each MontaSet call; LeProximo reads from whatever this holds.
    ''' </summary>
    Private mDset As ADODB.Recordset ' Query executada
    ''' <summary>
    ''' False makes MontaSet fetch the single lotação given by CodEmpresa and CodLotacao; True
    ''' fetches all of the company's lotações, filtered and sorted.
    ''' </summary>
    Private mTotalSet As Boolean ' Informa se o recordset sera total ou por parametro
    Private mCodErro As Integer ' Informa o erro ocorrido
    Private mMsgErro As String = "" ' Informa a mensagem de erro ocorrido
    Private mOndeOcorreu As String = "" ' Se o erro for de trapp/DAO, mostra onde foi originado
    Private mTipoErro As Short ' muito utilizado em dbase porque na vaza de erro eh possivel trabalhar
    Private mRetorno As Short ' indica estado de recordset.
    ''' <summary>
    ''' Only applied when TotalSet is True, compared against crEnumLOTTipoSelecao.
    ''' </summary>
    Private mSelecaoTipoLotacao As Short '0 - Todos, 1 - Analitico, 2 - sintetico
    Private mNrofilial As Short 'colocado pa diferenciar quando chamado de DPObit ou de DPPessoal
    ' os parametros do property set
    Private mCodEmpresa As String = ""
    ''' <summary>
    ''' mCodEmpresa and mCodLotacao are both query inputs and outputs, because sMoveDados overwrites
    ''' them with the loaded row's values.
    ''' </summary>
    Private mCodLotacao As String = ""
    Private mDenominacao As String = ""
    Private mTipoLotacao As Short
    Private mNodoPai As String = ""
    Private mChaveAcesso As String = ""
    ''' <summary>
    ''' Profile restriction applies only when mUsrNivel is nonzero and this value is 3 or more.
    ''' </summary>
    Private mTipoRestricao As Short
    Private mUsrID As String = ""
    Private mUsrNivel As Short

    '+---------------------------------------------------------------------------------------------'
    ' Propriedades escalares de Lotacao
    Public Property CodEmpresa() As String
        Get
            CodEmpresa = mCodEmpresa
        End Get
        Set(ByVal lNewValue As String)
            mCodEmpresa = lNewValue
        End Set
    End Property
    Public Property CodLotacao() As String
        Get
            CodLotacao = mCodLotacao
        End Get
        Set(ByVal lNewValue As String)
            mCodLotacao = lNewValue
        End Set
    End Property
    Public ReadOnly Property Denominacao() As String
        Get
            Denominacao = mDenominacao
        End Get
    End Property
    Public Property TipoLotacao() As Short
        Get
            TipoLotacao = mTipoLotacao
        End Get
        Set(ByVal lNewValue As Short)
            mTipoLotacao = lNewValue
        End Set
    End Property
    Public ReadOnly Property NodoPai() As String
        Get
            NodoPai = mNodoPai
        End Get
    End Property
    Public ReadOnly Property ChaveAcesso() As String
        Get
            ChaveAcesso = mChaveAcesso
        End Get
    End Property
    Public WriteOnly Property UsrID() As String
        Set(ByVal sValue As String)
            mUsrID = sValue
        End Set
    End Property
    Public WriteOnly Property UsrNivel() As Short
        Set(ByVal iValue As Short)
            mUsrNivel = iValue
        End Set
    End Property
    Public WriteOnly Property TipoRestricao() As Short
        Set(ByVal iValue As Short)
            mTipoRestricao = iValue
        End Set
    End Property
    Public WriteOnly Property NroFilial() As Short
        Set(ByVal iValue As Short)
            mNrofilial = iValue
        End Set
    End Property
    Public WriteOnly Property TotalSet() As Boolean
        Set(ByVal iValue As Boolean)
            mTotalSet = iValue
        End Set
    End Property
    Public ReadOnly Property CodErro() As Integer
        Get
            CodErro = mCodErro
        End Get
    End Property
    Public ReadOnly Property MsgErro() As String
        Get
            MsgErro = mMsgErro
        End Get
    End Property
    Public ReadOnly Property OndeOcorreu() As String
        Get
            OndeOcorreu = mOndeOcorreu
        End Get
    End Property
    Public ReadOnly Property TipoErro() As Short
        Get
            TipoErro = mTipoErro
        End Get
    End Property
    Public WriteOnly Property SelecaoTipoLotacao() As Short
        Set(ByVal i As Short)
            mSelecaoTipoLotacao = i
        End Set
    End Property
    Public ReadOnly Property Retorno() As Short
        Get
            Retorno = mRetorno
        End Get
    End Property
    '+---------------------------------------------------------------------------------------------'
    ' Método de inicialização de pessoa
    Public Sub MontaSet(ByVal pOrdem As Short)
        On Error GoTo VBFixesErrorLabel
        Dim lSql As String = ""
        ' Closes any earlier recordset and clears it, so if this call fails before Execute,
        ' LeProximo finds Nothing and returns 1.
        If Not mDset Is Nothing AndAlso mDset.State = ADODB.ObjectStateEnum.adStateOpen Then mDset.Close()
        mDset = Nothing
        If Not mTotalSet Then
            ' EMPRESA_DESCRITOR maps the requested company code (dcrCodEmpresa) to the company
            ' code stored in LOTACAO (dcrCodEmpLotac); pOrdem is ignored on this path.
            lSql = "SELECT * FROM LOTACAO, EMPRESA_DESCRITOR"
            lSql = lSql & " WHERE lotCodEmpresa=dcrCodEmpLotac"
            ' The values are concatenated inside the $[ ] and % markers as given, and CR_Traduz
            ' turns this text into the SQL actually run.
            lSql = lSql & " AND dcrCodEmpresa = $[" & mCodEmpresa & "] AND lotCodLotacao=$[" & mCodLotacao & "]"
        Else
            '01/09/2003 Alterações para melhorar a performance
            If mUsrNivel = 0 Or mTipoRestricao < 3 Then
                ' Unrestricted branch: for example UsrNivel 0 with TipoRestricao 5, or UsrNivel 2
                ' with TipoRestricao 1, lists every lotação of the company.
                lSql = "SELECT L.* "
                lSql = lSql & " FROM LOTACAO L, EMPRESA_DESCRITOR D"
                lSql = lSql & " WHERE L.lotCodEmpresa=D.dcrCodEmpLotac"
                lSql = lSql & " AND D.dcrCodEmpresa = $[" & mCodEmpresa & "]"
            Else
                lSql = "SELECT L.* "
                ' Restricted branch, for example UsrNivel 2 with TipoRestricao 3: keeps only
                ' lotações linked in SIS_PERFIL_LOTACAO, for this NroFilial, to a profile held by
                ' UsrID.
                lSql = lSql & " FROM SIS_PERFIL_LOTACAO PL, LOTACAO L, EMPRESA_DESCRITOR D"
                lSql = lSql & " WHERE PL.CodEmpresa=D.dcrCodEmpresa"
                lSql = lSql & " AND PL.CodLotacao=L.lotCodLotacao"
                lSql = lSql & " AND L.lotCodEmpresa=D.dcrCodEmpLotac"
                lSql = lSql & " AND D.dcrCodEmpresa = $[" & mCodEmpresa & "]"
                lSql = lSql & " AND PL.NroFilial =%" & mNrofilial
                ' carrega só as lotações que
                ' o usuário tem acesso
                lSql = lSql & " AND PL.CodPerfil IN  "
                lSql = lSql & " (SELECT UP.CodPerfil FROM SIS_USUARIO_PERFIL UP"
                lSql = lSql & " WHERE UP.CodUsuario=$[" & mUsrID & "])"

            End If
            ' The AND is valid after either branch's WHERE clause; values other than 1 and 2 leave
            ' the type unfiltered.
            If mSelecaoTipoLotacao = crEnumLOTTipoSelecao.cr1TipoAnalitico Then
                lSql = lSql & " AND L.lotTipoLotacao=%0"
            ElseIf mSelecaoTipoLotacao = crEnumLOTTipoSelecao.cr2TipoSintetico Then
                lSql = lSql & " AND L.lotTipoLotacao=%1"
            End If
            ' pOrdem 0 sorts by code, 1 by name and any other value by access key.
            If pOrdem = crEnumLOTOrdemSet.cr0OrdemCodigo Then
                lSql = lSql & " ORDER BY L.lotCodLotacao"
            ElseIf pOrdem = crEnumLOTOrdemSet.cr1OrdemNome Then
                lSql = lSql & " ORDER BY L.lotDenominacao"
            Else
                lSql = lSql & " ORDER BY L.lotChaveAcesso"
            End If
        End If
        With oSql
            ' On translation failure mDset stays Nothing and the message carries the generated SQL
            ' for diagnosis; OndeOcorreu is not updated here.
            If .CR_Traduz(lSql, False) Then
                mDset = goDBConexao.Execute(.CR_SQLGerado, , ADODB.CursorTypeEnum.adOpenForwardOnly)
            Else
                mCodErro = 1019
                mMsgErro = .CR_MsgErro & vbNewLine & .CR_SQLGerado
                mTipoErro = 0
                mRetorno = 2
                Exit Sub
            End If
        End With
        ' abaixo, se pessoa fica vazia
        If mDset.EOF Then
            mRetorno = 1
            Exit Sub
        End If
        ' Copies the first row; sMoveDados sets Retorno to 0, or to 2 on failure.
        sMoveDados()
        Exit Sub
VBFixesErrorLabel:
        ' Any runtime error, such as a connection or query failure in Execute, ends here with
        ' Retorno 2.
        mMsgErro = Err.Description
        mCodErro = Err.Number
        mOndeOcorreu = "Lotacao: MontaSet"
        mTipoErro = 0
        mRetorno = 2
    End Sub

    '+---------------------------------------------------------------------------------------------'
    ' Procedimento que inicializa os campos das colunas.
    Private Sub sMoveDados()
        On Error GoTo VBFixesErrorLabel
        ' Prefixing "" turns a Null column into an empty string instead of an error.
        mCodEmpresa = "" & mDset.Fields("lotCodEmpresa").Value
        mCodLotacao = "" & mDset.Fields("lotCodLotacao").Value
        mDenominacao = "" & mDset.Fields("lotDenominacao").Value
        ' Concatenates "0" and converts back to Short: 3 gives "03" and then 3, and Null gives "0"
        ' and then 0.
        mTipoLotacao = 0 & mDset.Fields("lotTipoLotacao").Value
        mNodoPai = "" & mDset.Fields("lotNodoPai").Value
        mChaveAcesso = "" & mDset.Fields("lotChaveAcesso").Value
        ' Set only after all six columns copy; an error midway leaves the earlier fields already
        ' overwritten.
        mRetorno = 0
        Exit Sub
VBFixesErrorLabel:
        mMsgErro = Err.Description
        mCodErro = Err.Number
        mOndeOcorreu = "Método: MoveDados"
        mTipoErro = 0
        mRetorno = 2
    End Sub

    '+---------------------------------------------------------------------------------------------'
    Public Sub LeProximo()
        ' Requires MontaSet to have loaded rows first; each call advances one row and reloads the
        ' fields.
        On Error GoTo VBFixesErrorLabel
        'Le o proximo registro do recordset (pode ser da tabela inteira)
        If mDset Is Nothing Then
            ' A missing recordset, whether MontaSet was never called or failed, counts as end of
            ' data.
            mRetorno = 1
            Exit Sub
        End If
        ' ADO raises an error if called when already at EOF, so a call after reaching the end
        ' finishes with Retorno 2.
        mDset.MoveNext()
        If mDset.EOF Then
            mRetorno = 1
            Exit Sub
        End If
        sMoveDados()
        Exit Sub
VBFixesErrorLabel:
        mMsgErro = Err.Description
        mCodErro = Err.Number
        mOndeOcorreu = "Método: LeProximo"
        mTipoErro = 0
        mRetorno = 2
    End Sub
    '+---------------------------------------------------------------------------------------------'
    Public Sub VerificaCompatibilidade()
        ' Checks whether every lotação code of CodEmpresa is numeric, using its own recordset so
        ' mDset and the fields are untouched. Retorno is 0 if all are numeric, 1 at the first
        ' non-numeric code and 2 on failure.
        On Error GoTo VBFixesErrorLabel
        Dim SQL As String
        Dim lSet As ADODB.Recordset
        SQL = "SELECT  lotCodLotacao"
        SQL = SQL & " FROM LOTACAO, EMPRESA_DESCRITOR"
        SQL = SQL & " WHERE lotCodEmpresa=dcrCodEmpLotac"
        SQL = SQL & " AND dcrCodEmpresa=$[" & mCodEmpresa & "]"
        SQL = SQL & " ORDER BY lotCodLotacao"
        With oSql
            If .CR_Traduz(SQL, False) Then
                lSet = goDBConexao.Execute(.CR_SQLGerado, , ADODB.CursorTypeEnum.adOpenForwardOnly)
            Else
                mCodErro = 1019
                mMsgErro = .CR_MsgErro & vbNewLine & .CR_SQLGerado
                mTipoErro = 0
                mRetorno = 2
                GoTo VBFixesExitLabel
            End If
        End With
        ' Starting at 0 makes a company with no lotações count as compatible.
        mRetorno = 0
        Do While Not lSet.EOF
            If Not IsNumeric6(lSet.Fields("lotCodLotacao").Value) Then
                mRetorno = 1
                Exit Do
            Else
                lSet.MoveNext()
                DoEvents6()
            End If
        Loop
        ' Closed only on the normal path; the translation-failure and error paths skip to the
        ' label below.
        lSet.Close()
VBFixesExitLabel:
        ' Every exit route reaches here, including errors via Resume, so the local recordset
        ' reference is released on each path.
        lSet = Nothing
        Exit Sub
VBFixesErrorLabel:
        mMsgErro = Err.Description
        mCodErro = Err.Number
        mOndeOcorreu = "Método: VerificaCompatibilidade"
        mTipoErro = 0
        mRetorno = 2
        Resume VBFixesExitLabel
    End Sub
End Class
