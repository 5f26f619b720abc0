<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Main
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        ms_Main = New MenuStrip() With {.Name = "ms_Main"}
        tsmi_Datei = New ToolStripMenuItem("Datei")
        tsmi_Einstellungen = New ToolStripMenuItem("Einstellungen")
        tsmi_Beenden = New ToolStripMenuItem("Beenden")
        tscb_Server = New ToolStripComboBox("tscb_Server") With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250, .ToolTipText = "Verbindung"}
        tsmi_Datei.DropDownItems.AddRange({tsmi_Einstellungen, New ToolStripSeparator, tsmi_Beenden})
        ms_Main.Items.AddRange({tsmi_Datei, tscb_Server})
        Controls.Add(ms_Main)
        MainMenuStrip = ms_Main
        Name = "frm_Main"
        StartPosition = FormStartPosition.CenterScreen
        KeyPreview = True
    End Sub

    Friend WithEvents ms_Main As MenuStrip
    Friend WithEvents tsmi_Datei As ToolStripMenuItem
    Friend WithEvents tsmi_Einstellungen As ToolStripMenuItem
    Friend WithEvents tsmi_Beenden As ToolStripMenuItem
    Friend WithEvents tscb_Server As ToolStripComboBox

End Class
