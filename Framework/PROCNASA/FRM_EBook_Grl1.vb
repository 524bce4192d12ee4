Namespace PROCNASA.Forms.Generic

    ''' <summary>
    ''' The base form of the eBook screens: the title on top of the working area, the buttons group with
    ''' Cancelar, and the status bar with a status panel and a message panel (Panels(1)).
    ''' </summary>
    Public Class FRM_EBook_Grl1
        Inherits Form

        Protected Friend WithEvents pnlPantalla As New Panel With {.Name = "pnlPantalla", .Dock = DockStyle.Fill}
        Protected Friend WithEvents lblTitulo As New Label With {.Name = "lblTitulo", .Dock = DockStyle.Top, .Height = 32,
            .Font = New Font("Microsoft Sans Serif", 14.25!, FontStyle.Bold), .ForeColor = Color.White, .BackColor = Color.SteelBlue,
            .TextAlign = ContentAlignment.MiddleCenter}
        Protected Friend WithEvents grpAreaTrabajo As New GroupBox With {.Name = "grpAreaTrabajo", .Dock = DockStyle.Fill}
        Protected Friend WithEvents grpBotones As New GroupBox With {.Name = "grpBotones", .Dock = DockStyle.Bottom, .Height = 56}
        Protected Friend WithEvents btnCancelar As New Button With {.Name = "btnCancelar", .Text = "&Cancelar",
            .Location = New Point(648, 16), .Size = New Size(104, 32), .Font = New Font("Arial", 8.25!, FontStyle.Bold)}
        Protected Friend WithEvents StaBar As New StatusBar With {.Name = "StaBar", .ShowPanels = True}
        Protected Friend WithEvents StbpnlEstatus As New StatusBarPanel With {.Width = 150}
        Protected Friend WithEvents StbpnlMensaje As New StatusBarPanel With {.AutoSize = StatusBarPanelAutoSize.Spring}

        Public Sub New()
            StaBar.Panels.AddRange({StbpnlEstatus, StbpnlMensaje})
            grpBotones.Controls.Add(btnCancelar)
            pnlPantalla.Controls.AddRange({grpAreaTrabajo, lblTitulo})
            Controls.AddRange({pnlPantalla, grpBotones, StaBar})
            StartPosition = FormStartPosition.CenterScreen
        End Sub

    End Class

End Namespace
