''' <summary>
''' The main window: the start of the program. It builds the program information, sizes itself
''' to the screen and offers every job through its menu.
''' </summary>
Public Class frm_Main

    Public Sub New()
        InitializeComponent()
        This.I = New This.Info()
        Size = Utilities.MatchSizeToRessolution()
        Text = Application.ProductName
    End Sub

    Private Sub tsmi_Beenden_Click(sender As Object, e As EventArgs) Handles tsmi_Beenden.Click
        Close()
    End Sub

End Class
