Imports cc.NorlaRix.Data

Namespace NorlaRix.Control
''' <summary>
''' Das Interface das von allen Controls implementiert werden muss.
''' </summary>
''' <remarks>Muss vor jedem Control festgelegt werden</remarks>
Public Interface ILayoutMaster
    ''' <summary>
    ''' Link zu einer Layout Bag
    ''' </summary>
    Property RegistrySettingBag(ByVal Id As String) As Bag

    ''' <summary>
    ''' Pfad zur Registrierung.
    ''' </summary>
    Property RegistryPath() As String
End Interface
End Namespace
