' Declares the settings contract for uploading an application update: the application id, update
' master, source directories and filter index, target sub-path, four read-only file collections,
' and loading and saving through a DataBox.
Imports cc.NorlaRix.Remoting
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Data.Files

Namespace cc.NorlaRix.Remoting.Update

    Public Interface IUploadSettings
        Property ApplicationId As String
        Property Master() As UpdateMaster
        Property DefaultDir As Dir
        Property FilterIndex As Integer
        Property BinaryDir As Dir
        Property TargetSubDirectoryPath As String
        ReadOnly Property AppFiles As Data.Files
        ReadOnly Property DCFiles As Data.Files
        ReadOnly Property DesignFiles As Data.Files
        ReadOnly Property DCDesignFiles As Data.Files

        Sub FromBox(ByVal Box As DataBox)
        Function ToBox() As DataBox
    End Interface
End Namespace
