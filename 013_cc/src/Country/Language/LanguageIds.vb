Namespace Country.Language
''' <summary>
''' Language das für Localsierungsangelegenheiten verwendet wird.
''' Es wird die von Microsoft vorgeschlagene Reihenfolge verwendet.
''' Basierend auf DIN ISO 639-1 
''' </summary>
Public Enum LanguageIds
    ''' <summary>
    ''' Empty is value 0, so an unassigned LanguageIds reads as Empty.
    ''' </summary>
    Empty
    German
    Italian
    English
    French
    Spanish
    Portuguese
End Enum

End Namespace
