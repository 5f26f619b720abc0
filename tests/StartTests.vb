''' <summary>The program's start.</summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowBuildsProgramInfoAndSizesItself()
        ' Only constructing the form, without showing it, must set This.I and its SupportInfo.
        Using f As New frm_Main
            Assert.NotNull(This.I)
            Assert.NotNull(This.I.SupportInfo)
            Assert.Equal(Utilities.MatchSizeToRessolution(), f.Size)
        End Using
    End Sub

End Class
