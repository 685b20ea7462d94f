Namespace NorlaRix.Text.Texts
''' <summary>
''' Values run 0 to 6 in declared order; Default is 0, so an unassigned TextUsages reads as Default.
''' </summary>
Public Enum TextUsages

    ''' <summary>
    ''' Der Text wird als 'Default'-Wert eingesetzt.
    ''' </summary>
    [Default]

    ''' <summary>
    ''' Der Text wird als Label eingesetzt.
    ''' </summary>
    Label

    ''' <summary>
    ''' Der Text wird als reiner Text verwendet.
    ''' </summary>
    Text

    ''' <summary>
    ''' Der Text wird bei Druckfunktionen verwendet.
    ''' </summary>
    Print

    ''' <summary>
    ''' Generelle Beschreibung.
    ''' </summary>
    Description

    ''' <summary>
    ''' Generelle Botschaft für den Benutzer.
    ''' </summary>
    Message

    ''' <summary>
    ''' Last member, value 6.
    ''' </summary>
    Other
End Enum
End Namespace
