<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateBookFromBook
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateBookFromBook))
        Me.pnlTitle = New System.Windows.Forms.Panel()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.pnlAreaTrabajo1 = New System.Windows.Forms.Panel()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.DataGrid3 = New System.Windows.Forms.DataGrid()
        Me.txtKeyFieldName = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtFieldName = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtBookName = New System.Windows.Forms.TextBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.lblNotice1 = New System.Windows.Forms.Label()
        Me.btnContinuar1 = New System.Windows.Forms.Button()
        Me.btnRegresar1 = New System.Windows.Forms.Button()
        Me.btnSalir1 = New System.Windows.Forms.Button()
        Me.pnlAreaTrabajo2 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DataGrid4 = New System.Windows.Forms.DataGrid()
        Me.txtTargetKeyFieldName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtTargetFieldName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtTargetBookName = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnContinuar2 = New System.Windows.Forms.Button()
        Me.btnRegresar2 = New System.Windows.Forms.Button()
        Me.btnSalir2 = New System.Windows.Forms.Button()
        Me.DocumentationButton = New System.Windows.Forms.Button()
        Me.pnlTitle.SuspendLayout()
        Me.pnlAreaTrabajo1.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        Me.pnlAreaTrabajo2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGrid4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.BackgroundImage = CType(resources.GetObject("pnlTitle.BackgroundImage"), System.Drawing.Image)
        Me.pnlTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTitle.Controls.Add(Me.lblTitulo)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(774, 32)
        Me.pnlTitle.TabIndex = 9
        '
        'lblTitulo
        '
        Me.lblTitulo.BackColor = System.Drawing.Color.Transparent
        Me.lblTitulo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.White
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(772, 30)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "ACTUALIZACION DE BOOK DESDE OTRO BOOK"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlAreaTrabajo1
        '
        Me.pnlAreaTrabajo1.Controls.Add(Me.GroupBox11)
        Me.pnlAreaTrabajo1.Controls.Add(Me.GroupBox10)
        Me.pnlAreaTrabajo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaTrabajo1.Location = New System.Drawing.Point(0, 32)
        Me.pnlAreaTrabajo1.Name = "pnlAreaTrabajo1"
        Me.pnlAreaTrabajo1.Size = New System.Drawing.Size(774, 512)
        Me.pnlAreaTrabajo1.TabIndex = 13
        '
        'GroupBox11
        '
        Me.GroupBox11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox11.Controls.Add(Me.Panel5)
        Me.GroupBox11.Controls.Add(Me.GroupBox12)
        Me.GroupBox11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox11.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(758, 448)
        Me.GroupBox11.TabIndex = 6
        Me.GroupBox11.TabStop = False
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 16)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(752, 56)
        Me.Panel5.TabIndex = 19
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 48)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "1"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(48, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(632, 24)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Seleccione book a utilizar como 'Origen':"
        '
        'GroupBox12
        '
        Me.GroupBox12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.GroupBox12.Controls.Add(Me.DataGrid3)
        Me.GroupBox12.Controls.Add(Me.txtKeyFieldName)
        Me.GroupBox12.Controls.Add(Me.Label15)
        Me.GroupBox12.Controls.Add(Me.txtFieldName)
        Me.GroupBox12.Controls.Add(Me.Label14)
        Me.GroupBox12.Controls.Add(Me.Label8)
        Me.GroupBox12.Controls.Add(Me.txtBookName)
        Me.GroupBox12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox12.Location = New System.Drawing.Point(14, 86)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(732, 355)
        Me.GroupBox12.TabIndex = 15
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Nombre del Book Origen"
        '
        'DataGrid3
        '
        Me.DataGrid3.CaptionVisible = False
        Me.DataGrid3.DataMember = ""
        Me.DataGrid3.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid3.Location = New System.Drawing.Point(11, 60)
        Me.DataGrid3.Name = "DataGrid3"
        Me.DataGrid3.ReadOnly = True
        Me.DataGrid3.Size = New System.Drawing.Size(711, 213)
        Me.DataGrid3.TabIndex = 1
        '
        'txtKeyFieldName
        '
        Me.txtKeyFieldName.Location = New System.Drawing.Point(195, 282)
        Me.txtKeyFieldName.MaxLength = 30
        Me.txtKeyFieldName.Name = "txtKeyFieldName"
        Me.txtKeyFieldName.ReadOnly = True
        Me.txtKeyFieldName.Size = New System.Drawing.Size(411, 21)
        Me.txtKeyFieldName.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(97, 285)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(89, 15)
        Me.Label15.TabIndex = 9
        Me.Label15.Text = "Campo 'Llave':"
        '
        'txtFieldName
        '
        Me.txtFieldName.Location = New System.Drawing.Point(195, 309)
        Me.txtFieldName.MaxLength = 30
        Me.txtFieldName.Name = "txtFieldName"
        Me.txtFieldName.ReadOnly = True
        Me.txtFieldName.Size = New System.Drawing.Size(411, 21)
        Me.txtFieldName.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(88, 312)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(97, 15)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "Campo 'Fuente':"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(137, 31)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 15)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Book:"
        '
        'txtBookName
        '
        Me.txtBookName.Location = New System.Drawing.Point(195, 30)
        Me.txtBookName.MaxLength = 50
        Me.txtBookName.Name = "txtBookName"
        Me.txtBookName.ReadOnly = True
        Me.txtBookName.Size = New System.Drawing.Size(411, 21)
        Me.txtBookName.TabIndex = 0
        '
        'GroupBox10
        '
        Me.GroupBox10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox10.Controls.Add(Me.lblNotice1)
        Me.GroupBox10.Controls.Add(Me.btnContinuar1)
        Me.GroupBox10.Controls.Add(Me.btnRegresar1)
        Me.GroupBox10.Controls.Add(Me.btnSalir1)
        Me.GroupBox10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox10.Location = New System.Drawing.Point(14, 450)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(752, 56)
        Me.GroupBox10.TabIndex = 7
        Me.GroupBox10.TabStop = False
        '
        'lblNotice1
        '
        Me.lblNotice1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotice1.Location = New System.Drawing.Point(6, 20)
        Me.lblNotice1.Name = "lblNotice1"
        Me.lblNotice1.Size = New System.Drawing.Size(398, 30)
        Me.lblNotice1.TabIndex = 4
        Me.lblNotice1.Text = "Utilice F4 para configurar estos campos"
        '
        'btnContinuar1
        '
        Me.btnContinuar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinuar1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinuar1.Image = CType(resources.GetObject("btnContinuar1.Image"), System.Drawing.Image)
        Me.btnContinuar1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnContinuar1.Location = New System.Drawing.Point(528, 16)
        Me.btnContinuar1.Name = "btnContinuar1"
        Me.btnContinuar1.Size = New System.Drawing.Size(104, 32)
        Me.btnContinuar1.TabIndex = 1
        Me.btnContinuar1.Text = "     &Continuar"
        '
        'btnRegresar1
        '
        Me.btnRegresar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegresar1.Enabled = False
        Me.btnRegresar1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegresar1.Image = CType(resources.GetObject("btnRegresar1.Image"), System.Drawing.Image)
        Me.btnRegresar1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegresar1.Location = New System.Drawing.Point(416, 16)
        Me.btnRegresar1.Name = "btnRegresar1"
        Me.btnRegresar1.Size = New System.Drawing.Size(104, 32)
        Me.btnRegresar1.TabIndex = 0
        Me.btnRegresar1.Text = "     &Regresar"
        '
        'btnSalir1
        '
        Me.btnSalir1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalir1.Image = CType(resources.GetObject("btnSalir1.Image"), System.Drawing.Image)
        Me.btnSalir1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalir1.Location = New System.Drawing.Point(640, 16)
        Me.btnSalir1.Name = "btnSalir1"
        Me.btnSalir1.Size = New System.Drawing.Size(104, 32)
        Me.btnSalir1.TabIndex = 2
        Me.btnSalir1.Text = "&Salir"
        '
        'pnlAreaTrabajo2
        '
        Me.pnlAreaTrabajo2.Controls.Add(Me.GroupBox1)
        Me.pnlAreaTrabajo2.Controls.Add(Me.GroupBox3)
        Me.pnlAreaTrabajo2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaTrabajo2.Location = New System.Drawing.Point(0, 32)
        Me.pnlAreaTrabajo2.Name = "pnlAreaTrabajo2"
        Me.pnlAreaTrabajo2.Size = New System.Drawing.Size(774, 512)
        Me.pnlAreaTrabajo2.TabIndex = 14
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(758, 448)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(752, 56)
        Me.Panel2.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 48)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "2"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(48, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(632, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Seleccione book a utilizar como 'Destino':"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.DataGrid4)
        Me.GroupBox2.Controls.Add(Me.txtTargetKeyFieldName)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtTargetFieldName)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtTargetBookName)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(14, 86)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(732, 355)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Nombre del Book Destino"
        '
        'DataGrid4
        '
        Me.DataGrid4.CaptionVisible = False
        Me.DataGrid4.DataMember = ""
        Me.DataGrid4.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid4.Location = New System.Drawing.Point(11, 60)
        Me.DataGrid4.Name = "DataGrid4"
        Me.DataGrid4.ReadOnly = True
        Me.DataGrid4.Size = New System.Drawing.Size(711, 213)
        Me.DataGrid4.TabIndex = 1
        '
        'txtTargetKeyFieldName
        '
        Me.txtTargetKeyFieldName.Location = New System.Drawing.Point(195, 282)
        Me.txtTargetKeyFieldName.MaxLength = 30
        Me.txtTargetKeyFieldName.Name = "txtTargetKeyFieldName"
        Me.txtTargetKeyFieldName.ReadOnly = True
        Me.txtTargetKeyFieldName.Size = New System.Drawing.Size(411, 21)
        Me.txtTargetKeyFieldName.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(97, 285)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Campo 'Llave':"
        '
        'txtTargetFieldName
        '
        Me.txtTargetFieldName.Location = New System.Drawing.Point(195, 309)
        Me.txtTargetFieldName.MaxLength = 30
        Me.txtTargetFieldName.Name = "txtTargetFieldName"
        Me.txtTargetFieldName.ReadOnly = True
        Me.txtTargetFieldName.Size = New System.Drawing.Size(411, 21)
        Me.txtTargetFieldName.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(68, 312)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(119, 15)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Campo a actualizar:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(137, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 15)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Book:"
        '
        'txtTargetBookName
        '
        Me.txtTargetBookName.Location = New System.Drawing.Point(195, 30)
        Me.txtTargetBookName.MaxLength = 50
        Me.txtTargetBookName.Name = "txtTargetBookName"
        Me.txtTargetBookName.ReadOnly = True
        Me.txtTargetBookName.Size = New System.Drawing.Size(411, 21)
        Me.txtTargetBookName.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.DocumentationButton)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.btnContinuar2)
        Me.GroupBox3.Controls.Add(Me.btnRegresar2)
        Me.GroupBox3.Controls.Add(Me.btnSalir2)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(14, 450)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(752, 56)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(337, 30)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Utilice F4 para configurar estos campos"
        '
        'btnContinuar2
        '
        Me.btnContinuar2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinuar2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinuar2.Image = CType(resources.GetObject("btnContinuar2.Image"), System.Drawing.Image)
        Me.btnContinuar2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnContinuar2.Location = New System.Drawing.Point(528, 16)
        Me.btnContinuar2.Name = "btnContinuar2"
        Me.btnContinuar2.Size = New System.Drawing.Size(104, 32)
        Me.btnContinuar2.TabIndex = 1
        Me.btnContinuar2.Text = "     &Continuar"
        '
        'btnRegresar2
        '
        Me.btnRegresar2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegresar2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegresar2.Image = CType(resources.GetObject("btnRegresar2.Image"), System.Drawing.Image)
        Me.btnRegresar2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegresar2.Location = New System.Drawing.Point(416, 16)
        Me.btnRegresar2.Name = "btnRegresar2"
        Me.btnRegresar2.Size = New System.Drawing.Size(104, 32)
        Me.btnRegresar2.TabIndex = 0
        Me.btnRegresar2.Text = "     &Regresar"
        '
        'btnSalir2
        '
        Me.btnSalir2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalir2.Image = CType(resources.GetObject("btnSalir2.Image"), System.Drawing.Image)
        Me.btnSalir2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalir2.Location = New System.Drawing.Point(640, 16)
        Me.btnSalir2.Name = "btnSalir2"
        Me.btnSalir2.Size = New System.Drawing.Size(104, 32)
        Me.btnSalir2.TabIndex = 2
        Me.btnSalir2.Text = "&Salir"
        '
        'DocumentationButton
        '
        Me.DocumentationButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentationButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocumentationButton.Image = CType(resources.GetObject("DocumentationButton.Image"), System.Drawing.Image)
        Me.DocumentationButton.Location = New System.Drawing.Point(349, 8)
        Me.DocumentationButton.Name = "DocumentationButton"
        Me.DocumentationButton.Size = New System.Drawing.Size(55, 48)
        Me.DocumentationButton.TabIndex = 15
        '
        'frmUpdateBookFromBook
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.pnlAreaTrabajo2)
        Me.Controls.Add(Me.pnlAreaTrabajo1)
        Me.Controls.Add(Me.pnlTitle)
        Me.KeyPreview = True
        Me.Name = "frmUpdateBookFromBook"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ebook"
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlAreaTrabajo1.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.pnlAreaTrabajo2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGrid4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGrid3 As System.Windows.Forms.DataGrid
    Friend WithEvents txtKeyFieldName As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtFieldName As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtBookName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlAreaTrabajo1 As System.Windows.Forms.Panel
    Friend WithEvents lblNotice1 As System.Windows.Forms.Label
    Friend WithEvents pnlAreaTrabajo2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnContinuar1 As System.Windows.Forms.Button
    Friend WithEvents btnRegresar1 As System.Windows.Forms.Button
    Friend WithEvents btnSalir1 As System.Windows.Forms.Button
    Friend WithEvents txtTargetBookName As System.Windows.Forms.TextBox
    Friend WithEvents txtTargetKeyFieldName As System.Windows.Forms.TextBox
    Friend WithEvents txtTargetFieldName As System.Windows.Forms.TextBox
    Friend WithEvents btnContinuar2 As System.Windows.Forms.Button
    Friend WithEvents btnRegresar2 As System.Windows.Forms.Button
    Friend WithEvents btnSalir2 As System.Windows.Forms.Button
    Friend WithEvents DataGrid4 As System.Windows.Forms.DataGrid
    Friend WithEvents DocumentationButton As System.Windows.Forms.Button
End Class
