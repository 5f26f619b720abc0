<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Main
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        ms_Main = New MenuStrip()
        tsmi_Datei = New ToolStripMenuItem("Datei")
        tsmi_Beenden = New ToolStripMenuItem("Beenden")
        tsmi_Datei.DropDownItems.Add(tsmi_Beenden)
        ms_Main.Items.Add(tsmi_Datei)
        ms_Main.Name = "ms_Main"
        Controls.Add(ms_Main)
        MainMenuStrip = ms_Main
        Name = "frm_Main"
        StartPosition = FormStartPosition.CenterScreen
        KeyPreview = True
    End Sub

    Friend WithEvents ms_Main As MenuStrip
    Friend WithEvents tsmi_Datei As ToolStripMenuItem
    Friend WithEvents tsmi_Beenden As ToolStripMenuItem

End Class
