' Wraps a WordEditor control with a per-instance name and caption, forwards its display options,
' and saves whether its horizontal ruler, vertical ruler and status bar are shown in the layout
' store, under keys built from the name. SetDefaults runs only once per instance. It first finds
' the three toggle buttons in the editor's ribbon, then applies either the stored flags or the
' editor's current ones. GetDefaults writes the current flags back to the store, and the
' toggle-button events keep the editor flags in step with user clicks.
Imports TXTextControl.Windows.Forms
Imports TXTextControl
Imports TXTextControl.Windows.Forms.Ribbon
Imports cc.NorlaRix.Data

Namespace Control
	Public Class WordEditorContext
		Public Readonly WordEditor As WordEditor
		''' <summary>
		''' Both back the Name and Text properties. In Visual Basic an unset (Nothing) string
		''' compares equal to String.Empty, so the getters return their defaults until a non-empty
		''' value is assigned.
		''' </summary>
		Dim mName As String, mText As String
		Public PrintJobText As String
		Public Font As Font
		Public IsReadOnly As Boolean
		Private IsSetDone As Boolean
		Private IsDefaultsButtonsDone As Boolean
		Sub New(WordEditor As WordEditor)
			Me.WordEditor = WordEditor
		End Sub
		'Properties
		Public Property Name As String
			Set(value As String)
				mName = value
			End Set
			Get
				If mName = String.Empty Then Return "WordEditor"
				Return mName
			End Get
		End Property
		Public Property Text As String
			Set(value As String)
				mText = value
			End Set
			Get
				If mText = String.Empty Then Return "Word Editor"
				Return mText
			End Get
		End Property
		Public ReadOnly Property Formats As WordEditorFormats
			Get
				Return WordEditor.Formats
			End Get
		End Property
		'---
		Public Property IsShowSaveButton As Boolean
			Get
				Return WordEditor.IsShowSaveButton
			End Get
			Set(value As Boolean)
				WordEditor.IsShowSaveButton = value
			End Set
		End Property
		Public Property IsShowFontSettingButtons As Boolean
			Get
				Return WordEditor.IsShowFontSettingButtons
			End Get
			Set(value As Boolean)
				WordEditor.IsShowFontSettingButtons = value
			End Set
		End Property
		Public Property IsExtendedFontSetting As Boolean
			Get
				Return WordEditor.IsExtendedFontSetting
			End Get
			Set(value As Boolean)
				WordEditor.IsExtendedFontSetting = value
			End Set
		End Property
		Public Property IsCloseAfterSave As Boolean
			Get
				Return WordEditor.IsCloseAfterSave
			End Get
			Set(value As Boolean)
				WordEditor.IsCloseAfterSave = value
			End Set
		End Property
		Public Property ViewMode As ViewMode
			Get
				Return WordEditor.ViewMode
			End Get
			Set(value As ViewMode)
				WordEditor.ViewMode = value
			End Set
		End Property
		Public Sub FitToWindow()
			WordEditor.FitToWindow()
		End Sub
		Public Sub FitToWidth()
			WordEditor.FitToWidth()
		End Sub
		'Layout:
		Friend Function LayoutKeyOf(Id As String) As String
			' Prefixes a setting id with the context name so several editors keep separate
			' settings; with no name set, Id "IsRulerBarH" gives "WordEditor.IsRulerBarH".
			Return Name & "." & Id
		End Function
		'SetDefaults/GetDefaults:
		Public Sub SetDefaults()
			SetDefaults(True)
		End Sub
		Public Sub GetDefaults()
			SetDefaults(False)
		End Sub
		Private Sub SetDefaults(IsSet As Boolean)
			If IsSet Then
				' Repeated calls return here, so the ribbon is not scanned again and toggles the
				' user changed are not overwritten.
				If IsSetDone Then Exit Sub
				IsSetDone = True
				' Must come before the Set* calls below, which do nothing until this has run.
				SetButtons()
				Dim StoredValue As String
				StoredValue = cc.My.LayoutMaster.TextValue(LayoutKeyOf("IsRulerBarH"))
				' An empty stored value means nothing was saved yet, so the editor's current flag
				' is kept; otherwise any non-zero number means visible.
				If StoredValue = String.Empty Then
					SetRulerBarH(WordEditor.IsRulerBarH)
				Else
					SetRulerBarH(Val(StoredValue) <> 0)
				End If
				StoredValue = cc.My.LayoutMaster.TextValue(LayoutKeyOf("IsRulerBarV"))
				If StoredValue = String.Empty Then
					SetRulerBarV(WordEditor.IsRulerBarV)
				Else
					SetRulerBarV(Val(StoredValue) <> 0)
				End If
				StoredValue = cc.My.LayoutMaster.TextValue(LayoutKeyOf("IsStatusBar"))
				If StoredValue = String.Empty Then
					SetStatusBar(WordEditor.IsStatusBar)
				Else
					SetStatusBar(Val(StoredValue) <> 0)
				End If
			Else
				' CInt(True) is -1 in Visual Basic, so a visible bar is stored as "-1". Val reads
				' it back as -1, which is non-zero and restores True; False is stored as "0".
				cc.My.LayoutMaster.TextValue(LayoutKeyOf("IsRulerBarH")) = CStr(CInt(WordEditor.IsRulerBarH))
				cc.My.LayoutMaster.TextValue(LayoutKeyOf("IsRulerBarV")) = CStr(CInt(WordEditor.IsRulerBarV))
				cc.My.LayoutMaster.TextValue(LayoutKeyOf("IsStatusBar")) = CStr(CInt(WordEditor.IsStatusBar))
			End If
		End Sub
		'Lokale Buttons:
		Private Sub SetButtons()
			' Only the toolbars group is searched, matching the item names below.
			For Each oGroup As RibbonGroup In WordEditor.tabView.RibbonGroups
				Select Case oGroup.Name
					Case "TXITEM_ToolbarsGroup"
						For Each oButton As System.Windows.Forms.Control In oGroup.RibbonItems
							Select Case oButton.Name
								Case "TXITEM_HorizontalRuler"
									bRulerBarH = oButton
								Case "TXITEM_VerticalRuler"
									bRulerBarV = oButton
								Case "TXITEM_StatusBar"
									bStatusBar = oButton
							End Select
						Next
					Case "TXITEM_ShowGroup"
				End Select
			Next
			IsDefaultsButtonsDone = True
		End Sub
		Friend WithEvents bRulerBarH As RibbonToggleButton
		Friend WithEvents bRulerBarV As RibbonToggleButton
		Friend WithEvents bStatusBar As RibbonToggleButton
		Private Sub bRulerBarH_CheckedChanged(sender As Object, e As EventArgs) Handles bRulerBarH.CheckedChanged
			WordEditor.IsRulerBarH = bRulerBarH.Checked
		End Sub
		Private Sub bRulerBarV_CheckedChanged(sender As Object, e As EventArgs) Handles bRulerBarV.CheckedChanged
			WordEditor.IsRulerBarV = bRulerBarV.Checked
		End Sub
		Private Sub bStatusBar_CheckedChanged(sender As Object, e As EventArgs) Handles bStatusBar.CheckedChanged
			WordEditor.IsStatusBar = bStatusBar.Checked
		End Sub
		''' <summary>
		''' Applies one value to the ruler control, its ribbon toggle and the editor flag. Setting
		''' Checked can raise CheckedChanged, whose handler writes the same value, so the flag ends
		''' up the same either way.
		''' </summary>
		Friend Sub SetRulerBarH(IsVisible As Boolean)
			If Not IsDefaultsButtonsDone Then Exit Sub
			WordEditor.RulerBarH.Visible = IsVisible
			bRulerBarH.Checked = IsVisible
			WordEditor.IsRulerBarH = IsVisible
		End Sub
		Friend Sub SetRulerBarV(IsVisible As Boolean)
			If Not IsDefaultsButtonsDone Then Exit Sub
			WordEditor.RulerBarV.Visible = IsVisible
			bRulerBarV.Checked = IsVisible
			WordEditor.IsRulerBarV = IsVisible
		End Sub
		Friend Sub SetStatusBar(IsVisible As Boolean)
			If Not IsDefaultsButtonsDone Then Exit Sub
			WordEditor.StatusBar.Visible = IsVisible
			bStatusBar.Checked = IsVisible
			WordEditor.IsStatusBar = IsVisible
		End Sub
	End Class
End Namespace
