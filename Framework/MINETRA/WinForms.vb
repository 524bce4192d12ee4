Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.WinForms

    ''' <summary>
    ''' The base of the ribbon screens: the ribbon on top, the screen's own controls in ClientPanel and a
    ''' status line with the form's name (FormNameBarStaticItem) and the program's messages.
    ''' </summary>
    Public Class eBookGeneralRibbonForm
        Inherits Form

        Protected Friend RibbonControl As New DevExpress.XtraBars.Ribbon.RibbonControl With {.Dock = DockStyle.Top, .Height = 49}
        Protected Friend ClientPanel As New DevExpress.XtraEditors.PanelControl With {.Dock = DockStyle.Fill}
        Protected Friend GeneralSmallImageCollection As New DevExpress.Utils.ImageCollection
        Protected Friend RepositoryItemProgressBar1 As New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
        Protected Friend FormNameBarStaticItem As New DevExpress.XtraBars.BarStaticItem
        ''' <summary>
        ''' Spring makes the message label take all the width the status line has left, with the
        ''' text aligned left.
        ''' </summary>
        Private ReadOnly messageItem As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}

        ''' <summary>
        ''' Docked controls are laid out from the last one added. The status strip and the ribbon
        ''' therefore claim their edges first. ClientPanel, added first, then fills only the space
        ''' that remains.
        ''' </summary>
        Public Sub New()
            Dim status As New StatusStrip
            status.Items.AddRange(New ToolStripItem() {FormNameBarStaticItem, messageItem})
            Controls.Add(ClientPanel)
            Controls.Add(RibbonControl)
            Controls.Add(status)
        End Sub

        ''' <summary>Shows the text in the status line ("" clears it).</summary>
        Public Sub SetProgramMessage(ByVal text As String)
            ' The text stays until the next call replaces it.
            messageItem.Text = text
        End Sub
    End Class

End Namespace

Namespace MINETRA.WinForms.eBook.Forms

    ''' <summary>
    ''' Shows a template just created and the fields of its virtual book (the columns saved for the book
    ''' of that template in dbCONF_FILEVIRTUAL_COL).
    ''' </summary>
    Public Class xEBC100013
        Inherits Form
        ''' <summary>
        ''' Set this before the form is shown, because OnLoad reads it only once to build the title.
        ''' </summary>
        Public esVirtual As Boolean
        Private ReadOnly templateId As Integer
        Private ReadOnly lblTemplate As New Label With {.Name = "lblTemplate", .Dock = DockStyle.Top, .Height = 28, .Font = New Font(DefaultFont, FontStyle.Bold)}
        Private ReadOnly grdCampos As New DataGridView With {.Name = "grdCampos", .Dock = DockStyle.Fill, .ReadOnly = True,
            .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

        Public Sub New(ByVal templateId As Integer)
            Me.templateId = templateId
            Name = "xEBC100013"
            Size = New Size(560, 360)
            StartPosition = FormStartPosition.CenterParent
            ' When the form is shown as a dialog, the button's DialogResult closes it with OK.
            ' AcceptButton lets Enter do the same.
            Dim btnAceptar As New Button With {.Name = "btnAceptar", .Text = "Aceptar", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Controls.AddRange(New Control() {grdCampos, lblTemplate, btnAceptar})
            AcceptButton = btnAceptar
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' For template 12 with esVirtual set, the title is "Plantilla 12 (Book Virtual)".
            Text = "Plantilla " & templateId & If(esVirtual, " (Book Virtual)", "")
            ' Convert.ToString turns a missing template (Nothing or DBNull) into "", so the label
            ' then shows only "Plantilla: ".
            lblTemplate.Text = "Plantilla: " & Convert.ToString(Db.Scalar("select DESC_DOC from dbCONF_DOC where ID_DOC = @p0", templateId))
            ' Only included columns ('I') are listed. They are matched through dbCONF_BLOQ by
            ' CVE_DOC, so every book built on this template adds its columns.
            grdCampos.DataSource = Db.Query("select C.COL_NUM as Columna, C.COLUMN_NAME as Campo, C.COLUMN_TYPE as Tipo, C.KEY_COL as Llave " &
                "from dbCONF_FILEVIRTUAL_COL C join dbCONF_BLOQ B on B.CVE_BLOQ = C.CVE_BLOQ " &
                "where B.CVE_DOC = @p0 and C.INCLUDE_COL = 'I' order by C.COL_NUM", templateId)
        End Sub
    End Class

    ''' <summary>
    ''' Picks a help definition (dbTAB_EST); CurrentHelp is selected first, SelectedHelp holds the choice.
    ''' </summary>
    Public Class xEBC140012
        Inherits Form

        Public Class HelpItem
            Public Id As Integer
            Public Description As String
        End Class

        ''' <summary>
        ''' Set CurrentHelp before showing the form. A value of 0 or less keeps the list's default
        ''' selection.
        ''' </summary>
        Public CurrentHelp As Integer
        Public SelectedHelp As HelpItem
        Private ReadOnly lstAyudas As New ListBox With {.Name = "lstAyudas", .Dock = DockStyle.Fill}

        Public Sub New()
            Name = "xEBC140012"
            Text = "Ayudas"
            Size = New Size(360, 320)
            StartPosition = FormStartPosition.CenterParent
            ' This button sets no DialogResult, so the form closes only through Accept, once an
            ' item is chosen.
            Dim btnAceptar As New Button With {.Name = "btnAceptar", .Text = "Aceptar", .Dock = DockStyle.Bottom}
            Controls.AddRange(New Control() {lstAyudas, btnAceptar})
            AddHandler btnAceptar.Click, AddressOf Accept
            AddHandler lstAyudas.DoubleClick, AddressOf Accept
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            lstAyudas.DisplayMember = "DESCRIPCION"
            lstAyudas.ValueMember = "ID_AYUDA"
            lstAyudas.DataSource = Db.Query("select ID_AYUDA, DESCRIPCION from dbTAB_EST order by DESCRIPCION")
            ' SelectedValue is set after the DataSource is bound, because the ID_AYUDA lookup
            ' needs the bound rows.
            If CurrentHelp > 0 Then lstAyudas.SelectedValue = CurrentHelp
        End Sub

        ''' <summary>
        ''' Accept handles both the button and a double-click. With nothing selected it returns, and
        ''' the form stays open with SelectedHelp unchanged.
        ''' </summary>
        Private Sub Accept(ByVal sender As Object, ByVal e As EventArgs)
            If lstAyudas.SelectedItem Is Nothing Then Return
            Dim row As DataRowView = lstAyudas.SelectedItem
            ' The list is bound to a DataTable, so each item is a DataRowView. Setting
            ' DialogResult closes the modal form with OK.
            SelectedHelp = New HelpItem With {.Id = row("ID_AYUDA"), .Description = row("DESCRIPCION").ToString.Trim}
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
