<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileVirtualBook
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents Paso1WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents Paso2WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents Paso3WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents Paso4WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents GroupBox15 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtTemplate As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents GroupBox17 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnViewFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtFileName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox5 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lstSheet As System.Windows.Forms.ListBox
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupBox9 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents GroupBox8 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGrid
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupBox16 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupBox20 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtHelp5 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtPrompt5 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox19 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtHelp4 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtPrompt4 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GroupBox18 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtHelp3 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtPrompt3 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox12 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtHelp2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtPrompt2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents grpOrder1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtHelp1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtPrompt1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnCopy As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtSourceCommon As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileVirtualBook))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage
        Me.Paso1WizardPage = New DevExpress.XtraWizard.WizardPage
        Me.GroupBox15 = New DevExpress.XtraEditors.GroupControl
        Me.txtTemplate = New DevExpress.XtraEditors.TextEdit
        Me.lblTemplate = New System.Windows.Forms.Label
        Me.GroupBox17 = New DevExpress.XtraEditors.GroupControl
        Me.btnViewFile = New DevExpress.XtraEditors.SimpleButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtFileName = New DevExpress.XtraEditors.TextEdit
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage
        Me.Paso2WizardPage = New DevExpress.XtraWizard.WizardPage
        Me.GroupBox5 = New DevExpress.XtraEditors.GroupControl
        Me.lstSheet = New System.Windows.Forms.ListBox
        Me.Paso3WizardPage = New DevExpress.XtraWizard.WizardPage
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.GroupBox9 = New DevExpress.XtraEditors.GroupControl
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.GroupBox8 = New DevExpress.XtraEditors.GroupControl
        Me.DataGrid2 = New System.Windows.Forms.DataGrid
        Me.Paso4WizardPage = New DevExpress.XtraWizard.WizardPage
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl
        Me.GroupBox16 = New DevExpress.XtraEditors.GroupControl
        Me.btnCopy = New DevExpress.XtraEditors.SimpleButton
        Me.txtSourceCommon = New DevExpress.XtraEditors.TextEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox20 = New DevExpress.XtraEditors.GroupControl
        Me.txtHelp5 = New DevExpress.XtraEditors.TextEdit
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtPrompt5 = New DevExpress.XtraEditors.TextEdit
        Me.Label21 = New System.Windows.Forms.Label
        Me.GroupBox19 = New DevExpress.XtraEditors.GroupControl
        Me.txtHelp4 = New DevExpress.XtraEditors.TextEdit
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtPrompt4 = New DevExpress.XtraEditors.TextEdit
        Me.Label19 = New System.Windows.Forms.Label
        Me.GroupBox18 = New DevExpress.XtraEditors.GroupControl
        Me.txtHelp3 = New DevExpress.XtraEditors.TextEdit
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtPrompt3 = New DevExpress.XtraEditors.TextEdit
        Me.Label17 = New System.Windows.Forms.Label
        Me.GroupBox12 = New DevExpress.XtraEditors.GroupControl
        Me.txtHelp2 = New DevExpress.XtraEditors.TextEdit
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtPrompt2 = New DevExpress.XtraEditors.TextEdit
        Me.Label15 = New System.Windows.Forms.Label
        Me.grpOrder1 = New DevExpress.XtraEditors.GroupControl
        Me.txtHelp1 = New DevExpress.XtraEditors.TextEdit
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtPrompt1 = New DevExpress.XtraEditors.TextEdit
        Me.Label9 = New System.Windows.Forms.Label
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.Paso1WizardPage.SuspendLayout()
        CType(Me.GroupBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox15.SuspendLayout()
        CType(Me.txtTemplate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBox17, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox17.SuspendLayout()
        CType(Me.txtFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Paso2WizardPage.SuspendLayout()
        CType(Me.GroupBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.Paso3WizardPage.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.GroupBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Paso4WizardPage.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.GroupBox16, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox16.SuspendLayout()
        CType(Me.txtSourceCommon.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBox20, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox20.SuspendLayout()
        CType(Me.txtHelp5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrompt5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBox19, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox19.SuspendLayout()
        CType(Me.txtHelp4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrompt4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBox18, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox18.SuspendLayout()
        CType(Me.txtHelp3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrompt3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox12.SuspendLayout()
        CType(Me.txtHelp2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrompt2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpOrder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOrder1.SuspendLayout()
        CType(Me.txtHelp1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrompt1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(774, 49)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.WizardControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(774, 464)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem3, Me.MenuItem4})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Clave"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Fecha"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "Numero"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "Texto"
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6})
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "Incluir"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "No Incluir"
        '
        'WizardControl1
        '
        Me.WizardControl1.Controls.Add(Me.WelcomeWizardPage1)
        Me.WizardControl1.Controls.Add(Me.Paso1WizardPage)
        Me.WizardControl1.Controls.Add(Me.CompletionWizardPage1)
        Me.WizardControl1.Controls.Add(Me.Paso2WizardPage)
        Me.WizardControl1.Controls.Add(Me.Paso3WizardPage)
        Me.WizardControl1.Controls.Add(Me.Paso4WizardPage)
        Me.WizardControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl1.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.Paso1WizardPage, Me.Paso2WizardPage, Me.Paso3WizardPage, Me.Paso4WizardPage, Me.CompletionWizardPage1})
        Me.WizardControl1.Size = New System.Drawing.Size(774, 464)
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.IntroductionText = "El siguiente asistente le guiara de una forma fácil e intuitiva a configurar un b" & _
            "ook virtual con un origen de datos de Excel o Dbf."
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.ProceedText = "Para continuar presione Siguiente."
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(557, 308)
        Me.WelcomeWizardPage1.Text = "Bienvenido al asistente de configuracion de book virtuales"
        '
        'Paso1WizardPage
        '
        Me.Paso1WizardPage.Controls.Add(Me.GroupBox15)
        Me.Paso1WizardPage.DescriptionText = "Indique un nombre para identificar el Book virtual."
        Me.Paso1WizardPage.Name = "Paso1WizardPage"
        Me.Paso1WizardPage.Size = New System.Drawing.Size(742, 319)
        Me.Paso1WizardPage.Text = "Especifique nombre de Book Virtual a crear"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.txtTemplate)
        Me.GroupBox15.Controls.Add(Me.lblTemplate)
        Me.GroupBox15.Controls.Add(Me.GroupBox17)
        Me.GroupBox15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox15.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(742, 319)
        Me.GroupBox15.TabIndex = 22
        Me.GroupBox15.Text = "Configuracion"
        '
        'txtTemplate
        '
        Me.txtTemplate.Location = New System.Drawing.Point(171, 34)
        Me.txtTemplate.Name = "txtTemplate"
        Me.txtTemplate.Size = New System.Drawing.Size(411, 20)
        Me.txtTemplate.TabIndex = 4
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(20, 36)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(106, 13)
        Me.lblTemplate.TabIndex = 7
        Me.lblTemplate.Text = "Book Virtual a Crear:"
        Me.lblTemplate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.btnViewFile)
        Me.GroupBox17.Controls.Add(Me.Label12)
        Me.GroupBox17.Controls.Add(Me.txtFileName)
        Me.GroupBox17.Controls.Add(Me.btnBrowse)
        Me.GroupBox17.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox17.Location = New System.Drawing.Point(2, 89)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(738, 228)
        Me.GroupBox17.TabIndex = 6
        Me.GroupBox17.Text = "Archivo a utilizar como referencia (Excel o DBF)"
        '
        'btnViewFile
        '
        Me.btnViewFile.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnViewFile.Appearance.Options.UseFont = True
        Me.btnViewFile.Enabled = False
        Me.btnViewFile.Location = New System.Drawing.Point(564, 59)
        Me.btnViewFile.Name = "btnViewFile"
        Me.btnViewFile.Size = New System.Drawing.Size(92, 24)
        Me.btnViewFile.TabIndex = 8
        Me.btnViewFile.Text = "Abrir archivo"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(90, 32)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Archivo:"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(149, 31)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(411, 20)
        Me.txtFileName.TabIndex = 0
        '
        'btnBrowse
        '
        Me.btnBrowse.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.Appearance.Options.UseFont = True
        Me.btnBrowse.Location = New System.Drawing.Point(564, 29)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(92, 24)
        Me.btnBrowse.TabIndex = 0
        Me.btnBrowse.Text = "Examinar..."
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(557, 331)
        '
        'Paso2WizardPage
        '
        Me.Paso2WizardPage.Controls.Add(Me.GroupBox5)
        Me.Paso2WizardPage.DescriptionText = "De su archivo de excel encontramos los siguientes libros cual desea utilizar?"
        Me.Paso2WizardPage.Name = "Paso2WizardPage"
        Me.Paso2WizardPage.Size = New System.Drawing.Size(742, 319)
        Me.Paso2WizardPage.Text = "Hojas de trabajo."
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lstSheet)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(742, 319)
        Me.GroupBox5.TabIndex = 16
        Me.GroupBox5.Text = "Configuracion"
        '
        'lstSheet
        '
        Me.lstSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSheet.Items.AddRange(New Object() {"HOJA1", "HOJA2"})
        Me.lstSheet.Location = New System.Drawing.Point(2, 21)
        Me.lstSheet.Name = "lstSheet"
        Me.lstSheet.Size = New System.Drawing.Size(738, 296)
        Me.lstSheet.TabIndex = 0
        '
        'Paso3WizardPage
        '
        Me.Paso3WizardPage.Controls.Add(Me.GroupControl1)
        Me.Paso3WizardPage.DescriptionText = "Defina la infromacion de las columnas y "
        Me.Paso3WizardPage.Name = "Paso3WizardPage"
        Me.Paso3WizardPage.Size = New System.Drawing.Size(742, 319)
        Me.Paso3WizardPage.Text = "Definicion de informacion"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.GroupBox9)
        Me.GroupControl1.Controls.Add(Me.GroupBox8)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(742, 319)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "Configuracion"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.DataGrid1)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox9.Location = New System.Drawing.Point(2, 132)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(738, 185)
        Me.GroupBox9.TabIndex = 24
        Me.GroupBox9.Text = "Datos en la Hoja de Trabajo"
        '
        'DataGrid1
        '
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.DataGrid1.CaptionVisible = False
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(2, 21)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.Size = New System.Drawing.Size(734, 162)
        Me.DataGrid1.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.DataGrid2)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox8.Location = New System.Drawing.Point(2, 21)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(738, 94)
        Me.GroupBox8.TabIndex = 23
        Me.GroupBox8.Text = "Columnas y Tipos"
        '
        'DataGrid2
        '
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.DataGrid2.CaptionVisible = False
        Me.DataGrid2.DataMember = ""
        Me.DataGrid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.Location = New System.Drawing.Point(2, 21)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.Size = New System.Drawing.Size(734, 71)
        Me.DataGrid2.TabIndex = 0
        '
        'Paso4WizardPage
        '
        Me.Paso4WizardPage.Controls.Add(Me.GroupControl2)
        Me.Paso4WizardPage.DescriptionText = ""
        Me.Paso4WizardPage.Name = "Paso4WizardPage"
        Me.Paso4WizardPage.Size = New System.Drawing.Size(742, 319)
        Me.Paso4WizardPage.Text = "Defina preguntas y ayudas para clasificar books"
        Me.Paso4WizardPage.Visible = False
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.GroupBox16)
        Me.GroupControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl2.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(742, 319)
        Me.GroupControl2.TabIndex = 0
        Me.GroupControl2.Text = "Configuracion"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.btnCopy)
        Me.GroupBox16.Controls.Add(Me.txtSourceCommon)
        Me.GroupBox16.Controls.Add(Me.Label1)
        Me.GroupBox16.Controls.Add(Me.GroupBox20)
        Me.GroupBox16.Controls.Add(Me.GroupBox19)
        Me.GroupBox16.Controls.Add(Me.GroupBox18)
        Me.GroupBox16.Controls.Add(Me.GroupBox12)
        Me.GroupBox16.Controls.Add(Me.grpOrder1)
        Me.GroupBox16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox16.Location = New System.Drawing.Point(2, 21)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(738, 296)
        Me.GroupBox16.TabIndex = 16
        Me.GroupBox16.Text = "Preguntas y ayudas"
        '
        'btnCopy
        '
        Me.btnCopy.Appearance.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopy.Appearance.Options.UseFont = True
        Me.btnCopy.Location = New System.Drawing.Point(509, 267)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(75, 23)
        Me.btnCopy.TabIndex = 28
        Me.btnCopy.Text = "Aceptar"
        '
        'txtSourceCommon
        '
        Me.txtSourceCommon.Location = New System.Drawing.Point(207, 267)
        Me.txtSourceCommon.Name = "txtSourceCommon"
        Me.txtSourceCommon.Size = New System.Drawing.Size(297, 20)
        Me.txtSourceCommon.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(110, 270)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 15)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Plantilla Comun:"
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.txtHelp5)
        Me.GroupBox20.Controls.Add(Me.Label20)
        Me.GroupBox20.Controls.Add(Me.txtPrompt5)
        Me.GroupBox20.Controls.Add(Me.Label21)
        Me.GroupBox20.Location = New System.Drawing.Point(14, 213)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(723, 42)
        Me.GroupBox20.TabIndex = 4
        Me.GroupBox20.Text = "Pregunta 5"
        '
        'txtHelp5
        '
        Me.txtHelp5.Location = New System.Drawing.Point(399, 20)
        Me.txtHelp5.Name = "txtHelp5"
        Me.txtHelp5.Size = New System.Drawing.Size(201, 20)
        Me.txtHelp5.TabIndex = 3
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(354, 21)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(42, 13)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "Ayuda:"
        '
        'txtPrompt5
        '
        Me.txtPrompt5.Location = New System.Drawing.Point(132, 20)
        Me.txtPrompt5.Name = "txtPrompt5"
        Me.txtPrompt5.Size = New System.Drawing.Size(201, 20)
        Me.txtPrompt5.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(78, 22)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(45, 13)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Prompt:"
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.txtHelp4)
        Me.GroupBox19.Controls.Add(Me.Label18)
        Me.GroupBox19.Controls.Add(Me.txtPrompt4)
        Me.GroupBox19.Controls.Add(Me.Label19)
        Me.GroupBox19.Location = New System.Drawing.Point(14, 165)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(723, 42)
        Me.GroupBox19.TabIndex = 3
        Me.GroupBox19.Text = "Pregunta 4"
        '
        'txtHelp4
        '
        Me.txtHelp4.Location = New System.Drawing.Point(399, 20)
        Me.txtHelp4.Name = "txtHelp4"
        Me.txtHelp4.Size = New System.Drawing.Size(201, 20)
        Me.txtHelp4.TabIndex = 3
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(354, 21)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(42, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Ayuda:"
        '
        'txtPrompt4
        '
        Me.txtPrompt4.Location = New System.Drawing.Point(132, 20)
        Me.txtPrompt4.Name = "txtPrompt4"
        Me.txtPrompt4.Size = New System.Drawing.Size(201, 20)
        Me.txtPrompt4.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(78, 22)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(45, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Prompt:"
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.txtHelp3)
        Me.GroupBox18.Controls.Add(Me.Label16)
        Me.GroupBox18.Controls.Add(Me.txtPrompt3)
        Me.GroupBox18.Controls.Add(Me.Label17)
        Me.GroupBox18.Location = New System.Drawing.Point(14, 117)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(723, 42)
        Me.GroupBox18.TabIndex = 2
        Me.GroupBox18.Text = "Pregunta 3"
        '
        'txtHelp3
        '
        Me.txtHelp3.Location = New System.Drawing.Point(399, 20)
        Me.txtHelp3.Name = "txtHelp3"
        Me.txtHelp3.Size = New System.Drawing.Size(201, 20)
        Me.txtHelp3.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(354, 21)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(42, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Ayuda:"
        '
        'txtPrompt3
        '
        Me.txtPrompt3.Location = New System.Drawing.Point(132, 20)
        Me.txtPrompt3.Name = "txtPrompt3"
        Me.txtPrompt3.Size = New System.Drawing.Size(201, 20)
        Me.txtPrompt3.TabIndex = 1
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(78, 22)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(45, 13)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Prompt:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.txtHelp2)
        Me.GroupBox12.Controls.Add(Me.Label14)
        Me.GroupBox12.Controls.Add(Me.txtPrompt2)
        Me.GroupBox12.Controls.Add(Me.Label15)
        Me.GroupBox12.Location = New System.Drawing.Point(15, 69)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(723, 42)
        Me.GroupBox12.TabIndex = 1
        Me.GroupBox12.Text = "Pregunta 2"
        '
        'txtHelp2
        '
        Me.txtHelp2.Location = New System.Drawing.Point(399, 20)
        Me.txtHelp2.Name = "txtHelp2"
        Me.txtHelp2.Size = New System.Drawing.Size(201, 20)
        Me.txtHelp2.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(354, 21)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(42, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Ayuda:"
        '
        'txtPrompt2
        '
        Me.txtPrompt2.Location = New System.Drawing.Point(132, 20)
        Me.txtPrompt2.Name = "txtPrompt2"
        Me.txtPrompt2.Size = New System.Drawing.Size(201, 20)
        Me.txtPrompt2.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(78, 22)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Prompt:"
        '
        'grpOrder1
        '
        Me.grpOrder1.Controls.Add(Me.txtHelp1)
        Me.grpOrder1.Controls.Add(Me.Label13)
        Me.grpOrder1.Controls.Add(Me.txtPrompt1)
        Me.grpOrder1.Controls.Add(Me.Label9)
        Me.grpOrder1.Location = New System.Drawing.Point(15, 21)
        Me.grpOrder1.Name = "grpOrder1"
        Me.grpOrder1.Size = New System.Drawing.Size(723, 42)
        Me.grpOrder1.TabIndex = 0
        Me.grpOrder1.Text = "Pregunta 1"
        '
        'txtHelp1
        '
        Me.txtHelp1.Location = New System.Drawing.Point(399, 20)
        Me.txtHelp1.Name = "txtHelp1"
        Me.txtHelp1.Size = New System.Drawing.Size(201, 20)
        Me.txtHelp1.TabIndex = 3
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(354, 21)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(42, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Ayuda:"
        '
        'txtPrompt1
        '
        Me.txtPrompt1.Location = New System.Drawing.Point(132, 20)
        Me.txtPrompt1.Name = "txtPrompt1"
        Me.txtPrompt1.Size = New System.Drawing.Size(201, 20)
        Me.txtPrompt1.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(78, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Prompt:"
        '
        'frmFileVirtualBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.KeyPreview = True
        Me.Name = "frmFileVirtualBook"
        Me.Text = "Creacion de Book Virtual a partir de archivo"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.Paso1WizardPage.ResumeLayout(False)
        CType(Me.GroupBox15, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        CType(Me.txtTemplate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBox17, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        CType(Me.txtFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Paso2WizardPage.ResumeLayout(False)
        CType(Me.GroupBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.Paso3WizardPage.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.GroupBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Paso4WizardPage.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.GroupBox16, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        CType(Me.txtSourceCommon.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBox20, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        CType(Me.txtHelp5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrompt5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBox19, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        CType(Me.txtHelp4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrompt4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBox18, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        CType(Me.txtHelp3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrompt3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBox12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.txtHelp2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrompt2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpOrder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOrder1.ResumeLayout(False)
        Me.grpOrder1.PerformLayout()
        CType(Me.txtHelp1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrompt1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
