' The start: the program's window with its two tabs, opened against the local database and the server stand-in.
Public Class StartTests
    <Fact>
    Public Sub WindowOpensWithBothTabsAndNoConnectionMessage()
        Db.Reset()
        Dim frm As frmConv = Nothing
        Dim boxes = Ui.Run(Sub()
                               frm = New frmConv()
                               frm.Show()
                           End Sub)
        Try
            Assert.Empty(boxes)
            Assert.Equal("talneTro 기본변환", frm.Text)
            Dim tabs As Object = frm.Controls.Find("sTabConv", True)(0)
            Assert.Equal(0, CInt(tabs.SelectedTabIndex))
            Assert.True(Ui.Find(Of CheckBox)(frm, "chkAll").Checked)
        Finally
            Ui.Dispose(frm)
        End Try
    End Sub
End Class
