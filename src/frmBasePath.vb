Imports System.Drawing
Imports System.Windows.Forms
Imports cspModCommon.modCommon

''' <summary>
''' Shown at start when eSetup.ini has no [talneTro] BasePath. The user picks the base folder
''' (the program's folder by default); 확인 writes it to eSetup.ini, 취소 closes without writing.
''' </summary>
Public Class frmBasePath
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblPath As New Label()
    Private ReadOnly txtPath As New TextBox()
    Private WithEvents btnFind As New Button()
    Private WithEvents btnOk As New Button()
    Private WithEvents btnCancel As New Button()

    Public Sub New()
        Text = "기본 경로 설정"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(460, 110)

        lblPath.Text = "기본 경로"
        lblPath.AutoSize = True
        lblPath.Location = New Point(12, 19)

        ' The box starts at the program folder, so pressing 확인 without browsing stores that folder
        ' as the base path.
        txtPath.Text = Application.StartupPath
        txtPath.Location = New Point(80, 15)
        txtPath.Size = New Size(290, 21)

        btnFind.Text = "찾기"
        btnFind.Location = New Point(378, 13)
        btnFind.Size = New Size(70, 25)

        btnOk.Text = "확인"
        btnOk.Location = New Point(290, 70)
        btnOk.Size = New Size(75, 27)

        btnCancel.Text = "취소"
        btnCancel.Location = New Point(373, 70)
        btnCancel.Size = New Size(75, 27)
        ' 취소 closes the dialog with Cancel and writes nothing, while btnOk has no DialogResult, so
        ' its handler writes first and then sets OK itself.
        btnCancel.DialogResult = DialogResult.Cancel

        Controls.AddRange(New Control() {lblPath, txtPath, btnFind, btnOk, btnCancel})
        ' Enter triggers 확인 and Esc triggers 취소, so keyboard closing follows the same two paths as
        ' the buttons.
        AcceptButton = btnOk
        CancelButton = btnCancel
    End Sub

    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        Using dlg As New FolderBrowserDialog()
            ' The browser opens at whatever path is in the box, and cancelling it leaves the text
            ' unchanged.
            dlg.SelectedPath = txtPath.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' The value is written before DialogResult becomes OK, so a caller that sees OK can read
        ' the new BasePath from eSetup.ini.
        IniFile_Write(Application.StartupPath & "\eSetup.ini", "talneTro", "BasePath", txtPath.Text.Trim())
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
