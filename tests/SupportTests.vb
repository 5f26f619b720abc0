''' <summary>The support keys of a window.</summary>
Public Class SupportTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a main window over a freshly seeded database; its Connection feeds the
    ''' product window, and Dispose closes it afterwards.
    ''' </summary>
    Private ReadOnly Main As frm_Main

    Public Sub New()
        Main = Ui.StartWith(Db.Seed())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    <Fact>
    Public Sub KeysOfAProductWindowShowInfoSendTheProblemReportAndClose()
        Dim Pickup = IO.Path.GetFullPath("mail")
        ' Clearing the pickup folder first leaves exactly one .eml for the later Single, which
        ' would throw on a leftover mail.
        If IO.Directory.Exists(Pickup) Then IO.Directory.Delete(Pickup, True)
        Using w As New frm_Info_Mittel_Resistenzgruppen(Main.Connection, 1)
            Ui.Show(w, Main)
            Dim Info As String = Nothing
            Ui.Run(Sub() Ui.Key(w, Keys.F1), Sub(f)
                                                 ' F1's form must show the support address in
                                                 ' lbl_Info; its text is saved before closing.
                                                 Info = f.Controls("lbl_Info").Text
                                                 f.Close()
                                             End Sub)
            Assert.Contains("support@vendor.example", Info)

            Ui.Run(Sub() Ui.Key(w, Keys.F2), Sub(f)
                                                 Dim Report = CType(f, Atlas.frm_Problemerfassung)
                                                 ' F2's report form, filled and sent, must drop a
                                                 ' mail addressed to support into the pickup folder.
                                                 Report.tb_Kontakt.Text = "Anna Muster"
                                                 Report.tb_Problem.Text = "Die Liste bleibt leer."
                                                 Ui.Click(Report.btn_Senden)
                                             End Sub)
            Dim Mail = IO.File.ReadAllText(IO.Directory.GetFiles(Pickup, "*.eml").Single)
            Assert.Contains("To: support@vendor.example", Mail)
            Assert.Contains("Die Liste bleibt leer.", Mail)

            ' F12 must yield only the remote-maintenance-not-installed message.
            Assert.Equal({"Die Fernwartung ist auf diesem System nicht installiert."}, Ui.Run(Sub() Ui.Key(w, Keys.F12)))
            Ui.Key(w, Keys.Escape)
            Assert.False(w.Visible)
        End Using
    End Sub

End Class
