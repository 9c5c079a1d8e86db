' Converts stored form designs so each holds the current field layout: mrform rows not yet flagged
' '2', and ilbanform rows of form_gubun '100' not yet flagged '1'. For each row the XML field list
' goes to a temp file, is parsed into the sprAttribute grid with HTML element types renamed, and
' is then rebuilt from that grid as new XML with empty values. The sheet blob goes through sprForm
' and is saved back. The grid, rtxtForm and sprForm are shared between these steps, so they must
' run in that order for each row. The row is then flagged so a later run skips it. baseListConv
' also seeds the baselist code table.
Imports MySql.Data.MySqlClient
Imports System.Xml
Imports cspModCommon


Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm


#Region "메디칼차트 서식설계변환"

    Private Sub mrFormConv()

        Dim DtTmp As DataTable = Nothing
        Dim Sql As String = ""

        Try
            ' Only rows whose mrf_etc3 is not '2' are picked, and a NULL counts as not converted,
            ' so a rerun resumes with the forms that were not finished.
            Sql = " SELECT mrf_code, mrf_xml, mrf_file FROM mrform "
            Sql = Sql & "WHERE IFNULL(mrf_etc3, '') <> '2' "
            Sql = Sql & " ORDER BY mrf_code ASC"
            DtTmp = modCommon.My_SELECT(myCon, Sql, "emr")
        Catch ex As Exception
            ' A failed query logs the SQL text and converts nothing.
            modCommon.ErrLog2(Sql, False)
            Exit Sub
        End Try

        If DtTmp.Rows.Count = 0 Then
            DtTmp = Nothing
            Exit Sub
        End If

        Dim FormCode As String
        Dim XmlFile As String
        Dim NewXmlFile As String
        Dim FssFile As String
        Dim Sql2 As String = ""

        For Each row As DataRow In DtTmp.Rows

            Try

                FormCode = Trim(row("mrf_code") & "")

                ' Stale temp files from an earlier run or an earlier row are deleted first, so the
                ' Dir checks below only see files written for this row's own blobs.
                XmlFile = BasePath & "\temp\F" & FormCode & ".xml"
                If Dir(XmlFile) <> "" Then
                    Kill(XmlFile)
                End If

                FssFile = BasePath & "\temp\F" & FormCode & ".ss7"
                If Dir(FssFile) <> "" Then
                    Kill(FssFile)
                End If

                If IsDBNull(row("mrf_xml")) = False Then
                    ' BLOBLoad writes the XML text through rtxtForm to XmlFile; a null or blank
                    ' value leaves no file, which sends the row to the grid-clearing branch.
                    BLOBLoad(Me.rtxtForm, row("mrf_xml"), XmlFile, 0)
                End If

                If row.IsNull("mrf_file") = False Then
                    blobToFile(row("mrf_file"), FssFile)
                End If

                If Dir(XmlFile) <> "" Then
                    XmlPropertyLoad(FormCode, XmlFile)
                Else
                    ' A form with no design keeps no fields of the form before it.
                    Me.sprAttribute.ActiveSheet.ClearRange(0, 0, Me.sprAttribute.ActiveSheet.RowCount, Me.sprAttribute.ActiveSheet.ColumnCount, True)
                End If

                fileToSpread(FssFile)

                ' The grid just filled is written back over the same XmlFile, so the old XML is
                ' replaced by one built only from the grid.
                NewXmlFile = XmlPropertySave(XmlFile, FormCode)

                Me.rtxtForm.Text = ""
                ' Reloading the rewritten file puts the new XML into rtxtForm.Text, which is the
                ' text the UPDATE below stores.
                Me.rtxtForm.LoadFile(NewXmlFile, RichTextBoxStreamType.PlainText)

                Me.sprForm.Save(FssFile, False)

                ' Only a form that had a sheet gets one back: for any other, sprForm still holds the
                ' sheet of the form before it.
                If row.IsNull("mrf_file") = False AndAlso CType(row("mrf_file"), Byte()).Length > 0 Then
                    ' The sheet is stored passed through CompressByte, in a separate UPDATE from
                    ' the XML.
                    Sql2 = " UPDATE mrform" _
                         & " SET mrf_file = " & modCommon.Blob_To_Str(CompressByte(FssFile)) _
                         & " WHERE mrf_code = '" & MySqlHelper.EscapeString(FormCode) & "' "
                    modCommon.My_EXECUTE(myCon, Sql2, "emr")
                End If

                Sql2 = "UPDATE mrform SET "
                Sql2 = Sql2 & " mrf_xml = '" & MySqlHelper.EscapeString(Me.rtxtForm.Text) & "', "
                ' The XML and the '2' flag are written in one statement, so a row whose flag is
                ' set also has its new XML.
                Sql2 = Sql2 & " mrf_etc3 = '2' "
                Sql2 = Sql2 & " WHERE mrf_code = '" & MySqlHelper.EscapeString(FormCode) & "' "
                modCommon.My_EXECUTE(myCon, Sql2, "emr")
            Catch ex As Exception
                ' Any failure in this row, such as a missing XML attribute, is logged and the loop
                ' moves on to the next row without flagging it.
                modCommon.ErrLog2(ex.Message, True)
            End Try

            ' Keeps the form responsive during a long conversion.
            Application.DoEvents()
        Next
        DtTmp = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Returns False and writes nothing when the value is Nothing or only blanks. Otherwise the
    ''' text passes through the rich text box and is saved as plain text to BlobFile, so the caller
    ''' can test for the file with Dir.
    ''' </summary>
    Private Function BLOBLoad(ByVal rText As DevComponents.DotNetBar.Controls.RichTextBoxEx, ByVal sField As String, ByVal BlobFile As String, Optional ByVal BlobType As Integer = 0) As Boolean

        If sField Is Nothing Then
            BLOBLoad = False
            Exit Function
        ElseIf Trim(sField) = "" Then
            BLOBLoad = False
            Exit Function
        Else
            With rText
                .Text = ""
                .Text = sField
                If Trim(.Text) <> "" Then .SaveFile(BlobFile, RichTextBoxStreamType.PlainText)
            End With
            BLOBLoad = True
        End If

    End Function

    ''' <summary>
    ''' Fills sprAttribute with one row per child of the root element, which must be named "F" plus
    ''' the form code, matching what XmlPropertySave writes. Each child must carry Type, Value,
    ''' InputType, Row, Col and Size attributes; if one is missing, GetNamedItem returns Nothing and
    ''' reading InnerText throws.
    ''' </summary>
    Private Sub XmlPropertyLoad(ByVal mrfCode As String, ByVal XmlFile As String)

        Dim oNodes As XmlNodeList
        Dim elem As XmlElement
        Dim idx As Integer
        Dim atrb As FormAttribute = New FormAttribute

        With Me.sprAttribute.ActiveSheet
            If .RowCount > 0 Then .ClearRange(0, 0, .RowCount, .ColumnCount, True)
        End With

        Dim oDom = New XmlDocument
        oDom.Load(XmlFile)

        oNodes = oDom.SelectNodes("F" & mrfCode)
        If oNodes Is Nothing Then
            oNodes = Nothing
            Exit Sub
        End If

        With Me.sprAttribute.ActiveSheet

            ' Only the first matched root is read; the element name becomes the field name in
            ' column 0.
            For Each elem In oNodes(0).ChildNodes

                atrb.Type = ""
                atrb.Name = elem.Name
                atrb.Type = elem.Attributes.GetNamedItem("Type").InnerText
                atrb.Value = elem.Attributes.GetNamedItem("Value").InnerText
                atrb.inputType = elem.Attributes.GetNamedItem("InputType").InnerText

                atrb.Row = elem.Attributes.GetNamedItem("Row").InnerText
                atrb.Col = elem.Attributes.GetNamedItem("Col").InnerText
                atrb.Size = elem.Attributes.GetNamedItem("Size").InnerText

                atrb.xmlIndex = idx

                '변환 (HtmlInputType -> SpreadCellType)
                HTMLTypeToControlType(atrb.Type, atrb.inputType)

                ' Each field goes one row below the last row holding data, and the sheet grows by
                ' a row when that index reaches RowCount.
                idx = .GetLastNonEmptyRow(FarPoint.Win.Spread.NonEmptyItemFlag.Data) + 1
                If idx >= .RowCount Then .RowCount += 1

                .Cells(idx, 0).Value = atrb.Name
                .Cells(idx, 1).Value = atrb.Type

                .Cells(idx, 2).Value = atrb.inputType

                ' Row and Col are stored one lower than in the XML: Row="3" becomes 2 in the grid,
                ' and XmlPropertySave later writes that 2 unchanged.
                .Cells(idx, 3).Value = atrb.Row - 1
                .Cells(idx, 4).Value = atrb.Col - 1
                .Cells(idx, 5).Value = atrb.Size

                .Cells(idx, 6).Value = atrb.xmlIndex

            Next

        End With

        oNodes = Nothing


    End Sub


    ''' <summary>
    ''' Rebuilds the XML from sprAttribute rows 0 through the last row holding data, overwrites
    ''' XmlFile and returns that same path. Non-numeric Row, Col, Size or index cells become 0, and
    ''' every Value attribute is written empty.
    ''' </summary>
    Private Function XmlPropertySave(ByVal XmlFile As String, ByVal MrfCode As String)

        Dim oDom = New XmlDocument
        Dim instNode As XmlProcessingInstruction = oDom.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""ks_c_5601-1987"" ")
        ' On a new document Item(0) is Nothing, so InsertBefore simply adds the header as the
        ' first node, ahead of the root appended next.
        oDom.InsertBefore(instNode, oDom.ChildNodes.Item(0))

        Dim Section As XmlElement
        Dim Named As XmlElement

        Section = oDom.CreateElement("F" & MrfCode)
        oDom.AppendChild(Section)

        Dim atrb As FormAttribute = New FormAttribute

        With Me.sprAttribute.ActiveSheet
            For J As Integer = 0 To .GetLastNonEmptyRow(FarPoint.Win.Spread.NonEmptyItemFlag.Data)

                atrb.Name = Trim(.GetText(J, 0))
                atrb.Type = Trim(.GetText(J, 1))
                atrb.inputType = Trim(.GetText(J, 2))

                atrb.Row = 0
                If IsNumeric(.GetText(J, 3)) Then atrb.Row = .GetText(J, 3)

                atrb.Col = 0
                If IsNumeric(.GetText(J, 4)) Then atrb.Col = .GetText(J, 4)

                atrb.Size = 0
                If IsNumeric(.GetText(J, 5)) Then atrb.Size = .GetText(J, 5)

                atrb.xmlIndex = 0
                If IsNumeric(.GetText(J, 6)) Then atrb.xmlIndex = .GetText(J, 6)

                atrb.Value = ""

                ' The grid's name cell becomes the element name, so a blank name on a row before
                ' the last filled one makes CreateElement throw.
                Named = oDom.CreateElement(atrb.Name)
                Section.AppendChild(Named)

                InsertAttribute(oDom, Named, "Name", atrb.Name)
                InsertAttribute(oDom, Named, "Type", atrb.Type)
                InsertAttribute(oDom, Named, "InputType", atrb.inputType)

                InsertAttribute(oDom, Named, "Value", atrb.Value)

                InsertAttribute(oDom, Named, "Row", atrb.Row)
                InsertAttribute(oDom, Named, "Col", atrb.Col)
                InsertAttribute(oDom, Named, "Size", atrb.Size)

                Named = Nothing

            Next
        End With

        oDom.Save(XmlFile)

        Section = Nothing
        oDom = Nothing
        XmlPropertySave = XmlFile

    End Function


    ''' <summary>
    ''' Creates the attribute and attaches it; SetNamedItem replaces any attribute of the same name
    ''' already on the element.
    ''' </summary>
    Private Sub InsertAttribute(ByVal oDom As XmlDocument, ByVal oNode As XmlElement,
                            ByVal AttrName As String, ByVal AttrValue As String)

        Dim attr As XmlAttribute

        attr = oDom.CreateAttribute(AttrName)
        oNode.Attributes.SetNamedItem(attr)

        attr.Value = AttrValue

        attr = Nothing

    End Sub


    ''' <summary>
    ''' Renames the HTML DOM type names stored in the XML to the control names used in the grid,
    ''' changing both ByRef arguments. For example, HTMLINPUTELEMENT with input type "checkbox"
    ''' becomes CHECK and CHECK. Unknown types, and input elements with an unlisted input type, are
    ''' left unchanged.
    ''' </summary>
    Private Sub HTMLTypeToControlType(ByRef tType As String, ByRef InputType As String)

        Select Case UCase(tType)
            Case "HTMLPANELEMENT"
                tType = "LABEL"
                InputType = "LABEL"
            Case "HTMLINPUTELEMENT"
                Select Case UCase(InputType)
                    Case "CHECKBOX", "CHECK"
                        tType = "CHECK"
                        InputType = "CHECK"
                        Exit Sub
                    Case "TEXT", "HTMLINPUTELEMENT"
                        tType = "TEXT"
                        InputType = "TEXT"
                        Exit Sub
                    Case "RADIO"
                        tType = "RADIO"
                        InputType = "RADIO"
                        Exit Sub
                    Case "BUTTON"
                        tType = "BUTTON"
                        InputType = "BUTTON"
                        Exit Sub
                    Case Else
                End Select
            Case "HTMLTEXTAREAELEMENT"
                tType = "TEXTAREA"
                InputType = "TEXTAREA"
        End Select


    End Sub

#Region "기초코드변환"

    ''' <summary>
    ''' Creates the code table if it does not exist, then loads the fixed code lists keyed by group
    ''' (bl_gubun) and code.
    ''' </summary>
    Private Sub baseListConv()

        Dim Sql As String = ""

        Sql = " CREATE TABLE IF NOT EXISTS baselist ("
        Sql = Sql & " bl_gubun varchar(20) NOT NULL,"
        Sql = Sql & " bl_code varchar(20) NOT NULL,"
        Sql = Sql & " bl_myung varchar(20) NOT NULL,"
        Sql = Sql & " bl_user varchar(20) DEFAULT NULL,"

        Sql = Sql & " bl_etc1 varchar(255) DEFAULT NULL,"
        Sql = Sql & " bl_etc2 varchar(255) DEFAULT NULL,"
        Sql = Sql & " bl_etc3 varchar(255) DEFAULT NULL,"
        Sql = Sql & " bl_etc4 varchar(255) DEFAULT NULL,"
        Sql = Sql & " bl_etc5 varchar(255) DEFAULT NULL,"

        Sql = Sql & " PRIMARY KEY bl_gubun (bl_gubun, bl_code)"

        Sql = Sql & ") ENGINE=Aria Row_Format=PAGE Transactional=0 DEFAULT CHARSET=utf8; "

        ' The table is created with the Aria engine and non-transactional, so the statements that
        ' follow are not rolled back as a unit.
        modCommon.My_EXECUTE(myCon, Sql, WSREC.DBDir)

        ' REPLACE INTO overwrites any row with the same (bl_gubun, bl_code) key instead of failing
        ' on it, so running this again resets these names.
        Sql = "
        REPLACE INTO baselist(bl_gubun, bl_code, bl_myung, bl_user, bl_etc1, bl_etc2, bl_etc3, bl_etc4, bl_etc5) 
        values
        ('1', '04','보험','','','','','',''),
        ('1', '05','급여','','','','','',''),
        ('1', '06','일반','','','','','',''),
        ('1', '07','자보','','','','','',''),
        ('1', '08','산재','','','','','',''),
        ('1', '09','보험100','','','','','',''),
        ('2', '1','외래','','','','','',''),
        ('2', '2','퇴원','','','','','',''),
        ('2', '3','중간','','','','','',''),
        ('2', '4','보증금','','','','','',''),
        ('2', '5','환불','','','','','',''),
        ('2', '6','미수','','','','','',''),
        ('3', '1','심야2','','','','','',''),
        ('3', '2','정상','','','','','',''),
        ('3', '3','심야1','','','','','',''),
        ('4', '0','계속','','','','','',''),
        ('4', '1','분리','','','','','',''),
        ('4', '2','퇴원','','','','','',''),
        ('5', '1','1종','','','','','',''),
        ('5', '2','2종','','','','','',''),
        ('5', '4','행려','','','','','',''),
        ('5', '7','2종장애','','','','','',''),
        ('5', '9','외국인/노숙자','','','','','',''),
        ('6', ' ','월통합','','','','','',''),
        ('6', '0','월단위','','','','','',''),
        ('6', '1','1주차','','','','','',''),
        ('6', '2','2주차','','','','','',''),
        ('6', '3','3주차','','','','','',''),
        ('6', '4','4주차','','','','','',''),
        ('6', '5','5주차','','','','','',''),
        ('6', '6','6주차','','','','','',''),
        ('7', '0','일반','','','','','',''),
        ('7', '1','보완','','','','','',''),
        ('7', '2','추가','','','','','',''),
        ('8', '1','타유형협진','','','','','',''),
        ('8', '2','정신과협진','','','','','',''),
        ('8', '3','타상병협진','','','','','',''),
        ('8', '4','양한방협진','','','','','',''),
        ('8', '5','보훈일반질환','','','','','',''),
        ('8', '6','일반협진','','','','','',''),
        ('9', '1','공상진료','','','','','',''),
        ('9', '4','보훈(수급권자)','','','','','',''),
        ('9', '7','보훈(무자격자)','','','','','',''),
        ('9', '8','6.25 예비역','','','','','',''),
        ('9', '9','군인공무원','','','','','',''),
        ('9', 'C','차상위본인부담경감대상자','','','','','',''),
        ('9', 'E','차상위2종(만성질환,18세미만)','','','','','',''),
        ('9', 'F','차상위2종장애(만성질환,18세미만)','','','','','',''),
        ('9', 'H','희귀난치성질환 지원대상자','','','','','',''),
        ('9', 'G','긴급복지의료 지원대상자','','','','','',''),
        ('10','01','일반식','','','','','',''),
        ('10','02','치료식','','','','','',''),
        ('10','03','산모식','','','','','',''),
        ('10','04','완제품','','','','','',''),
        ('10','05','멸균식','','','','','',''),
        ('10','06','분유','','','','','',''),
        ('10','07','보호자식대','','','','','',''),
        ('10','08','기타식','','','','','','')  "
        modCommon.My_EXECUTE(myCon, Sql, WSREC.DBDir)

        Sql = "
DELETE FROM baselist WHERE bl_gubun = '청구' AND bl_code = '테스트' "

        ' Removes one named row from the 청구 group, if present, after the seed rows are in place.
        modCommon.My_EXECUTE(myCon, Sql, WSREC.DBDir)


    End Sub

#End Region


    ''' <summary>
    '''  개인병원정보 설정정보 리소스 변환
    ''' </summary>
    ''' <param name="DBName"></param>
    ''' <param name="TbName"></param>
    ''' <remarks></remarks>
    Private Sub PiInfoConv(ByVal DBName As String, ByVal TbName As String)

        Dim DtTmp As DataTable = Nothing
        Dim Sql As String = ""

        If TableExist(myCon, "", WSREC.DBDir, "ilbanform", False) Then
            Try
                Dim formSetDate As String = ""

                ' The newest form_indate among already converted rows (form_etc1 = '1') sets an
                ' upper date bound for the next query; if no row is converted yet, there is no
                ' bound.
                Sql = " SELECT * FROM ilbanform "
                Sql = Sql & " WHERE form_gubun = '100' "
                Sql = Sql & " AND form_etc1 = '1' "
                Sql = Sql & " ORDER BY form_indate DESC "

                DtTmp = modCommon.My_SELECT(myCon, Sql, WSREC.DBDir)

                If DtTmp.Rows.Count > 0 Then
                    formSetDate = Trim(DtTmp.Rows(0)("form_indate") & "")
                End If

                Sql = " SELECT * FROM ilbanform "
                Sql = Sql & " WHERE form_gubun = '100' "
                Sql = Sql & " AND IFNULL(form_etc1, '0') <> '1' "
                ' With a bound, only unconverted rows dated on or before the newest converted row
                ' are taken; rows dated after it stay untouched.
                If formSetDate <> "" Then Sql = Sql & " AND form_indate <= '" & MySqlHelper.EscapeString(formSetDate) & "' "
                Sql = Sql & " ORDER BY form_indate DESC"

                DtTmp = modCommon.My_SELECT(myCon, Sql, WSREC.DBDir)

            Catch ex As Exception
                modCommon.ErrLog2(Sql + vbCrLf + ex.Message, True)
                Exit Sub
            End Try

            If DtTmp.Rows.Count = 0 Then
                DtTmp = Nothing
                Exit Sub
            End If

            Bar.Value = 0
            ' The progress bar counts one step per selected row.
            Bar.Maximum = DtTmp.Rows.Count

            Dim FormCode As String
            Dim FormDup As String
            Dim XmlFile As String
            Dim NewXmlFile As String
            Dim FssFile As String

            For Each row As DataRow In DtTmp.Rows

                '파일 설치 테이블.Form
                FormCode = Trim(row("form_code") & "")
                ' A row is identified by form_code plus form_dup, and both are used in the UPDATE
                ' below.
                FormDup = Trim(row("form_dup"))

                XmlFile = BasePath & "\temp\F" & FormCode & ".xml"
                If Dir(XmlFile) <> "" Then
                    Kill(XmlFile)
                End If

                FssFile = BasePath & "\temp\F" & FormCode & ".ss7"
                If Dir(FssFile) <> "" Then
                    Kill(FssFile)
                End If

                If IsDBNull(row("form_xml")) = False Then BLOBLoad(Me.rtxtForm, row("form_xml"), XmlFile, 0)
                If row.IsNull("form_form") = False Then blobToFile(row("form_form"), FssFile)

                If Dir(XmlFile) <> "" Then
                    XmlPropertyLoad(FormCode, XmlFile)
                Else
                    ' A form with no design keeps no fields of the form before it.
                    Me.sprAttribute.ActiveSheet.ClearRange(0, 0, Me.sprAttribute.ActiveSheet.RowCount, Me.sprAttribute.ActiveSheet.ColumnCount, True)
                End If

                If Dir(FssFile) <> "" Then
                    ' The sheet is loaded only when a non-empty blob was written; otherwise
                    ' sprForm keeps its earlier contents.
                    LoadFssFile(FssFile)
                End If

                NewXmlFile = XmlPropertySave(XmlFile, FormCode)

                Me.rtxtForm.Text = ""
                Me.rtxtForm.LoadFile(NewXmlFile, RichTextBoxStreamType.PlainText)


                With Me.sprForm.ActiveSheet

                    ' Every empty-type cell with a background image becomes an image cell holding
                    ' that image as its value. A column scan stops at the first cell with no cell
                    ' type and moves to the next row.
                    For R As Integer = 0 To .RowCount - 1

                        For C As Integer = 0 To .ColumnCount - 1

                            If .Cells(R, C).CellType Is Nothing Then Exit For
                            If UCase(.Cells(R, C).CellType.ToString) = "EMPTYCELLTYPE" AndAlso CType(.Cells(R, C).CellType, FarPoint.Win.Spread.CellType.EmptyCellType).BackgroundImage IsNot Nothing Then

                                Dim ect As FarPoint.Win.Spread.CellType.EmptyCellType = CType(.Cells(R, C).CellType, FarPoint.Win.Spread.CellType.EmptyCellType)

                                ' The image goes through imgForm before being set as the value of
                                ' the new image cell.
                                Me.imgForm.Image = ect.BackgroundImage.Image
                                Me.imgForm.Refresh()

                                .Cells(R, C).CellType = New FarPoint.Win.Spread.CellType.ImageCellType
                                .Cells(R, C).Value = Me.imgForm.Image

                            End If

                        Next

                    Next

                End With


                ' The sheet is saved before the UPDATE because the blob written below is read back
                ' from this file.
                Me.sprForm.Save(FssFile, False)

                Try
                    Sql = "UPDATE ilbanform SET "
                    Sql = Sql & " form_xml = '" & MySqlHelper.EscapeString(Me.rtxtForm.Text) & "' "
                    Sql = Sql & " ,form_etc1= '1' "
                    ' The sheet, with its image cells, goes back too for a form that had one.
                    If row.IsNull("form_form") = False AndAlso CType(row("form_form"), Byte()).Length > 0 Then Sql = Sql & " ,form_form = " & modCommon.Blob_To_Str(System.IO.File.ReadAllBytes(FssFile)) & " "
                    Sql = Sql & " WHERE form_gubun = '100' "
                    Sql = Sql & " AND form_code = '" & MySqlHelper.EscapeString(FormCode) & "' "
                    Sql = Sql & " AND form_dup = '" & MySqlHelper.EscapeString(FormDup) & "' "

                    modCommon.My_EXECUTE(myCon, Sql, WSREC.DBDir)
                Catch ex As Exception
                    ' A failed UPDATE is logged, the row keeps its old flag, and the loop
                    ' continues with the next row.
                    modCommon.ErrLog2(Sql + vbCrLf + ex.Message, True)
                End Try
                Bar.Value += 1
            Next

            DtTmp = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Writes the blob as a file only when it has bytes; for a null or empty array no file is
    ''' created, so later Dir checks fail.
    ''' </summary>
    Public Sub blobToFile(ImageByteArray() As Byte, ImageFile As String)

        If ImageByteArray Is Nothing Then Exit Sub
        If ImageByteArray.Length = 0 Then Exit Sub

        System.IO.File.WriteAllBytes(ImageFile, ImageByteArray)

    End Sub

    Private Sub LoadFssFile(FormFile As String)

        With sprForm
            ' The case is chosen by the last four characters in upper case, which is why the Excel
            ' case lists "XLSX" without its dot: "F1.xlsx" gives "XLSX". A file with any other
            ' ending leaves sprForm unchanged.
            Select Case UCase(Strings.Right(FormFile, 4))
                Case ".XML"
                    .Open(FormFile)
                    If Dir(FormFile) <> "" Then
                        ' Only the XML branch gets the header, grid line and skin settings.
                        LoadSprSet(FormFile)
                    End If
                Case ".XLS", "XLSX"
                    .Open(FormFile)
                    .TabStrip.ButtonPolicy = FarPoint.Win.Spread.TabStripButtonPolicy.AsNeeded
                    ' A workbook is cut down to one sheet, and new tabs cannot be added.
                    .Sheets.Count = 1
                    .TabStripInsertTab = False

                    .Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2007

                Case ".SS7"
                    .Open(FormFile)
                Case Else
            End Select
        End With

    End Sub

    Private Sub LoadSprSet(FormFile As String)

        ' One light gray flat grid line object is shared by the horizontal and vertical lines.
        Dim gridline As FarPoint.Win.Spread.GridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, Color.LightGray)

        With Me.sprForm.ActiveSheet
            .RowHeader.Visible = True
            .ColumnHeader.Visible = True
            .HorizontalGridLine = gridline
            .VerticalGridLine = gridline
            Me.sprForm.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2007
        End With

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.sprForm.OpenSpreadFile("C:\cs2002\temp\F0000000403.ss7", 0)
    End Sub

    Private Function Is_Date(Value As String) As Boolean

        ' The number in Value is formatted as dddd-dd-dd and then tested as a date: "12345678"
        ' becomes "1234-56-78", which fails because 56 is no valid month.
        Is_Date = IsDate(Format(Val(Value), "0000-00-00"))

    End Function

    Private Sub chkCaptureConv_MouseEnter(sender As Object, e As EventArgs) Handles chkCaptureConv.MouseEnter
        ' The tooltip text is set again each time the pointer enters the check box.
        CaptureTooltip()
    End Sub

    Private Sub CaptureTooltip()

        With TTCapture
            .ToolTipTitle = "캡처데이터 변환 시 talneTro 환경설정을 확인해주세요!!"
            .IsBalloon = True
            .SetToolTip(Me.chkCaptureConv, "클라이언트 설정 27번(캡처자료저장 디렉토리 절대경로)의 경로를 지정해야합니다." + vbCrLf +
                        "설정값이 지정되면 해당 경로에 있는 캡처이미지를 변환합니다.")
        End With

    End Sub

    Private Sub txtMrf_KeyDown(sender As Object, e As KeyEventArgs) Handles txtMrf.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Pressing Enter replaces whatever was typed with the form's MrfCode value.
            Me.txtMrf.Text = Me.MrfCode
        End If

    End Sub

    Private Sub frmConv_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Exit errors are swallowed so the connection cleanup below still runs.
            Application.Exit()
        Catch
        End Try

        If myCon Is Nothing = False Then
            ' Close is called only when Ping reports a live connection; the object is disposed
            ' either way.
            If myCon.Ping Then
                myCon.Close()
            End If
            myCon.Dispose()
        End If
        ' The End statement that follows stops the process at once, so nothing runs after this
        ' handler.
        myCon = Nothing

        End

    End Sub

End Class
