Imports System.ComponentModel

''' <summary>
''' A Windows form that displays itself while it loads.
''' </summary>
Public Class RP100010
    Inherits System.Windows.Forms.Form
    Private i As Integer = 0

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Showing the form and pumping messages lets it paint before the load continues.
    ''' </summary>
    Private Sub RP100010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Pumping messages on each text change makes the label repaint during long-running work.
    ''' </summary>
    Private Sub lblRegistros_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRegistros.TextChanged
        Application.DoEvents()
    End Sub
End Class
