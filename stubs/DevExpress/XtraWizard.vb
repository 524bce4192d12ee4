' Stand-in for DevExpress.XtraWizard (WizardControl and its pages), written from the calls in
' frmFileVirtualBook: one page shown at a time, Back/Next/Cancel buttons, PageValidating on leave.
Namespace DevExpress.XtraWizard

    Public Enum Direction
        Forward
        Backward
    End Enum

    Public Class WizardPageValidatingEventArgs
        Inherits EventArgs
        Public ReadOnly Property Direction As Direction
        ''' <summary>False keeps the wizard on the page being left.</summary>
        Public Property Valid As Boolean = True
        Public Sub New(direction As Direction)
            Me.Direction = direction
        End Sub
    End Class

    Public Class BaseWizardPage
        Inherits Panel
        Public Event PageValidating(sender As Object, e As WizardPageValidatingEventArgs)

        ''' <summary>
        ''' Set False to leave the page out of the wizard. Control.Visible of a page that is not
        ''' shown reads False, so the wizard keeps this flag apart from it.
        ''' </summary>
        Friend Hidden As Boolean
        Public Shadows Property Visible As Boolean
            Get
                Return Not Hidden
            End Get
            Set(value As Boolean)
                Hidden = Not value
            End Set
        End Property

        Friend Overridable ReadOnly Property Description As String
            Get
                Return ""
            End Get
        End Property

        Friend Sub RaisePageValidating(e As WizardPageValidatingEventArgs)
            RaiseEvent PageValidating(Me, e)
        End Sub
    End Class

    Public Class WizardPage
        Inherits BaseWizardPage
        Public Property DescriptionText As String = ""
        Friend Overrides ReadOnly Property Description As String
            Get
                Return DescriptionText
            End Get
        End Property
    End Class

    Public Class WelcomeWizardPage
        Inherits BaseWizardPage
        Private ReadOnly intro As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12)}
        Private ReadOnly proceed As New Label With {.Dock = DockStyle.Bottom, .Height = 30, .Padding = New Padding(12, 0, 12, 0)}
        Public Sub New()
            Controls.Add(intro)
            Controls.Add(proceed)
        End Sub
        Public Property IntroductionText As String
            Get
                Return intro.Text
            End Get
            Set(value As String)
                intro.Text = value
            End Set
        End Property
        Public Property ProceedText As String
            Get
                Return proceed.Text
            End Get
            Set(value As String)
                proceed.Text = value
            End Set
        End Property
    End Class

    Public Class CompletionWizardPage
        Inherits BaseWizardPage
    End Class

    ''' <summary>
    ''' Hosts the pages of Pages one at a time under a header (page Text and description) and
    ''' above the buttons BackButton, NextButton and CancelButton.
    ''' </summary>
    Public Class WizardControl
        Inherits Panel
        Implements ISupportInitialize

        Public ReadOnly Property Pages As New List(Of BaseWizardPage)
        Private ReadOnly header As New Panel With {.Dock = DockStyle.Top, .Height = 56, .BackColor = Color.White}
        Private ReadOnly title As New Label With {.Dock = DockStyle.Top, .Height = 24, .Font = New Font(Control.DefaultFont, FontStyle.Bold)}
        Private ReadOnly description As New Label With {.Dock = DockStyle.Fill}
        Private ReadOnly buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Private ReadOnly backBtn As New Button With {.Name = "BackButton", .Text = "< Atrás", .Width = 90}
        Private ReadOnly nextBtn As New Button With {.Name = "NextButton", .Width = 90}
        Private ReadOnly cancelBtn As New Button With {.Name = "CancelButton", .Text = "Cancelar", .Width = 90}
        Private current As Integer = -1

        Public Sub New()
            header.Controls.Add(description)
            header.Controls.Add(title)
            buttons.Controls.AddRange(New Control() {cancelBtn, nextBtn, backBtn})
            Controls.Add(header)
            Controls.Add(buttons)
            AddHandler backBtn.Click, Sub() StepTo(Direction.Backward)
            AddHandler nextBtn.Click, Sub() StepTo(Direction.Forward)
            AddHandler cancelBtn.Click, Sub() FindForm()?.Close()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            For Each p In Pages
                If p.Parent IsNot Me Then Controls.Add(p)
                DirectCast(p, Control).Visible = False
            Next
            ShowPage(NextShown(-1, 1))
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim area = Rectangle.FromLTRB(0, header.Bottom, ClientSize.Width, buttons.Top)
            For Each p In Pages
                p.Bounds = area
            Next
        End Sub

        ''' <summary>The index of the next page in that step's direction that is not hidden, or -1.</summary>
        Private Function NextShown(from As Integer, stepBy As Integer) As Integer
            Dim i = from + stepBy
            While i >= 0 AndAlso i < Pages.Count
                If Not Pages(i).Hidden Then Return i
                i += stepBy
            End While
            Return -1
        End Function

        Private Sub ShowPage(index As Integer)
            If index < 0 Then Return
            If current >= 0 Then DirectCast(Pages(current), Control).Visible = False
            current = index
            Dim page = Pages(index)
            title.Text = page.Text
            description.Text = page.Description
            DirectCast(page, Control).Visible = True
            page.BringToFront()
            backBtn.Enabled = NextShown(index, -1) >= 0
            nextBtn.Text = If(NextShown(index, 1) >= 0, "Siguiente >", "Finalizar")
        End Sub

        ''' <summary>
        ''' Raises PageValidating on the page being left; a handler may reject the move or dispose
        ''' the form. Next on the last page closes the form.
        ''' </summary>
        Private Sub StepTo(way As Direction)
            If current < 0 Then Return
            Dim e As New WizardPageValidatingEventArgs(way)
            Pages(current).RaisePageValidating(e)
            If IsDisposed OrElse Not e.Valid Then Return
            Dim target = NextShown(current, If(way = Direction.Forward, 1, -1))
            If target >= 0 Then
                ShowPage(target)
            ElseIf way = Direction.Forward Then
                FindForm()?.Close()
            End If
        End Sub
    End Class

End Namespace
