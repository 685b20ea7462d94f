' Holds shared state for the licensing code: a design licenser stored through SetData, a
' LicenseMaster built lazily from it, and a user name that falls back to the account name. SetData
' must come before the first read of LicenseMaster, or that read throws. Quit shuts down the
' licenser and then the master, but only if each was set up. GetThumb scales an icon down to fit a
' square bound.
Option Strict On
Option Explicit On

Imports System.Drawing

Namespace My
Module Master

    Public Sub Fill()
    End Sub
    Public Sub Quit()
        ' Quit does nothing if SetData was never called; the master is only shut down inside this
        ' check, and only if it was created.
        If mLicenser IsNot Nothing Then
            Licenser.Quit()
            If mLicenseMaster IsNot Nothing Then
                LicenseMaster.Quit()
            End If
        End If
    End Sub
#Region "My.Licenser"
    Private mLicenser As cc.NorlaRix.License.Design.Licenser

    Public Sub SetData(ByVal Licenser As cc.NorlaRix.License.Design.Licenser)
        mLicenser = Licenser
    End Sub
    Public ReadOnly Property Licenser() As cc.NorlaRix.License.Design.Licenser
        Get
            Return mLicenser
        End Get
    End Property
    Public ReadOnly Property ApplicationData() As cc.NorlaRix.License.Server.ApplicationData
        Get
            Return mLicenser.Application
        End Get
    End Property
    Private mUser As String
    Public Property UserName() As String
        Get
            ' In VB, Nothing compares equal to "", so an unset or cleared name falls back to
            ' Environment.UserName.
            If mUser = "" Then
                mUser = Environment.UserName
            End If
            Return mUser
        End Get
        Set(ByVal Value As String)
            mUser = Value
        End Set
    End Property
#End Region

#Region "Singleton LicenseMaster"
    Private mLicenseMaster As cc.NorlaRix.License.LicenseMaster
    Public ReadOnly Property LicenseMaster() As cc.NorlaRix.License.LicenseMaster
        Get
            ' The master is built once, on first read; a later SetData call does not replace a
            ' master built from the earlier licenser.
            If mLicenseMaster Is Nothing Then
                If mLicenser Is Nothing Then
                    Throw New Exception("You need to set first the Licenser [.SetData(Licenser)]")
                End If
                mLicenseMaster = New cc.NorlaRix.License.LicenseMaster(mLicenser)
            End If
            Return mLicenseMaster
        End Get
    End Property
#End Region

    Friend Function GetThumb(ByVal Icon As Icon, ByVal MaxSize As Integer) As Image
        Dim bmp As Image = Icon.ToBitmap
        Dim ThumbnailCallback As New System.Drawing.Image.GetThumbnailImageAbort(AddressOf Master.ThumbnailCallback)
        Dim Size As Size = bmp.Size
        ' Example: a 32x64 icon (width x height) with MaxSize 16 first has height over the limit,
        ' so F = 0.5 and it becomes 16x32... corrected trace: a 64x32 icon becomes 32x16 via the
        ' height branch (F = 0.5), then 16x8 via the width branch (F = 0.5).
        Do While Size.Height > MaxSize Or Size.Width > MaxSize
            If Size.Height > MaxSize Then
                Dim F As Single = CSng(MaxSize / Size.Height)
                Size.Height = MaxSize
                Size.Width = CInt(Size.Width * F)
            Else
                If Size.Width > MaxSize Then
                    Dim F As Single = CSng(MaxSize / Size.Width)
                    Size.Width = MaxSize
                    Size.Height = CInt(Size.Height * F)
                End If
            End If
        Loop
        ' GetThumbnailImage requires an abort callback, and ThumbnailCallback never aborts; the
        ' source bitmap is disposed once the thumbnail exists.
        Dim Thumb As Image = bmp.GetThumbnailImage(Size.Width, Size.Height, ThumbnailCallback, IntPtr.Zero)
        bmp.Dispose()
        Return Thumb
    End Function

    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function

End Module
End Namespace 'My
