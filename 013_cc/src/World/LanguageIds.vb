' Enumerates supported language identifiers; Empty is first, so it is the zero default.
Namespace World
    Public Enum LanguageIds
        Empty
        German
        Italian
        English
        French
        Spanish
        Portuguese
    End Enum
End Namespace
