' Lazy front door for an assembly's texts: it resolves the assembly name, creates a TextProvider
' reading the component file, and returns the language node for a component. HasTexts can switch
' lookups off, in which case the indexer returns Nothing.
Option Compare Text

Namespace NorlaRix.Text.Texts
Public Class TextConsumer

    Public DefaultLanguage As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal AssemblyName As String)
        mAssemblyName = AssemblyName
    End Sub

    Private mAssemblyName As String

    Public Property AssemblyName() As String
        Get
            ' GetCallingAssembly names the assembly whose code called this getter, so the default
            ' depends on who reads it first; later reads keep that value.
            If mAssemblyName = Nothing Then
                mAssemblyName = System.Reflection.Assembly.GetCallingAssembly.GetName.Name
            End If
            Return mAssemblyName
        End Get
        Set(ByVal Value As String)
            mAssemblyName = Value
        End Set
    End Property

    Private HasNoTexts As Boolean
    ''' <summary>
    ''' Defaults to true because the backing field starts false.
    ''' </summary>
    Public Property HasTexts() As Boolean
        Get
            Return Not HasNoTexts
        End Get
        Set(ByVal Value As Boolean)
            HasNoTexts = Not Value
        End Set
    End Property

    Private mProvider As TextProvider
    Public Property Provider() As TextProvider
        Get
            If mProvider Is Nothing Then
                If mAssemblyName = Nothing Then
                    mAssemblyName = System.Reflection.Assembly.GetCallingAssembly.GetName.Name
                End If
                ' DefaultLanguage is read only here. Changing the field after the provider exists
                ' has no effect on it; left empty, the file's default language stays.
                mProvider = If(DefaultLanguage > "", New TextProvider(mAssemblyName, True, DefaultLanguage), New TextProvider(mAssemblyName, True))
                mProvider.AccessComponentFile = True
            End If
            Return mProvider
        End Get
        Set(ByVal Value As TextProvider)
            mProvider = Value
        End Set
    End Property

    Default Public ReadOnly Property Language(ByVal ComponentId As String) As Languages
        Get
            If HasTexts Then
                If mAssemblyName = Nothing Then
                    mAssemblyName = System.Reflection.Assembly.GetCallingAssembly.GetName.Name
                End If
                ' Walks assembly, then component, then the language whose id is the application's
                ' LanguageISO; an empty component id selects the language directly under the
                ' assembly.
                Return Provider.Language(mAssemblyName, ComponentId, cc.NorlaRix.Application.LanguageISO)
            Else
                Return Nothing
            End If
        End Get
    End Property

End Class
End Namespace
