Namespace cc.Country


    ''' <summary>
    '''      This enum contains all imporant currencys.
    ''' </summary>
    Public Enum Currency
        ''' <summary>
        ''' Values are implicit, from 0; reordering changes every stored number.
        ''' </summary>
        Euro
        Lire
        DM
        ÖS
        UDS
    End Enum
End Namespace
