' Stand-in for DevExpress.XtraBars (RibbonControl, BarStaticItem), written from the calls in
' frmFileVirtualBook.Designer.vb and the base form eBookGeneralRibbonForm.
Namespace DevExpress.XtraBars

    ''' <summary>A status-line text: a ToolStripStatusLabel whose Caption is its Text.</summary>
    Public Class BarStaticItem
        Inherits ToolStripStatusLabel
        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property
    End Class

    Public Class BarItem
        Public Property Id As Integer
    End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize
        Public ReadOnly Property ExpandCollapseItem As New XtraBars.BarItem
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
