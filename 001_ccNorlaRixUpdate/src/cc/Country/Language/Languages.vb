Namespace cc.Country.Language

    ''' <summary>
    '''      This enum contains the supported languages.
    ''' </summary>
    Public Enum Languages
        ''' <summary>
        ''' Emty is 0, so an unassigned Languages value equals it.
        ''' </summary>
        Emty
        German
        Italian
        English

    End Enum
End Namespace
