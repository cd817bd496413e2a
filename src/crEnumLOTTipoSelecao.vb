Imports VBLibrary

<VB6ObjectAttribute("BelviTia77.crEnumLOTTipoSelecao")> _
Public Enum crEnumLOTTipoSelecao
    ''' <summary>
    ''' Adds no type filter in MontaSet; 1 keeps lotTipoLotacao 0 and 2 keeps 1.
    ''' </summary>
    cr0Todos = 0
    cr1TipoAnalitico = 1
    cr2TipoSintetico = 2
End Enum
