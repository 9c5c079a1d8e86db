<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents Bar As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents Panel3 As Panel
    Friend WithEvents sTabConv As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents chkRecruit As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkAdopt As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkIlsuOrder As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkUrClient As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkRequest As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkSasan As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkJangsu As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkEngBorn As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkBorn As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkSusul As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkTongWhakin As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkJinWhakin As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkIbWhakin As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkSo As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkSigagSogoen As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkEye As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkHSogoen As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkJgSogoen As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkBSogoen As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkSogoen As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkGnroJindan As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkJangJindan As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkHilban As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkJang As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkSamang As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkByongsa As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkSanghei As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkEngJindan As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkIlban As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkAll As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkTerm As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents grpTerm As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents EndDate As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents StartDate As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents SuperTabItem2 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents cmdConv As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdExit As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkAuth As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkProgram As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents chkNt As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkMRForm As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents rtxtForm As DevComponents.DotNetBar.Controls.RichTextBoxEx
    Friend WithEvents sprAttribute As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprAttribute_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents sprForm As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprForm_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents imgForm As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents chkPiInfo As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkBaseList As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkTblConv As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkCashYong As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkReConv As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents txtSelChart As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents chkSelfChart As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkLtcConv As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkyyRequest As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chk신검사실변환 As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chk신검사실변환완료 As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkMrf As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents btnAuth As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnProgram As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Panel2 As Panel
    Friend WithEvents dtiGumsaEymd As DateTimePicker
    Friend WithEvents dtiGumsaSymd As DateTimePicker
    Friend WithEvents chkCaptureConv As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkVersionConv As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents TTCapture As ToolTip
    Friend WithEvents chkCovidPCR As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkCovidsinsok As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkConvJegoSetup As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents txtMrf As TextBox
    Friend WithEvents btnMrf As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Label1 As Label
    Friend WithEvents btnFormList As DevComponents.DotNetBar.ButtonX
    Friend WithEvents sprFormList As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprFormList_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents chkSusulConv As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents chkAddConv As DevComponents.DotNetBar.Controls.CheckBoxX

End Class
