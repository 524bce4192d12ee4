<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConsolidation
    Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1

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

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblBookName As System.Windows.Forms.Label
    Friend WithEvents txtMasterName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSlaveName As System.Windows.Forms.TextBox
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ' NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    ' Se puede modificar usando el Diseñador de Windows Forms.  
    ' No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblBookName = New System.Windows.Forms.Label()
        Me.txtMasterName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSlaveName = New System.Windows.Forms.TextBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.grpBotones.SuspendLayout()
        Me.pnlPantalla.SuspendLayout()
        Me.grpAreaTrabajo.SuspendLayout()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.Button1)
        Me.grpBotones.Name = "grpBotones"
        Me.grpBotones.Controls.SetChildIndex(Me.Button1, 0)
        Me.grpBotones.Controls.SetChildIndex(Me.btnCancelar, 0)
        '
        'pnlPantalla
        '
        Me.pnlPantalla.Name = "pnlPantalla"
        '
        'StaBar
        '
        Me.StaBar.Name = "StaBar"
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Controls.Add(Me.DataGrid1)
        Me.grpAreaTrabajo.Controls.Add(Me.Label1)
        Me.grpAreaTrabajo.Controls.Add(Me.txtSlaveName)
        Me.grpAreaTrabajo.Controls.Add(Me.lblBookName)
        Me.grpAreaTrabajo.Controls.Add(Me.txtMasterName)
        Me.grpAreaTrabajo.Name = "grpAreaTrabajo"
        Me.grpAreaTrabajo.TabIndex = 0
        '
        'lblTitulo
        '
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Text = "CONSOLIDACION DE CATALOGOS DE CUENTAS"
        '
        'btnCancelar
        '
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(536, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 32)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Continuar"
        '
        'lblBookName
        '
        Me.lblBookName.AutoSize = True
        Me.lblBookName.Location = New System.Drawing.Point(81, 42)
        Me.lblBookName.Name = "lblBookName"
        Me.lblBookName.Size = New System.Drawing.Size(185, 16)
        Me.lblBookName.TabIndex = 25
        Me.lblBookName.Text = "Nombre de Book Catalogo Maestro:"
        '
        'txtMasterName
        '
        Me.txtMasterName.Location = New System.Drawing.Point(269, 40)
        Me.txtMasterName.MaxLength = 50
        Me.txtMasterName.Name = "txtMasterName"
        Me.txtMasterName.ReadOnly = True
        Me.txtMasterName.Size = New System.Drawing.Size(411, 20)
        Me.txtMasterName.TabIndex = 24
        Me.txtMasterName.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(123, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 16)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Nombre de Book a insertar:"
        '
        'txtSlaveName
        '
        Me.txtSlaveName.Location = New System.Drawing.Point(269, 74)
        Me.txtSlaveName.MaxLength = 50
        Me.txtSlaveName.Name = "txtSlaveName"
        Me.txtSlaveName.ReadOnly = True
        Me.txtSlaveName.Size = New System.Drawing.Size(411, 20)
        Me.txtSlaveName.TabIndex = 26
        Me.txtSlaveName.Text = ""
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(12, 106)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.Size = New System.Drawing.Size(740, 312)
        Me.DataGrid1.TabIndex = 28
        Me.DataGrid1.Visible = False
        '
        'frmConsolidation
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Name = "frmConsolidation"
        Me.Text = "Consolidacion de Catalogos de Cuentas"
        Me.grpBotones.ResumeLayout(False)
        Me.pnlPantalla.ResumeLayout(False)
        Me.grpAreaTrabajo.ResumeLayout(False)
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
