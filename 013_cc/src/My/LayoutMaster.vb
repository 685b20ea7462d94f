Namespace My
    ''' <summary>
    ''' The LayoutMaster of the application, kept under Application.RegistryPath.
    ''' </summary>
    <HideModuleName()> _
    Public Module MyLayoutMaster

        Private mLayoutMaster As NorlaRix.Control.LayoutMaster

        Public ReadOnly Property LayoutMaster() As NorlaRix.Control.LayoutMaster
            Get
                ' Made anew when the application's registry path has changed since, e.g. once its
                ' Name is set.
                If mLayoutMaster Is Nothing OrElse mLayoutMaster.RegistryPath <> NorlaRix.Application.RegistryPath Then
                    mLayoutMaster = New NorlaRix.Control.LayoutMaster(NorlaRix.Application.RegistryPath)
                End If
                Return mLayoutMaster
            End Get
        End Property

    End Module
End Namespace
