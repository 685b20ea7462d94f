' Stand-in for DevComponents DotNetBar, written for this code base: the Wizard. A header shows the
' page title and description, a footer holds Back, Next, Finish, Cancel and Help; Back and Next move
' through WizardPages after a cancellable WizardPageChanging.
Namespace DevComponents.DotNetBar

    Public Class WizardCancelPageChangeEventArgs
        Inherits EventArgs
        Public Cancel As Boolean
        Public NewPage As WizardPage
        Public ReadOnly OldPage As WizardPage
        Public ReadOnly PageChangeSource As eWizardPageChangeSource
        Public Sub New(ByVal NewPage As WizardPage, ByVal OldPage As WizardPage, ByVal PageChangeSource As eWizardPageChangeSource)
            Me.NewPage = NewPage
            Me.OldPage = OldPage
            Me.PageChangeSource = PageChangeSource
        End Sub
    End Class

    ''' <summary>A page of a Wizard: a panel with a title and description for the header.
    ''' An exterior page (InteriorPage False) covers the header too.</summary>
    Public Class WizardPage
        Inherits Panel

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property PageTitle As String = ""
        Public Property PageDescription As String = ""
        Public Property InteriorPage As Boolean = True
        Public Property AntiAlias As Boolean
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ElementStyle

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            PaintStyle(e.Graphics, ClientRectangle, Style)
        End Sub
    End Class

    Public Class WizardPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of WizardPage)

        Private ReadOnly Owner As Wizard

        Friend Sub New(ByVal Owner As Wizard)
            Me.Owner = Owner
        End Sub

        Public Sub AddRange(ByVal Pages As WizardPage())
            For Each p As WizardPage In Pages
                Add(p)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WizardPage)
            MyBase.InsertItem(index, item)
            Owner.PageAdded(item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim p As WizardPage = Me(index)
            MyBase.RemoveItem(index)
            Owner.PageRemoved(p)
        End Sub
    End Class

    ''' <summary>A wizard: pages shown one at a time between a header and a footer of buttons.</summary>
    Public Class Wizard
        Inherits UserControl

        Private Const HeaderHeight As Integer = 60
        Private Const FooterHeight As Integer = 46
        Private ReadOnly mPages As WizardPageCollection
        Private mSelected As WizardPage
        Private ReadOnly Header As New Panel()
        Private ReadOnly Footer As New Panel()
        Private WithEvents bBack As New Button()
        Private WithEvents bNext As New Button()
        Private WithEvents bFinish As New Button()
        Private WithEvents bCancel As New Button()
        Private ReadOnly bHelp As New Button()

        Public Event WizardPageChanging(ByVal sender As Object, ByVal e As WizardCancelPageChangeEventArgs)
        Public Event FinishButtonClick As CancelEventHandler
        Public Event CancelButtonClick As CancelEventHandler

        Public Sub New()
            mPages = New WizardPageCollection(Me)
            Header.Height = HeaderHeight
            Footer.Height = FooterHeight
            AddHandler Header.Paint, AddressOf Header_Paint
            AddHandler Footer.Paint, Sub(s, e) PaintStyle(e.Graphics, Footer.ClientRectangle, FooterStyle)
            For Each b As Button In {bBack, bNext, bFinish, bCancel, bHelp}
                b.Size = New Size(80, 24)
                Footer.Controls.Add(b)
            Next
            bBack.Text = "< Back" : bNext.Text = "Next >" : bFinish.Text = "Finish" : bCancel.Text = "Cancel" : bHelp.Text = "Help"
            Controls.Add(Header)
            Controls.Add(Footer)
            ArrangeFooter()
        End Sub

        Public ReadOnly Property WizardPages As WizardPageCollection
            Get
                Return mPages
            End Get
        End Property

        Public ReadOnly Property HeaderStyle As New ElementStyle
        Public ReadOnly Property FooterStyle As New ElementStyle
        Public Property HeaderCaptionFont As Font
        Public Property HeaderDescriptionIndent As Integer = 16
        Public Property HeaderImage As Image
        Public Property LicenseKey As String = ""

        Public Property BackButtonText As String
            Get
                Return bBack.Text
            End Get
            Set(ByVal value As String)
                bBack.Text = value
            End Set
        End Property

        Public Property NextButtonText As String
            Get
                Return bNext.Text
            End Get
            Set(ByVal value As String)
                bNext.Text = value
            End Set
        End Property

        Public Property FinishButtonText As String
            Get
                Return bFinish.Text
            End Get
            Set(ByVal value As String)
                bFinish.Text = value
            End Set
        End Property

        Public Property CancelButtonText As String
            Get
                Return bCancel.Text
            End Get
            Set(ByVal value As String)
                bCancel.Text = value
            End Set
        End Property

        Public Property FinishButtonTabIndex As Integer
            Get
                Return bFinish.TabIndex
            End Get
            Set(ByVal value As Integer)
                bFinish.TabIndex = value
            End Set
        End Property

        Public Property HelpButtonVisible As Boolean
            Get
                Return bHelp.Visible
            End Get
            Set(ByVal value As Boolean)
                bHelp.Visible = value
                ArrangeFooter()
            End Set
        End Property

        Private Sub NavigateNext()
            Dim i As Integer = mPages.IndexOf(mSelected)
            If i + 1 < mPages.Count Then ChangePage(mPages(i + 1), eWizardPageChangeSource.NextButton)
        End Sub

        Private Sub NavigateBack()
            Dim i As Integer = mPages.IndexOf(mSelected)
            If i > 0 Then ChangePage(mPages(i - 1), eWizardPageChangeSource.BackButton)
        End Sub

        ''' <summary>Shows another page after a WizardPageChanging that may cancel or redirect it.</summary>
        Private Sub ChangePage(ByVal NewPage As WizardPage, ByVal Source As eWizardPageChangeSource)
            If NewPage Is mSelected Then Return
            Dim Old As WizardPage = mSelected
            If Old IsNot Nothing Then
                Dim e As New WizardCancelPageChangeEventArgs(NewPage, Old, Source)
                RaiseEvent WizardPageChanging(Me, e)
                If e.Cancel Then Return
                NewPage = e.NewPage
            End If
            mSelected = NewPage
            ShowSelected()
        End Sub

        Friend Sub PageAdded(ByVal Page As WizardPage)
            If Not Controls.Contains(Page) Then Controls.Add(Page)
            If mSelected Is Nothing Then mSelected = Page
            ShowSelected()
        End Sub

        Friend Sub PageRemoved(ByVal Page As WizardPage)
            Controls.Remove(Page)
            If mSelected Is Page Then mSelected = If(mPages.Count > 0, mPages(0), Nothing)
            ShowSelected()
        End Sub

        ''' <summary>Shows the selected page, the header for an interior page, and the buttons that apply.</summary>
        Private Sub ShowSelected()
            Dim Interior As Boolean = mSelected Is Nothing OrElse mSelected.InteriorPage
            Header.Visible = Interior
            For Each p As WizardPage In mPages
                p.Visible = p Is mSelected
            Next
            ArrangePages()
            Dim i As Integer = mPages.IndexOf(mSelected)
            bBack.Enabled = i > 0
            bNext.Enabled = i >= 0 AndAlso i < mPages.Count - 1
            bFinish.Enabled = i = mPages.Count - 1
            Header.Invalidate()
        End Sub

        Private Sub ArrangePages()
            Header.SetBounds(0, 0, ClientSize.Width, HeaderHeight)
            Footer.SetBounds(0, ClientSize.Height - FooterHeight, ClientSize.Width, FooterHeight)
            For Each p As WizardPage In mPages
                If p.InteriorPage Then
                    p.SetBounds(7, HeaderHeight + 12, Math.Max(ClientSize.Width - 14, 0), Math.Max(ClientSize.Height - HeaderHeight - FooterHeight - 18, 0))
                Else
                    p.SetBounds(0, 0, ClientSize.Width, Math.Max(ClientSize.Height - FooterHeight, 0))
                End If
            Next
            If mSelected IsNot Nothing Then mSelected.BringToFront()
        End Sub

        Private Sub ArrangeFooter()
            Dim x As Integer = Footer.Width - 8
            For Each b As Button In {bHelp, bCancel, bFinish, bNext, bBack}
                If Not b.Visible AndAlso b Is bHelp Then Continue For
                x -= b.Width + If(b Is bCancel OrElse b Is bHelp, 8, 2)
                b.Location = New Point(x, (Footer.Height - b.Height) \ 2)
            Next
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            ArrangePages()
            ArrangeFooter()
        End Sub

        Private Sub Header_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            PaintStyle(e.Graphics, Header.ClientRectangle, HeaderStyle)
            If HeaderImage IsNot Nothing Then e.Graphics.DrawImage(HeaderImage, Header.Width - HeaderImage.Width - 4, Math.Max((HeaderHeight - HeaderImage.Height) \ 2, 0))
            If mSelected Is Nothing Then Return
            Dim TextColor As Color = If(HeaderStyle.TextColor.IsEmpty, ForeColor, HeaderStyle.TextColor)
            Dim CaptionFont As Font = If(HeaderCaptionFont, New Font(Font, FontStyle.Bold))
            TextRenderer.DrawText(e.Graphics, mSelected.PageTitle, CaptionFont, New Point(12, 10), TextColor)
            TextRenderer.DrawText(e.Graphics, mSelected.PageDescription, Font,
                New Rectangle(HeaderDescriptionIndent, 12 + CaptionFont.Height, Header.Width - HeaderDescriptionIndent - 8, HeaderHeight - CaptionFont.Height - 12), TextColor, TextFormatFlags.WordBreak)
        End Sub

        Private Sub bBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bBack.Click
            NavigateBack()
        End Sub

        Private Sub bNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bNext.Click
            NavigateNext()
        End Sub

        Private Sub bFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bFinish.Click
            RaiseEvent FinishButtonClick(Me, New CancelEventArgs())
        End Sub

        Private Sub bCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bCancel.Click
            RaiseEvent CancelButtonClick(Me, New CancelEventArgs())
        End Sub

    End Class

End Namespace
