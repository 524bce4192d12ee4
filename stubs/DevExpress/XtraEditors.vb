' Stand-in for DevExpress.XtraEditors (TextEdit, GroupControl, SimpleButton, PanelControl) and
' DevExpress.XtraEditors.Repository.RepositoryItemProgressBar: thin subclasses of the WinForms
' controls, written from the calls in frmFileVirtualBook.Designer.vb and its base form.
Namespace DevExpress.XtraEditors

    Public Class TextEdit
        Inherits TextBox
        Public ReadOnly Property Properties As TextEditProperties
        Public Sub New()
            Properties = New TextEditProperties(Me)
        End Sub
    End Class

    ''' <summary>The editor settings of a TextEdit; MaxLength is the TextBox's own.</summary>
    Public Class TextEditProperties
        Implements ISupportInitialize
        Private ReadOnly owner As TextBox
        Friend Sub New(owner As TextBox)
            Me.owner = owner
        End Sub
        Public Property MaxLength As Integer
            Get
                Return owner.MaxLength
            End Get
            Set(value As Integer)
                owner.MaxLength = value
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property Appearance As ButtonAppearance
        Public Sub New()
            Appearance = New ButtonAppearance(Me)
        End Sub
    End Class

    ''' <summary>Appearance.Font becomes the button's Font once Options.UseFont is True.</summary>
    Public Class ButtonAppearance
        Private ReadOnly owner As Control
        Private fontValue As Font
        Public ReadOnly Property Options As ButtonAppearanceOptions
        Friend Sub New(owner As Control)
            Me.owner = owner
            Options = New ButtonAppearanceOptions(Me)
        End Sub
        Public Property Font As Font
            Get
                Return If(fontValue, owner.Font)
            End Get
            Set(value As Font)
                ' In DevExpress, setting Appearance.Font also turns Options.UseFont on; in this
                ' stub the font is only applied once UseFont is set True, before or after.
                fontValue = value
                Apply()
            End Set
        End Property
        Friend Sub Apply()
            If Options.UseFont AndAlso fontValue IsNot Nothing Then owner.Font = fontValue
        End Sub
    End Class

    Public Class ButtonAppearanceOptions
        Private ReadOnly appearance As ButtonAppearance
        Private useFontValue As Boolean
        Friend Sub New(appearance As ButtonAppearance)
            Me.appearance = appearance
        End Sub
        Public Property UseFont As Boolean
            Get
                Return useFontValue
            End Get
            Set(value As Boolean)
                useFontValue = value
                appearance.Apply()
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Declared by the base form; nothing draws with it.</summary>
    Public Class RepositoryItemProgressBar
        Inherits Component
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
