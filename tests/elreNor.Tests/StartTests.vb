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

' The first start: eSetup.ini without BasePath asks for the base folder, and the answer stays for the next start.
Public Class BasePathTests
    <Fact>
    Public Sub BlankBasePathAsksAndKeepsTheAnswer()
        Db.Reset()
        Dim ini = IO.Path.Combine(Db.Folder, "eSetup.ini")
        IO.File.WriteAllText(ini, Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(ini), "BasePath=.*", "BasePath="))
        Dim asked = 0
        Dim frm As frmConv = Nothing
        Ui.Run(Sub()
                   frm = New frmConv()
                   frm.Show()
               End Sub, dialog:=Sub(dlg)
                                    asked += 1
                                    dlg.AcceptButton.PerformClick()
                                End Sub)
        Ui.Dispose(frm)
        Assert.Equal(1, asked)
        Assert.Matches("BasePath=.+", IO.File.ReadAllText(ini))
        Ui.Run(Sub()
                   frm = New frmConv()
                   frm.Show()
               End Sub, dialog:=Sub(dlg) asked += 1)
        Ui.Dispose(frm)
        Assert.Equal(1, asked)
    End Sub
End Class

' The 제증명 tab's own check-box rules: 전 체 greys the types, 기간 체크 opens the dates, 재변환 and 추가변환 exclude each other.
Public Class TabRulesTests
    <Fact>
    Public Sub BoxesFollowTheirRules()
        Db.Reset()
        Dim frm = Ui.Open()
        Try
            Ui.Run(Sub()
                       Dim box = Function(n As String) Ui.Find(Of CheckBox)(frm, n)
                       Assert.False(box("chkIlban").Enabled)
                       box("chkAll").Checked = False
                       Assert.True(box("chkIlban").Enabled And box("chkyyRequest").Enabled And box("chkCovidPCR").Enabled)
                       box("chkAll").Checked = True
                       Assert.False(box("chkSo").Enabled Or box("chkyyRequest").Enabled)

                       Assert.False(Ui.Find(Of Control)(frm, "grpTerm").Enabled)
                       box("chkTerm").Checked = True
                       Assert.True(Ui.Find(Of Control)(frm, "grpTerm").Enabled)

                       box("chkReConv").Checked = True
                       box("chkAddConv").Checked = True
                       Assert.False(box("chkReConv").Checked)
                       box("chkReConv").Checked = True
                       Assert.False(box("chkAddConv").Checked)
                   End Sub)
        Finally
            Ui.Dispose(frm)
        End Try
    End Sub
End Class

' An error the program meets is written to its Log\yyyyMM folder, and the run goes on to its end.
Public Class LogTests
    <Fact>
    Public Sub ErrorIsLoggedUnderTheMonth()
        Db.Reset()
        Dim folder = IO.Path.Combine(Db.Folder, "Log", Date.Now.ToString("yyyyMM"))
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        Dim frm = Ui.Open()
        Try
            Assert.Equal({"변환이 모두 완료되었습니다."}, Ui.Convert(frm, 1))
        Finally
            Ui.Dispose(frm)
        End Try
        Assert.Contains("jindanlist", String.Concat(IO.Directory.GetFiles(folder).Select(AddressOf IO.File.ReadAllText)))
    End Sub
End Class
