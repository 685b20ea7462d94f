Imports System.Collections.Generic
Imports System.Drawing
Namespace NorlaRix.Graphic

Public Class Images
  Inherits List(Of image)
  Implements IDisposable

#Region "IDisposable Support"
  Private disposedValue As Boolean ' So können Sie redundante Aufrufe erkennen.

  ' IDisposable
  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        ' Only removes the images from the list and does not dispose them, so their owner must.
        Me.Clear()
      End If
    End If
    Me.disposedValue = True
  End Sub

	Public Overloads Sub Dispose() Implements IDisposable.Dispose
    ' Den Code zum Bereinigen nicht ändern. Fügen Sie oben in Dispose(Boolean disposing) Bereinigungscode ein.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
End namespace
