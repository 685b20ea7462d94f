Imports System.ComponentModel

Namespace cc.NorlaRix.Control
''' <summary>
''' The caption label of the labelled fields: bold on request, with or without a border.
''' </summary>
Public Class LabelField
    Inherits DevComponents.DotNetBar.LabelX

    Private mIsBold As Boolean
    <Browsable(True), Category("Advanced")> _
    Public Property IsBold() As Boolean
        Get
            Return mIsBold
        End Get
        Set(ByVal value As Boolean)
            mIsBold = value
            Font = New Font(Font, If(value, Font.Style Or FontStyle.Bold, Font.Style And Not FontStyle.Bold))
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsFontBold() As Boolean
        Get
            Return IsBold
        End Get
        Set(ByVal value As Boolean)
            IsBold = value
        End Set
    End Property

    Private mIsLabelBorder As Boolean
    <Browsable(True), Category("Advanced")> _
    Public Property IsLabelBorder() As Boolean
        Get
            Return mIsLabelBorder
        End Get
        Set(ByVal value As Boolean)
            mIsLabelBorder = value
            BorderStyle = If(value, System.Windows.Forms.BorderStyle.FixedSingle, System.Windows.Forms.BorderStyle.None)
        End Set
    End Property
End Class
End Namespace
