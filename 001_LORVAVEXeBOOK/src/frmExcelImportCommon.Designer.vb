<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExcelImportCommon
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents rdoUpdateBook As System.Windows.Forms.RadioButton
    Friend WithEvents lblBookName As System.Windows.Forms.Label
    Friend WithEvents btnCalcs As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents DocumentationButton As System.Windows.Forms.Button

    ' The handlers of the .vb part have no Handles clause: they are wired here with AddHandler.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.btnViewFile = New System.Windows.Forms.Button()
        Me.grpAction = New System.Windows.Forms.GroupBox()
        Me.rdoNewBook = New System.Windows.Forms.RadioButton()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.txtTemplate = New System.Windows.Forms.TextBox()
        Me.rdoUpdateBook = New System.Windows.Forms.RadioButton()
        Me.lblBook = New System.Windows.Forms.Label()
        Me.txtBook = New System.Windows.Forms.TextBox()
        Me.chkApplyZap = New System.Windows.Forms.CheckBox()
        Me.grpAdditionalInfo = New System.Windows.Forms.GroupBox()
        Me.lblField1 = New System.Windows.Forms.Label()
        Me.lblField2 = New System.Windows.Forms.Label()
        Me.lblField3 = New System.Windows.Forms.Label()
        Me.lblField4 = New System.Windows.Forms.Label()
        Me.lblField5 = New System.Windows.Forms.Label()
        Me.txtField1 = New System.Windows.Forms.TextBox()
        Me.txtField2 = New System.Windows.Forms.TextBox()
        Me.txtField3 = New System.Windows.Forms.TextBox()
        Me.txtField4 = New System.Windows.Forms.TextBox()
        Me.txtField5 = New System.Windows.Forms.TextBox()
        Me.lblNotice4 = New System.Windows.Forms.Label()
        Me.lblBookName = New System.Windows.Forms.Label()
        Me.txtBookName = New System.Windows.Forms.TextBox()
        Me.lblNotice1 = New System.Windows.Forms.Label()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.DataGrid2 = New System.Windows.Forms.DataGrid()
        Me.btnCalcs = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.DocumentationButton = New System.Windows.Forms.Button()
        Me.grpAction.SuspendLayout()
        Me.grpAdditionalInfo.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFileName, txtFileName, btnViewFile
        '
        Me.lblFileName.Location = New System.Drawing.Point(12, 15)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(150, 20)
        Me.lblFileName.Text = "Archivo Excel 97-2003:"
        Me.txtFileName.Location = New System.Drawing.Point(165, 12)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(580, 20)
        Me.txtFileName.TabIndex = 0
        Me.btnViewFile.Enabled = False
        Me.btnViewFile.Location = New System.Drawing.Point(755, 10)
        Me.btnViewFile.Name = "btnViewFile"
        Me.btnViewFile.Size = New System.Drawing.Size(125, 24)
        Me.btnViewFile.TabIndex = 1
        Me.btnViewFile.Text = "Abrir archivo"
        '
        'grpAction: new book with a common template, or an existing book (with zap)
        '
        Me.grpAction.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdoNewBook, Me.lblTemplate, Me.txtTemplate, Me.rdoUpdateBook, Me.lblBook, Me.txtBook, Me.chkApplyZap})
        Me.grpAction.Location = New System.Drawing.Point(12, 44)
        Me.grpAction.Name = "grpAction"
        Me.grpAction.Size = New System.Drawing.Size(430, 180)
        Me.grpAction.TabIndex = 2
        Me.grpAction.Text = "Accion"
        Me.rdoNewBook.Checked = True
        Me.rdoNewBook.Location = New System.Drawing.Point(12, 20)
        Me.rdoNewBook.Name = "rdoNewBook"
        Me.rdoNewBook.Size = New System.Drawing.Size(400, 20)
        Me.rdoNewBook.TabIndex = 0
        Me.rdoNewBook.Text = "Crear un book nuevo con una plantilla comun"
        Me.lblTemplate.Location = New System.Drawing.Point(30, 47)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(160, 20)
        Me.lblTemplate.Text = "Plantilla Comun a Utilizar:"
        Me.txtTemplate.Location = New System.Drawing.Point(195, 44)
        Me.txtTemplate.Name = "txtTemplate"
        Me.txtTemplate.Size = New System.Drawing.Size(220, 20)
        Me.txtTemplate.TabIndex = 1
        Me.rdoUpdateBook.Location = New System.Drawing.Point(12, 80)
        Me.rdoUpdateBook.Name = "rdoUpdateBook"
        Me.rdoUpdateBook.Size = New System.Drawing.Size(400, 20)
        Me.rdoUpdateBook.TabIndex = 2
        Me.rdoUpdateBook.Text = "Importar a un book existente"
        Me.lblBook.Location = New System.Drawing.Point(30, 107)
        Me.lblBook.Name = "lblBook"
        Me.lblBook.Size = New System.Drawing.Size(160, 20)
        Me.lblBook.Text = "Book:"
        Me.txtBook.Location = New System.Drawing.Point(195, 104)
        Me.txtBook.Name = "txtBook"
        Me.txtBook.Size = New System.Drawing.Size(220, 20)
        Me.txtBook.TabIndex = 3
        Me.chkApplyZap.Location = New System.Drawing.Point(30, 136)
        Me.chkApplyZap.Name = "chkApplyZap"
        Me.chkApplyZap.Size = New System.Drawing.Size(390, 20)
        Me.chkApplyZap.TabIndex = 4
        Me.chkApplyZap.Text = "Borrar los registros del book antes de importar (zap)"
        '
        'grpAdditionalInfo: the prompts of the template; the book name follows their values
        '
        Me.grpAdditionalInfo.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblField1, Me.txtField1, Me.lblField2, Me.txtField2, Me.lblField3, Me.txtField3, Me.lblField4, Me.txtField4, Me.lblField5, Me.txtField5, Me.lblNotice4})
        Me.grpAdditionalInfo.Location = New System.Drawing.Point(452, 44)
        Me.grpAdditionalInfo.Name = "grpAdditionalInfo"
        Me.grpAdditionalInfo.Size = New System.Drawing.Size(428, 180)
        Me.grpAdditionalInfo.TabIndex = 3
        Me.grpAdditionalInfo.Text = "Informacion adicional"
        Dim prompts() As System.Windows.Forms.Label = {Me.lblField1, Me.lblField2, Me.lblField3, Me.lblField4, Me.lblField5}
        Dim boxes() As System.Windows.Forms.TextBox = {Me.txtField1, Me.txtField2, Me.txtField3, Me.txtField4, Me.txtField5}
        For i As Integer = 0 To 4
            prompts(i).Location = New System.Drawing.Point(10, 23 + 26 * i)
            prompts(i).Name = "lblField" & (i + 1)
            prompts(i).Size = New System.Drawing.Size(180, 20)
            boxes(i).Location = New System.Drawing.Point(195, 20 + 26 * i)
            boxes(i).Name = "txtField" & (i + 1)
            boxes(i).Size = New System.Drawing.Size(220, 20)
            boxes(i).TabIndex = i
            AddHandler boxes(i).TextChanged, AddressOf Me.txtFieldX_TextChanged
            AddHandler boxes(i).KeyDown, AddressOf Me.txtField1_KeyDown
            AddHandler boxes(i).DoubleClick, AddressOf Me.txtField1_DoubleClick
            AddHandler boxes(i).GotFocus, AddressOf Me.txtField1_GotFocus
            AddHandler boxes(i).LostFocus, AddressOf Me.txtField1_LostFocus
        Next
        Me.lblNotice4.ForeColor = System.Drawing.Color.Blue
        Me.lblNotice4.Location = New System.Drawing.Point(10, 152)
        Me.lblNotice4.Name = "lblNotice4"
        Me.lblNotice4.Size = New System.Drawing.Size(405, 20)
        '
        'lblBookName, txtBookName, lblNotice1
        '
        Me.lblBookName.Location = New System.Drawing.Point(12, 237)
        Me.lblBookName.Name = "lblBookName"
        Me.lblBookName.Size = New System.Drawing.Size(150, 20)
        Me.lblBookName.Text = "Nombre del Book:"
        Me.txtBookName.Location = New System.Drawing.Point(165, 234)
        Me.txtBookName.Name = "txtBookName"
        Me.txtBookName.ReadOnly = True
        Me.txtBookName.Size = New System.Drawing.Size(277, 20)
        Me.txtBookName.TabIndex = 4
        Me.lblNotice1.ForeColor = System.Drawing.Color.Blue
        Me.lblNotice1.Location = New System.Drawing.Point(452, 237)
        Me.lblNotice1.Name = "lblNotice1"
        Me.lblNotice1.Size = New System.Drawing.Size(428, 20)
        '
        'DataGrid1: the rows of the sheet; DataGrid2: the column definitions
        '
        Me.DataGrid1.CaptionText = "Registros del archivo"
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.Location = New System.Drawing.Point(12, 266)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.Size = New System.Drawing.Size(868, 200)
        Me.DataGrid1.TabIndex = 5
        Me.DataGrid2.AllowSorting = False
        Me.DataGrid2.CaptionText = "Definicion de columnas"
        Me.DataGrid2.DataMember = ""
        Me.DataGrid2.Location = New System.Drawing.Point(12, 476)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.Size = New System.Drawing.Size(600, 200)
        Me.DataGrid2.TabIndex = 6
        '
        'btnCalcs, btnImport, DocumentationButton
        '
        Me.btnCalcs.Location = New System.Drawing.Point(630, 476)
        Me.btnCalcs.Name = "btnCalcs"
        Me.btnCalcs.Size = New System.Drawing.Size(125, 28)
        Me.btnCalcs.TabIndex = 7
        Me.btnCalcs.Text = "Calcular"
        Me.btnImport.Location = New System.Drawing.Point(630, 512)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(125, 28)
        Me.btnImport.TabIndex = 8
        Me.btnImport.Text = "Continuar"
        Me.DocumentationButton.Location = New System.Drawing.Point(630, 648)
        Me.DocumentationButton.Name = "DocumentationButton"
        Me.DocumentationButton.Size = New System.Drawing.Size(125, 28)
        Me.DocumentationButton.TabIndex = 9
        Me.DocumentationButton.Text = "Documentacion"
        '
        'frmExcelImportCommon
        '
        Me.ClientSize = New System.Drawing.Size(892, 688)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblFileName, Me.txtFileName, Me.btnViewFile, Me.grpAction, Me.grpAdditionalInfo, Me.lblBookName, Me.txtBookName, Me.lblNotice1, Me.DataGrid1, Me.DataGrid2, Me.btnCalcs, Me.btnImport, Me.DocumentationButton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmExcelImportCommon"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importacion de Excel con Plantilla Comun"
        AddHandler Me.Load, AddressOf Me.frmExcelImportCommon_Load
        AddHandler Me.txtFileName.TextChanged, AddressOf Me.txtFileName_TextChanged
        AddHandler Me.btnViewFile.Click, AddressOf Me.btnViewFile_Click
        AddHandler Me.rdoNewBook.CheckedChanged, AddressOf Me.rdoUpdateBookX_CheckedChanged
        AddHandler Me.rdoUpdateBook.CheckedChanged, AddressOf Me.rdoUpdateBook_CheckedChanged
        AddHandler Me.rdoNewBook.CheckedChanged, AddressOf Me.rdoNewBook_CheckedChanged
        AddHandler Me.txtTemplate.GotFocus, AddressOf Me.txtTemplate_GotFocus
        AddHandler Me.txtTemplate.LostFocus, AddressOf Me.txtTemplate_LostFocus
        AddHandler Me.txtTemplate.KeyDown, AddressOf Me.txtTemplate_KeyDown
        AddHandler Me.txtTemplate.KeyPress, AddressOf Me.txtTemplate_KeyPress
        AddHandler Me.txtTemplate.DoubleClick, AddressOf Me.txtTemplate_DoubleClick
        AddHandler Me.txtTemplate.TextChanged, AddressOf Me.txtTemplate_TextChanged
        AddHandler Me.txtBook.GotFocus, AddressOf Me.txtBook_GotFocus
        AddHandler Me.txtBook.LostFocus, AddressOf Me.txtBook_LostFocus
        AddHandler Me.txtBook.KeyDown, AddressOf Me.txtBook_KeyDown
        AddHandler Me.txtBook.KeyPress, AddressOf Me.txtBook_KeyPress
        AddHandler Me.txtBook.DoubleClick, AddressOf Me.txtBook_DoubleClick
        AddHandler Me.txtBook.TextChanged, AddressOf Me.txtBook_TextChanged
        ' Calcular reads the file's first sheet into DataGrid1 before btnCalcs_Click calculates its definitions.
        AddHandler Me.btnCalcs.Click, AddressOf Me.loadSheet
        AddHandler Me.btnCalcs.Click, AddressOf Me.btnCalcs_Click
        AddHandler Me.btnImport.Click, AddressOf Me.btnImport_Click
        AddHandler Me.DocumentationButton.Click, AddressOf Me.DocumentationButton_Click
        Me.grpAction.ResumeLayout(False)
        Me.grpAdditionalInfo.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
