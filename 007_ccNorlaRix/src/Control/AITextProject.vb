' Keeps a project's AI settings in a data box. Loading reads the profile list from the box's
' "Profile" sub-box, and saving writes the list back and stores the box to file. The profile list
' and the selected profile are both created on first read.
Imports NorlaRix
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.AI
Imports System.ComponentModel

Namespace Control
    Public Class AITextProject
        Private Context As AITextControlContext
        Public Box As Data.DataBox

        Public Sub New(Context As AITextControlContext)
            Me.Context = Context
        End Sub

        ''' <summary>
        ''' Profiles are read before the context loads its chat entries.
        ''' </summary>
        Public Sub Load(File As Data.File)
            Load(File.NewBox("AISettings"))
            Context.LoadChatEntrys()
        End Sub

        Public Sub Load(Box As Data.DataBox)
            Me.Box = Box

            Dim BProfile = Box.Box("Profile")
            AIProfiles.FromBox(BProfile)
        End Sub

        ''' <summary>
        ''' Returns False when no box has been loaded, because the function then ends without a
        ''' Return.
        ''' </summary>
        Public Function Save() As Boolean
            If Box IsNot Nothing Then
                Dim BProfile = Box.Box("Profile")
                AIProfiles.ToBox(BProfile)
                Return Box.SaveToFile
            Else
            End If
        End Function

        Private mSelectedAIProfile As AIProfile
        Public ReadOnly Property HasSelectedAIProfile As Boolean
            Get
                Return mSelectedAIProfile IsNot Nothing
            End Get
        End Property

        Public Property SelectedAIProfile As AIProfile
            Get
                ' With no selection, falls back to the first profile; if the list is empty, an
                ' empty profile is added and saved first, so reading this can write to file.
                If mSelectedAIProfile Is Nothing Then
                    If AIProfiles.Count = 0 Then
                        AIProfiles.AddEmptyItem()
                        Save()
                    End If
                    mSelectedAIProfile = AIProfiles(0)
                End If
                Return mSelectedAIProfile
            End Get
            Set(value As AIProfile)
                mSelectedAIProfile = value
            End Set
        End Property

        Private mAIProfiles As AIProfiles
        Public ReadOnly Property AIProfiles As AIProfiles
            Get
                If mAIProfiles Is Nothing Then
                    mAIProfiles = New AIProfiles(Context)
                End If
                Return mAIProfiles
            End Get
        End Property


    End Class
End Namespace
