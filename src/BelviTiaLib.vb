Imports ADODB
Friend Module BelviTiaLib
    Public oSql As CRSql80.CRSql
    Public gfNoResize As Boolean
    Public gfInicializado As Boolean

    ''' <summary>
    ''' oLotacao translates queries through oSql and runs them on goDBConexao, so both must be set
    ''' first.
    ''' </summary>
    Public goDBConexao As ADODB.Connection
    Public giDBClasse As Short
    Public oLot As oLotacao

    Public M_sCodLotacao As String
End Module
