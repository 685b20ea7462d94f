Namespace NorlaRix
''' <summary>
''' Das Interface das von allen Master hinzugefügt werden muss.
''' </summary>
Public Interface IMaster

    ''' <summary>
    ''' Zurücken Referenz zur auslösende Applikation :-)
    ''' </summary>
    ReadOnly Property Application() As Application
End Interface
End Namespace
