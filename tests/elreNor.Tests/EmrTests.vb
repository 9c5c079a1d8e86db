Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Imports FarPoint.Win.Spread

' The 기본 tab's EMR and clinic-data jobs: form designs (서식 변환), per-chart EMR forms (차트별서식
' 압축변환 and the form list), privacy-consent forms, the lab conversion, captured images and the
' surgery schedule. Each runs alone on rows the test makes.
Public Class EmrTests
    ''' <summary>
    ''' The tests compare the whole list of message-box texts that Ui.Run collected with {Done}, so
    ''' any extra box, such as an error, fails the test even when the data comes out right.
    ''' </summary>
    Private Const Done As String = "변환이 모두 완료되었습니다."
    ''' <summary>
    ''' Shared form code. EmrFormRows also puts it into the per-form table name, emrf0000000403.
    ''' </summary>
    Private Const Code As String = "0000000403"
    ' A field as the form designer stores it: 1-based position, HTML type, a value.
    Private Const FieldXml As String = "<F{0}><tx이름 Type=""HTMLINPUTELEMENT"" Value=""홍길동"" InputType=""TEXT"" Row=""3"" Col=""2"" Size=""10"" /></F{0}>"

    ''' <summary>Opens the program, ticks only boxes on the 기본 tab, presses 변환; returns the messages.</summary>
    Private Shared Function Run(ParamArray boxes As String()) As List(Of String)
        ' Ui.Open shows the form on the one UI thread that Ui keeps. The Finally hides and
        ' disposes the form even when Convert throws, so the next test starts without it.
        Dim frm = Ui.Open()
        Try
            Return Convert(frm, boxes)
        Finally
            Ui.Dispose(frm)
        End Try
    End Function

    ''' <summary>
    ''' Kept apart from Run so a test can inspect or change the open form before the conversion, and
    ''' check it afterwards, all on the same form.
    ''' </summary>
    Private Shared Function Convert(frm As frmConv, ParamArray boxes As String()) As List(Of String)
        ' Without this, jobs that the designer ticks, such as chkTblConv, would run as well. They
        ' could show boxes or need tables that these tests never create.
        Ui.Untick(frm)
        ' Tab 0 is the 기본 tab. With no boxes given, only the boxes the form itself ticked on
        ' opening are run. PiInfoConvTickedBySetupRewritesConsentForms relies on this.
        Return Ui.Convert(frm, 0, boxes)
    End Function

    ''' <summary>A sheet file as FpSpread saves it, holding text in its first cell.</summary>
    Private Shared Function SheetFile(text As String) As Byte()
        Dim spread As New FpSpread()
        spread.Sheets.Count = 1
        spread.ActiveSheet.RowCount = 2
        spread.ActiveSheet.ColumnCount = 2
        spread.ActiveSheet.Cells(0, 0).Value = text
        ' Each call reuses this fixed file name and overwrites it. SheetText and the image-cell
        ' test use the same file.
        Dim file = Path.Combine(Path.GetTempPath(), "emrtests.ss7")
        spread.Save(file, False)
        Return IO.File.ReadAllBytes(file)
    End Function

    ''' <summary>The first cell's text of a GZip-compressed sheet file.</summary>
    Private Shared Function SheetText(compressed As Object) As String
        Dim file = Path.Combine(Path.GetTempPath(), "emrtests.ss7")
        ' The stored blob is GZip data, so it is inflated back into the plain sheet file before
        ' FpSpread can open it.
        IO.File.WriteAllBytes(file, Unzip(compressed))
        Dim spread As New FpSpread()
        spread.Open(file)
        Return spread.ActiveSheet.GetText(0, 0)
    End Function

    ''' <summary>
    ''' The value arrives as Object because it comes from a DataRow. A DBNull would fail the cast,
    ''' so callers check IsDBNull before calling this.
    ''' </summary>
    Private Shared Function Unzip(compressed As Object) As Byte()
        Using src As New GZipStream(New MemoryStream(CType(compressed, Byte())), CompressionMode.Decompress), dst As New MemoryStream()
            src.CopyTo(dst)
            Return dst.ToArray()
        End Using
    End Function

    ''' <summary>The attributes of the field element of a rewritten form XML.</summary>
    Private Shared Function Field(xml As String, code As String) As XmlElement
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        ' The root element must be "F" plus the form code, matching the <F{0}> wrapper in
        ' FieldXml.
        Assert.Equal("F" & code, doc.DocumentElement.Name)
        ' Returns Nothing when the root has no child. The carry-over tests rely on this to assert
        ' with Assert.Null that no earlier field was copied in.
        Return CType(doc.DocumentElement.FirstChild, XmlElement)
    End Function

    Private Shared Sub AssertConvertedField(xml As String, code As String)
        Dim f = Field(xml, code)
        ' Worked from FieldXml: Type goes from HTMLINPUTELEMENT to TEXT, Value goes from 홍길동 to
        ' "", Row goes from 3 to 2, Col goes from 2 to 1, and Size stays 10. GetAttribute gives ""
        ' for a missing attribute, so a dropped Value also passes.
        Assert.Equal({"tx이름", "TEXT", "TEXT", "", "2", "1", "10"},
                     {"Name", "Type", "InputType", "Value", "Row", "Col", "Size"}.Select(Function(a) f.GetAttribute(a)))
    End Sub

    Private Shared Sub MrForm(etc3 As String)
        ' Only mrf_xml and mrf_file keep the types written here. mrf_code and mrf_etc3 become
        ' VARCHAR NOT NULL DEFAULT ''. The tests pass "" for a form the job should take and "2"
        ' for one it should leave.
        Db.Table(Db.Emr, "mrform", "mrf_code", "mrf_xml TEXT", "mrf_file LONGBLOB", "mrf_etc3")
        Db.Insert(Db.Emr, "mrform", "mrf_code", Code, "mrf_xml", String.Format(FieldXml, Code), "mrf_file", SheetFile("이름"), "mrf_etc3", etc3)
    End Sub

    Private Shared Sub EmrForms()
        ' ecf_auto is the key that rows of emrf<code> point back to through emrf_ecfauto. The
        ' table has no AUTO_INCREMENT, so tests insert it themselves.
        Db.Table(Db.Emr, "emrchartforms", "ecf_auto INT", "ecf_mrfcode", "ecf_mrfname", "ecf_etc3")
    End Sub

    Private Shared Sub EmrFormRows(code As String)
        ' Both blobs are nullable, so a chart-form row can have no image at all.
        Db.Table(Db.Emr, "emrf" & code, "emrf_ecfauto INT", "emrf_dup INT", "emrf_image LONGBLOB NULL", "emrf_file LONGBLOB NULL")
    End Sub

    <Fact>
    Public Sub MrFormConvRewritesDesignAndSheetAndMarksForm()
        Db.Reset()
        Db.Legacy("setup")
        ' With this setup row in place, the test expects chkMRForm to be visible on the opened
        ' form.
        Db.Insert(Db.Clinic, "setup", "su_kwamok", "00", "su_no", "153", "su_value", "Y")
        MrForm("")
        Dim frm = Ui.Open()
        Try
            Assert.True(Ui.Find(Of CheckBox)(frm, "chkMRForm").Visible)
            Assert.Equal({Done}, Convert(frm, "chkMRForm"))
        Finally
            Ui.Dispose(frm)
        End Try
        Dim row = Db.Rows(Db.Emr, "SELECT mrf_xml, mrf_file, mrf_etc3 FROM mrform").Rows(0)
        ' After the job, mrf_etc3 is "2". The design is rewritten as AssertConvertedField checks.
        ' The sheet comes back GZip-compressed and still holds 이름.
        Assert.Equal("2", CStr(row("mrf_etc3")))
        AssertConvertedField(CStr(row("mrf_xml")), Code)
        Assert.Equal("이름", SheetText(row("mrf_file")))
    End Sub

    <Fact>
    Public Sub MrfConvCompressesChartFormBlobsAndMarksForm()
        Db.Reset()
        EmrForms()
        EmrFormRows(Code)
        ' ecf_auto 7 ties both emrf rows below to this one chart form, so one mark covers them.
        Db.Insert(Db.Emr, "emrchartforms", "ecf_auto", 7, "ecf_mrfcode", Code, "ecf_mrfname", "경과기록", "ecf_etc3", "")
        Db.Insert(Db.Emr, "emrf" & Code, "emrf_ecfauto", 7, "emrf_dup", 1, "emrf_image", New Byte() {1, 2, 3}, "emrf_file", SheetFile("첫째"))
        ' A NULL image checks that the job leaves a missing image NULL instead of compressing it.
        Db.Insert(Db.Emr, "emrf" & Code, "emrf_ecfauto", 7, "emrf_dup", 2, "emrf_image", DBNull.Value, "emrf_file", SheetFile("둘째"))
        Assert.Equal({Done}, Run("chkMrf"))
        Assert.Equal("2", CStr(Db.Rows(Db.Emr, "SELECT ecf_etc3 FROM emrchartforms").Rows(0)(0)))
        Dim rows = Db.Rows(Db.Emr, $"SELECT emrf_image, emrf_file FROM emrf{Code} ORDER BY emrf_dup").Rows
        ' The image bytes {1,2,3} are not a sheet. They must come back from Unzip byte for byte,
        ' so the job compresses them as raw data.
        Assert.Equal(New Byte() {1, 2, 3}, Unzip(rows(0)("emrf_image")))
        Assert.Equal("첫째", SheetText(rows(0)("emrf_file")))
        Assert.True(IsDBNull(rows(1)("emrf_image")))
        Assert.Equal("둘째", SheetText(rows(1)("emrf_file")))
    End Sub

    <Fact>
    Public Sub FormListListsFormsHeaderClickTicksAllAndMrfConvertsTickedOnly()
        Db.Reset()
        EmrForms()
        For Each c In {"0000000001", "0000000002"}
            EmrFormRows(c)
        Next
        ' Setup: auto 1 uses code 0000000002. Autos 2 and 3 share 0000000001 and are marked "" and
        ' "0". Auto 4 is marked "2" and has no emrf table.
        Db.Insert(Db.Emr, "emrchartforms", "ecf_auto", 1, "ecf_mrfcode", "0000000002", "ecf_mrfname", "수술동의서", "ecf_etc3", "")
        Db.Insert(Db.Emr, "emrchartforms", "ecf_auto", 2, "ecf_mrfcode", "0000000001", "ecf_mrfname", "경과기록", "ecf_etc3", "")
        Db.Insert(Db.Emr, "emrchartforms", "ecf_auto", 3, "ecf_mrfcode", "0000000001", "ecf_mrfname", "경과기록", "ecf_etc3", "0")
        Db.Insert(Db.Emr, "emrchartforms", "ecf_auto", 4, "ecf_mrfcode", "0000000003", "ecf_mrfname", "완료서식", "ecf_etc3", "2")
        For Each a In {1, 2, 3}
            Db.Insert(Db.Emr, "emrf" & If(a = 1, "0000000002", "0000000001"), "emrf_ecfauto", a, "emrf_dup", 1, "emrf_file", SheetFile("x"))
        Next
        Dim frm = Ui.Open()
        Try
            Dim spr = Ui.Find(Of FpSpread)(frm, "sprFormList")
            Dim sheet As SheetView = Nothing
            ' The lambda captures the variable sheet, so it sees the value assigned inside Ui.Run
            ' later. A cell that was never ticked holds Nothing, and CBool turns that into False.
            Dim ticks As Func(Of Boolean()) = Function() Enumerable.Range(0, sheet.RowCount).Select(Function(r) CBool(sheet.Cells(r, 0).Value)).ToArray()
            ' The click and the read of ActiveSheet run on the UI thread, which owns the spread.
            Ui.Run(Sub()
                       Ui.Find(Of Button)(frm, "btnFormList").PerformClick()
                       sheet = spr.ActiveSheet
                   End Sub)
            ' The list groups by form code: autos 2 and 3 make one row with a count of 2. The
            ' "2"-marked auto 4 is left out. The rows are ordered by code, with column 0 holding
            ' the tick.
            Assert.Equal(2, sheet.RowCount)
            Assert.Equal({"0000000001", "경과기록", "2", "0000000002", "수술동의서", "1"},
                         {0, 1}.SelectMany(Function(r) {1, 2, 3}.Select(Function(c) sheet.GetText(r, c))))

            ' The first header click ticks every row and the second clears them again.
            Ui.Run(Sub() HeaderClick(spr))
            Assert.Equal({True, True}, ticks())
            Ui.Run(Sub() HeaderClick(spr))
            Assert.Equal({False, False}, ticks())

            Ui.Run(Sub()
                       ' Only the 0000000002 row is ticked before btnMrf is pressed, so only that
                       ' form's chart forms should be converted.
                       sheet.Cells(1, 0).Value = True
                       Ui.Find(Of Button)(frm, "btnMrf").PerformClick()
                   End Sub)
        Finally
            Ui.Dispose(frm)
        End Try
        ' Ordered by ecf_auto: auto 1 becomes "2". The unticked autos 2 and 3 keep "" and "0".
        ' Auto 4 keeps its earlier "2".
        Assert.Equal({"2", "", "0", "2"}, Db.Rows(Db.Emr, "SELECT ecf_etc3 FROM emrchartforms ORDER BY ecf_auto").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
    End Sub

    ''' <summary>A left click on the header of column "C", through the control's own mouse handling.</summary>
    Private Shared Sub HeaderClick(spr As FpSpread)
        Dim sheet = spr.ActiveSheet
        ' x lies 2 px right of the row header, if one is shown, and y lies 2 px down. This puts
        ' the point inside the column-header strip at the left edge of the first column.
        Dim x = If(sheet.RowHeader.Visible, CInt(sheet.RowHeader.Columns.Get(0).Width), 0) + 2
        ' OnMouseClick is protected, so it is reached through reflection. That way the spread's
        ' own click handling runs without a real mouse.
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(spr, {New MouseEventArgs(MouseButtons.Left, 1, x, 2, 0)})
    End Sub

    ' Forms already marked are left alone, so a rerun neither shifts field positions again nor compresses twice;
    ' a chart form without rows stays unmarked.
    <Fact>
    Public Sub FormConversionsLeaveMarkedForms()
        Db.Reset()
        MrForm("2")
        EmrForms()
        EmrFormRows(Code)
        ' Each pair is ecf_auto and ecf_etc3. Autos 1 and 2 are already marked "1" and "2". Auto 3
        ' is unmarked but has no rows in the form table.
        For Each r In {New Object() {1, "1"}, New Object() {2, "2"}, New Object() {3, ""}}
            Db.Insert(Db.Emr, "emrchartforms", "ecf_auto", r(0), "ecf_mrfcode", Code, "ecf_etc3", r(1))
        Next
        For Each a In {1, 2}
            ' {9} is neither GZip nor a sheet. If either job touched these blobs, the bytes would
            ' not match afterwards.
            Db.Insert(Db.Emr, "emrf" & Code, "emrf_ecfauto", a, "emrf_dup", 1, "emrf_image", New Byte() {9}, "emrf_file", New Byte() {9})
        Next
        ' Both jobs run in one press. A lone Done shows that neither job met the marked forms'
        ' unreadable blobs.
        Assert.Equal({Done}, Run("chkMRForm", "chkMrf"))
        Assert.Equal(String.Format(FieldXml, Code), CStr(Db.Rows(Db.Emr, "SELECT mrf_xml FROM mrform").Rows(0)(0)))
        Assert.Equal({"1", "2", ""}, Db.Rows(Db.Emr, "SELECT ecf_etc3 FROM emrchartforms ORDER BY ecf_auto").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
        For Each row As DataRow In Db.Rows(Db.Emr, $"SELECT emrf_image, emrf_file FROM emrf{Code}").Rows
            Assert.Equal(New Byte() {9}, CType(row("emrf_image"), Byte()))
            Assert.Equal(New Byte() {9}, CType(row("emrf_file"), Byte()))
        Next
    End Sub

    ' A form never flagged (mrf_etc3 NULL) is converted; a form with no design or sheet after it keeps none of the
    ' first form's fields or sheet.
    <Fact>
    Public Sub MrFormConvTakesUnflaggedFormsAndCarriesNothingOver()
        Db.Reset()
        ' Unlike MrForm, every column here is nullable. An omitted column is therefore stored as
        ' NULL, not "".
        Db.Table(Db.Emr, "mrform", "mrf_code", "mrf_xml TEXT NULL", "mrf_file LONGBLOB NULL", "mrf_etc3 VARCHAR(1) NULL")
        Db.Insert(Db.Emr, "mrform", "mrf_code", Code, "mrf_xml", String.Format(FieldXml, Code), "mrf_file", SheetFile("이름"))
        ' This form has only a code: design, sheet and flag are all NULL.
        Db.Insert(Db.Emr, "mrform", "mrf_code", "0000000404")
        Assert.Equal({Done}, Run("chkMRForm"))
        Dim rows = Db.Rows(Db.Emr, "SELECT mrf_xml, mrf_file, mrf_etc3 FROM mrform ORDER BY mrf_code").Rows
        AssertConvertedField(CStr(rows(0)("mrf_xml")), Code)
        ' Both forms get the "2" mark, including the one with nothing to rewrite.
        Assert.Equal({"2", "2"}, rows.Cast(Of DataRow).Select(Function(r) r("mrf_etc3").ToString()))
        ' The second form's XML must be an empty F0000000404 root, so nothing from the first form
        ' was reused.
        Assert.Null(Field(CStr(rows(1)("mrf_xml")), "0000000404"))
        Assert.True(IsDBNull(rows(1)("mrf_file")))
    End Sub

    Private Shared Sub IlbanForms()
        ' form_etc1 is the only nullable text column, so tests can pass DBNull for a form never
        ' flagged. form_xml TEXT and form_form LONGBLOB keep their own types.
        Db.Table(Db.Clinic, "ilbanform", "form_gubun", "form_etc1 VARCHAR(10) NULL", "form_indate", "form_code", "form_dup", "form_xml TEXT", "form_form LONGBLOB")
    End Sub

    Private Shared Sub IlbanForm(code As String, etc1 As Object, indate As String)
        ' Every test form uses form_gubun 100 and form_dup 1, with the shared field and a sheet
        ' holding 동의.
        Db.Insert(Db.Clinic, "ilbanform", "form_gubun", "100", "form_etc1", etc1, "form_indate", indate, "form_code", code, "form_dup", "1",
                  "form_xml", String.Format(FieldXml, code), "form_form", SheetFile("동의"))
    End Sub

    <Fact>
    Public Sub PiInfoConvTickedBySetupRewritesConsentForms()
        Db.Reset()
        Db.Legacy("setup")
        Db.Insert(Db.Clinic, "setup", "su_kwamok", "00", "su_no", "137", "su_value", "Y")
        IlbanForms()
        IlbanForm("0000000100", DBNull.Value, "20240101")
        Dim frm = Ui.Open()
        Try
            ' With setup 00/137 set to Y, the form ticks chkPiInfo by itself. Convert(frm)
            ' therefore ticks nothing more, and the job still runs.
            Assert.True(Ui.Find(Of CheckBox)(frm, "chkPiInfo").Checked)
            Assert.Equal({Done}, Convert(frm))
        Finally
            Ui.Dispose(frm)
        End Try
        Dim row = Db.Rows(Db.Clinic, "SELECT form_xml, form_etc1 FROM ilbanform").Rows(0)
        ' A NULL form_etc1 counts as unconverted, and the job sets it to "1".
        Assert.Equal("1", CStr(row("form_etc1")))
        AssertConvertedField(CStr(row("form_xml")), "0000000100")
    End Sub

    ' Once some form is converted, only unconverted forms dated up to the newest converted one are taken.
    <Fact>
    Public Sub PiInfoConvTakesOnlyFormsNoNewerThanNewestConverted()
        Db.Reset()
        IlbanForms()
        ' Form 101 is the only converted one, dated 20200101. Form 102, dated 20190101, is older
        ' and gets converted to "1". Form 103, dated 20210101, is newer and stays "0".
        IlbanForm("0000000101", "1", "20200101")
        IlbanForm("0000000102", "0", "20190101")
        IlbanForm("0000000103", "0", "20210101")
        Assert.Equal({Done}, Run("chkPiInfo"))
        Assert.Equal({"1", "1", "0"}, Db.Rows(Db.Clinic, "SELECT form_etc1 FROM ilbanform ORDER BY form_code").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
        ' Form 103 keeps Value 홍길동, which the rewrite would have emptied, so its design was not
        ' touched.
        Assert.Equal("홍길동", Field(Db.Scalar("SELECT form_xml FROM ilbanform WHERE form_code = '0000000103'"), "0000000103").GetAttribute("Value"))
    End Sub

    ' The sheet goes back with each empty cell that has a background image turned into an image cell (one without
    ' stays); a form with no design and no sheet is converted too and keeps none of the form before it.
    <Fact>
    Public Sub PiInfoConvWritesImageCellsBackAndTakesFormsWithoutDesign()
        Db.Reset()
        IlbanForms()
        Dim spread As New FpSpread()
        spread.Sheets.Count = 1
        spread.ActiveSheet.RowCount = 1
        spread.ActiveSheet.ColumnCount = 2
        spread.ActiveSheet.Cells(0, 0).CellType = New CellType.EmptyCellType()
        ' Both cells are empty cell types. Only cell (0,1) carries a 2x2 background image.
        spread.ActiveSheet.Cells(0, 1).CellType = New CellType.EmptyCellType With {.BackgroundImage = New FarPoint.Win.Picture With {.Image = New System.Drawing.Bitmap(2, 2)}}
        Dim file = Path.Combine(Path.GetTempPath(), "emrtests.ss7")
        spread.Save(file, False)
        ' form_etc1 is omitted and stored as NULL, which marks the form as unconverted.
        Db.Insert(Db.Clinic, "ilbanform", "form_gubun", "100", "form_indate", "20240102", "form_code", "0000000100", "form_dup", "1",
                  "form_xml", String.Format(FieldXml, "0000000100"), "form_form", IO.File.ReadAllBytes(file))
        ' Only key columns are given, so form_xml and form_form stay NULL.
        Db.Insert(Db.Clinic, "ilbanform", "form_gubun", "100", "form_indate", "20240101", "form_code", "0000000101", "form_dup", "1")
        Assert.Equal({Done}, Run("chkPiInfo"))
        Dim rows = Db.Rows(Db.Clinic, "SELECT form_xml, form_form, form_etc1 FROM ilbanform ORDER BY form_code").Rows
        ' The bytes are opened as they are, without Unzip, so the consent job stores the sheet
        ' uncompressed.
        IO.File.WriteAllBytes(file, CType(rows(0)("form_form"), Byte()))
        spread.Open(file)
        ' Compares the cell types' names: the cell without an image stays EmptyCellType.
        Assert.Equal({"EmptyCellType", "ImageCellType"}, {0, 1}.Select(Function(c) spread.ActiveSheet.Cells(0, c).CellType.ToString()))
        Assert.Equal({"1", "1"}, rows.Cast(Of DataRow).Select(Function(r) r("form_etc1").ToString()))
        Assert.Null(Field(CStr(rows(1)("form_xml")), "0000000101"))
        Assert.True(IsDBNull(rows(1)("form_form")))
    End Sub

    <Fact>
    Public Sub LabConvRunsThroughCspDataMng()
        Db.Reset()
        Dim frm = Ui.Open()
        Try
            Assert.Equal({Done}, Convert(frm, "chk신검사실변환"))
            Assert.Equal("신검사실 변환이 완료되었습니다.", Ui.Find(Of Control)(frm, "Bar").Text)
        Finally
            Ui.Dispose(frm)
        End Try
    End Sub

    ''' <summary>
    ''' Source folder for capture images, kept in the temp folder outside the program folder.
    ''' </summary>
    Private Shared ReadOnly CapSource As String = Path.Combine(Path.GetTempPath(), "elrenor-capture")

    ''' <summary>Sets [Database] CapDir in the program's eSetup.ini.</summary>
    Private Shared Sub SetCapDir(value As String)
        Dim ini = Path.Combine(Db.Folder, "eSetup.ini")
        ' Replaces the rest of the CapDir line only, because .* stops at the line end. The ini
        ' must already hold a CapDir= line for anything to change.
        File.WriteAllText(ini, Regex.Replace(File.ReadAllText(ini), "CapDir=.*", "CapDir=" & value))
    End Sub

    ''' <summary>One capture of chart 12345 on 20210315, and its source image file when image is given.</summary>
    Private Shared Sub Capture(no As String, image As Byte())
        ' Every capture shares chart, type, date, gubun and etc, and only cap_no differs. The
        ' converted cap_path is expected to be the copy's path, not this value.
        Db.Insert(Db.Clinic, "cap", "cap_chart", "12345", "cap_yuhyung", "1", "cap_ymd", "20210315", "cap_gubun", "1", "cap_etc", "01", "cap_no", no, "cap_path", "C:/cap/a.jpg")
        If image IsNot Nothing Then WriteImage(no, image)
    End Sub

    Private Shared Sub WriteImage(no As String, image As Byte())
        Directory.CreateDirectory(Path.Combine(CapSource, "2021", "01"))
        ' The name is chart, then date, then cap_no padded to 3 digits. For example "7" gives
        ' 1234520210315007.jpg, the same name expected for the copy.
        File.WriteAllBytes(Path.Combine(CapSource, "2021", "01", "1234520210315" & no.PadLeft(3, "0"c) & ".jpg"), image)
    End Sub

    Private Shared Sub PrepareCapture()
        Db.Reset()
        ' Both folders are removed so that files from an earlier test cannot stand in for images
        ' this test did not write.
        If Directory.Exists(CapSource) Then Directory.Delete(CapSource, True)
        If Directory.Exists(Path.Combine(Db.Folder, "CAPTURE")) Then Directory.Delete(Path.Combine(Db.Folder, "CAPTURE"), True)
        Db.Table(Db.Clinic, "cap", "cap_chart", "cap_yuhyung", "cap_ymd", "cap_gubun", "cap_etc", "cap_no", "cap_path")
        ' The cap2021 row is expected to carry this row's ca_auto, 41, as cap_caauto. The ca row
        ' matches the capture on every shared field.
        Db.Table(Db.Clinic, "ca", "ca_auto INT AUTO_INCREMENT PRIMARY KEY", "ca_chart", "ca_yuhyung", "ca_ymd", "ca_gubun", "ca_etc")
        Db.Insert(Db.Clinic, "ca", "ca_auto", 41, "ca_chart", "12345", "ca_yuhyung", "1", "ca_ymd", "20210315", "ca_gubun", "1", "ca_etc", "01")
    End Sub

    <Fact>
    Public Sub CaptureConvCopiesImageIntoYearTable()
        PrepareCapture()
        Capture("7", New Byte() {1, 2, 3, 4})
        ' The finally step empties CapDir again. The no-CapDir test relies on finding it empty.
        SetCapDir(CapSource.Replace("/", "\"))
        Try
            Assert.Equal({Done}, Run("chkCaptureConv"))
        Finally
            SetCapDir("")
        End Try
        Dim copy = Path.Combine(Db.Folder, "CAPTURE", "2021", "01", "1234520210315007.jpg")
        ' The copy goes under the program folder's CAPTURE tree, and the bytes are copied
        ' unchanged.
        Assert.Equal(New Byte() {1, 2, 3, 4}, File.ReadAllBytes(copy))
        Dim row = Db.Rows(Db.Clinic, "SELECT * FROM cap2021").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"41", "12345", "1", "20210315", "1", "01", "7", copy.Replace("\", "/")},
                     {"cap_caauto", "cap_chart", "cap_yuhyung", "cap_ymd", "cap_gubun", "cap_etc", "cap_no", "cap_path"}.Select(Function(c) row(c).ToString()))
        ' cap_image holds the same bytes, GZip-compressed.
        Assert.Equal(New Byte() {1, 2, 3, 4}, Unzip(row("cap_image")))
        ' cap was created without a cap_conv column, so the job has to add it before marking the
        ' capture Y.
        Assert.Equal("Y", Db.Scalar("SELECT cap_conv FROM cap"))
    End Sub

    <Fact>
    Public Sub CaptureConvWithoutCapDirShowsSettingMessage()
        PrepareCapture()
        Capture("7", Nothing)
        Dim boxes = Run("chkCaptureConv")
        ' The setting message comes first and then Done, so the run goes on to its end. No cap2021
        ' table is created.
        Assert.Equal(2, boxes.Count)
        Assert.StartsWith("캡처 환경설정", boxes(0))
        Assert.Equal(Done, boxes(1))
        Assert.Equal("0", Db.Scalar("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = 'cs2002' AND TABLE_NAME = 'cap2021'"))
    End Sub

    ' A capture whose image file is missing stays unconverted; one already in its year table is not written again.
    <Fact>
    Public Sub CaptureConvSkipsMissingImagesAndCapturesAlreadyConverted()
        PrepareCapture()
        Capture("7", New Byte() {1})
        Capture("8", Nothing)
        SetCapDir(CapSource.Replace("/", "\"))
        Try
            Assert.Equal({Done}, Run("chkCaptureConv"))
            ' Capture 8 has no source file, so it keeps "" and adds no row.
            Assert.Equal({"Y", ""}, Db.Rows(Db.Clinic, "SELECT cap_conv FROM cap ORDER BY cap_no").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
            Assert.Equal("1", Db.Scalar("SELECT COUNT(*) FROM cap2021"))

            ' Clears the flags and deletes the copies, then writes different bytes for 7. A second
            ' conversion would show up as {2}.
            Db.Exec(Db.Clinic, "UPDATE cap SET cap_conv = ''")
            Directory.Delete(Path.Combine(Db.Folder, "CAPTURE"), True)
            WriteImage("7", New Byte() {2})
            Assert.Equal({Done}, Run("chkCaptureConv"))
        Finally
            SetCapDir("")
        End Try
        Assert.Equal(New Byte() {1}, Unzip(Db.Rows(Db.Clinic, "SELECT cap_image FROM cap2021").Rows(0)(0)))
        ' Capture 7 is already in cap2021, so the rerun neither rewrites its row nor marks it
        ' again.
        Assert.Equal("", Db.Scalar("SELECT cap_conv FROM cap WHERE cap_no = '7'"))
    End Sub

    <Fact>
    Public Sub SusulTblConvCopiesSurgeriesOnce()
        Db.Reset()
        Db.Legacy("setup")
        Db.Insert(Db.Clinic, "setup", "su_kwamok", "01", "su_no", "003", "su_value", "의원")
        Db.Table(Db.Clinic, "ot", "ot_chart", "ot_ymd", "ot_yuhyung", "ot_suname", "ot_stime", "ot_etime", "ot_doctor", "ot_room", "ot_susulmyung", "ot_memo")
        Dim cols = "saup chart yuhyung jinchal suname bohoja weibgu sex age birthday ibymd bscode gubun gubun2 y_symd y_stime y_eymd y_etime y_hour y_min symd stime eymd etime doctor doctorname nurse nursename room roomname jindanmyung susulmyung susulposition susulpositionname memo dc dcsayu inuser indate insign upuser update upsign dcuser dcdate dcsign m_symd m_stime m_eymd m_etime m_gubun m_doctor m_doctorname m_nurse m_nursename m_anesth m_anesthname m_memo h_symd h_stime h_eymd h_etime h_doctor h_doctorname h_nurse h_nursename asst1 asst2 scrubnurse circnurse drains spongecount biopsy conv"
        ' The operation table gets an auto key plus one VARCHAR(100) column for each name in cols,
        ' each defaulting to "".
        Db.Table(Db.Clinic, "operation", {"op_auto INT AUTO_INCREMENT PRIMARY KEY"}.Concat(cols.Split(" "c).Select(Function(c) "op_" & c & " VARCHAR(100) NOT NULL DEFAULT ''")).ToArray())
        Db.Insert(Db.Clinic, "ot", "ot_chart", "00000123", "ot_ymd", "20240105", "ot_stime", "0930", "ot_susulmyung", "충수절제술")
        Db.Insert(Db.Clinic, "ot", "ot_chart", "00000124", "ot_ymd", "20240106", "ot_stime", "1300", "ot_susulmyung", "편도절제술")
        ' Flattens five columns per row, in op_auto order, into one array to compare.
        Dim read = Function() Db.Rows(Db.Clinic, "SELECT op_saup, op_chart, op_symd, op_stime, op_susulmyung FROM operation ORDER BY op_auto").Rows.Cast(Of DataRow).
                       SelectMany(Function(r) r.ItemArray.Select(Function(v) v.ToString())).ToArray()
        Dim expected = {"01", "00000123", "20240105", "0930", "충수절제술", "01", "00000124", "20240106", "1300", "편도절제술"}
        Assert.Equal({Done}, Run("chkSusulConv"))
        Assert.Equal(expected, read())
        ' The second run must leave exactly the same two rows, so the schedule is not copied
        ' twice.
        Assert.Equal({Done}, Run("chkSusulConv"))
        Assert.Equal(expected, read())
    End Sub
End Class
