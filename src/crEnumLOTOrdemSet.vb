Imports VBLibrary

<VB6ObjectAttribute("BelviTia77.crEnumLOTOrdemSet")> _
Public Enum crEnumLOTOrdemSet
    cr0OrdemCodigo = 0
    cr1OrdemNome = 1
    ''' <summary>
    ''' MontaSet sorts by access key for this and for any other value.
    ''' </summary>
    cr2OrdemChave = 2
End Enum
