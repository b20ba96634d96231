''' <summary>
''' The window shown while the update runs. It stays on top of other windows until mod_Main
''' lowers it before a message box.
''' </summary>
Public Class frm_Main : Inherits Form

    Public Sub New()
        Me.Text = "Aktualizácia systému OBERON"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ClientSize = New Drawing.Size(380, 120)

        Dim lo_Logo As New PictureBox
        lo_Logo.Image = Zalvono.Resources.Images.Application_OBERON_Logo
        lo_Logo.SizeMode = PictureBoxSizeMode.Zoom
        lo_Logo.Bounds = New Drawing.Rectangle(12, 12, 96, 96)
        Me.Controls.Add(lo_Logo)

        Dim lo_Label As New Label
        lo_Label.Text = "Prebieha aktualizácia systému OBERON, čakajte prosím..."
        lo_Label.TextAlign = Drawing.ContentAlignment.MiddleLeft
        lo_Label.Bounds = New Drawing.Rectangle(120, 12, 248, 96)
        Me.Controls.Add(lo_Label)
    End Sub

End Class
