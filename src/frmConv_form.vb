' Lists chart form codes with their record counts in a spreadsheet grid, lets the user tick rows,
' and passes each ticked form code to mrfConv. Clicking the "C" column header toggles every row's
' tick at once, tracking the current state in the header cell's Tag. Helper routines check the
' database schema with information_schema queries. When needed, they rebuild the pronew table or
' add columns to jgsogoen. Two re-conversion checkboxes are kept mutually exclusive, and the
' end-date picker adjusts one specific date value before its dropdown opens.
Imports cspModCommon.modCommon
Imports FarPoint.Win.Spread
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub btnMrf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMrf.Click

        Dim i As Integer
        Dim mrf As String

        With sprFormList.ActiveSheet

            ' The loop ends at the last row holding data, so trailing empty rows are never
            ' visited.
            For i = 0 To .GetLastNonEmptyRow(NonEmptyItemFlag.Data)

                ' Rows whose check cell compares equal to False are skipped, so only ticked rows
                ' reach the conversion.
                If .Cells(i, .Columns("C").Index).Value = False Then
                    Continue For
                End If

                ' A blank or whitespace-only form code is skipped rather than passed to mrfConv.
                mrf = Trim(.Cells(i, .Columns("서식코드").Index).Value)
                If Trim(mrf) = "" Then
                    Continue For
                End If


                mrfConv(mrf)
            Next

        End With

    End Sub

    '서식리스트 관련
    'emrchartforms 테이블에서 서식별 건수를 출력한다.
    Private Sub btnFormList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormList.Click
        Dim dt As DataTable
        Dim sSql As String
        Dim nRow As Integer = -1

        '리스트 초기화.
        With sprFormList.ActiveSheet
            ' Removing all rows and then resetting RowCount clears earlier results before a
            ' reload.
            If .RowCount > 0 Then
                .RemoveRows(0, .RowCount)
            End If
            .RowCount = 0
        End With

        ' Rows are grouped per form code. Because of NOT IN, rows with a NULL ecf_etc3 are dropped
        ' along with '1' and '2'.
        sSql = " SELECT ecf_mrfcode, ecf_mrfname, COUNT(*) AS count FROM emrchartforms
                WHERE ecf_etc3 NOT IN ( '1', '2' )
                GROUP BY ecf_mrfcode
                ORDER BY ecf_mrfcode ASC "

        dt = My_SELECT(myCon, sSql, "emr")
        ' An empty result leaves the grid cleared and returns early.
        If dt.Rows.Count < 1 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If

        With sprFormList.ActiveSheet
            ' The row count is set before filling. nRow starts at -1, so the first increment
            ' writes row 0.
            .RowCount = dt.Rows.Count
            For Each row As DataRow In dt.Rows
                ' Pumps UI messages during the fill so the window keeps responding.
                Application.DoEvents()
                nRow += 1

                ' Appending "" turns a DBNull field into an empty string before Trim.
                .Cells(nRow, .Columns("서식코드").Index).Value = Trim(row("ecf_mrfcode") & "")
                .Cells(nRow, .Columns("서식명").Index).Value = Trim(row("ecf_mrfname") & "")
                ' Counts are shown with thousands separators, for example 1234 becomes "1,234".
                .Cells(nRow, .Columns("건수").Index).Value = Format(row("count"), "#,##0")

            Next
        End With

        dt.Dispose()
        dt = Nothing

    End Sub

    Private Sub sprFormList_CellClick(sender As Object, e As CellClickEventArgs) Handles sprFormList.CellClick
        Dim nChecked As Boolean

        If e.ColumnHeader = True Then

            With sprFormList.ActiveSheet
                If e.Column = .Columns("C").Index Then
                    ' The header Tag records the last state. An empty Tag makes nChecked True,
                    ' which ticks all rows and stores "C"; the next click sees "C", unticks all
                    ' and clears the Tag.
                    nChecked = (UCase(.ColumnHeader.Cells(0, e.Column).Tag) <> "C")
                    allChecked(nChecked)
                    .ColumnHeader.Cells(0, e.Column).Tag = If(nChecked = True, "C", "")
                End If
            End With

        End If

    End Sub

    Private Sub allChecked(ByVal nChecked As Boolean)
        Dim i As Integer

        With sprFormList.ActiveSheet
            For i = 0 To .GetLastNonEmptyRow(NonEmptyItemFlag.Data)
                Call oneChecked(i, nChecked)
            Next
        End With

    End Sub

    Private Sub oneChecked(ByVal Row As Integer, ByVal nChecked As Boolean)

        With sprFormList.ActiveSheet
            ' Writes the tick to column index 0 of the given row.
            .Cells(Row, 0).Value = nChecked
        End With

    End Sub
    ' cs2002.pronew
    Private Sub PronewTblCheck()
        ' The table is dropped and recreated only when the pro_code column is absent, so an
        ' existing table with that column is left untouched.
        If Not TblFieldCheck(WSREC.DBDir, "pronew", "pro_code") Then
            '컬럼이 없을 경우에만 실행.
            '설정값
            Dim sSql As String = " DROP TABLE IF EXISTS cs2002.pronew "
            Call My_SELECT(myCon, sSql, WSREC.DBDir)

            Call TableCreate(myCon, "", WSREC.DBDir, "pronew")
        End If
    End Sub

    ' 테이블 컬럼 존재 여부 확인.
    Private Function TblFieldCheck(ByVal dbName As String, ByVal tblName As String, ByVal columnName As String) As Boolean
        TblFieldCheck = False
        Dim sSql As String
        Dim dt As DataTable

        ' Each name is escaped, and a Nothing name is replaced by "" before it goes into the query
        ' text.
        sSql = String.Format("
    SELECT EXISTS ( 
    SELECT 1  
    FROM information_schema.columns  
    WHERE table_schema = '{0}'  
    AND table_name = '{1}'  
    AND column_name = '{2}' 
    ) AS column_exists ", MySqlHelper.EscapeString(If(dbName, "")), MySqlHelper.EscapeString(If(tblName, "")), MySqlHelper.EscapeString(If(columnName, "")))

        dt = My_SELECT(myCon, sSql, WSREC.DBDir)
        If dt.Rows.Count > 0 Then
            ' EXISTS yields 0 or 1, so a "1" means the column is present; an empty result keeps
            ' the False default.
            If dt.Rows(0)("column_exists") = "1" Then
                TblFieldCheck = True
            End If
        End If
        dt.Dispose()
    End Function

    Private Sub JgSogoenFieldCheck()
        Dim sSql As String

        ' This check must run first, because jg_formtext is placed AFTER jg_version and would have
        ' no anchor column otherwise.
        If Not TblFieldCheck(WSREC.DBDir, "jgsogoen", "jg_version") Then
            sSql = " ALTER TABLE cs2002.jgsogoen "
            sSql += " ADD COLUMN jg_version VARCHAR(8) NOT NULL DEFAULT '00000000' AFTER jg_enctype"
            Call My_EXECUTE(myCon, sSql, WSREC.DBDir)
        End If

        If Not TblFieldCheck(WSREC.DBDir, "jgsogoen", "jg_formtext") Then
            sSql = " ALTER TABLE cs2002.jgsogoen "
            sSql += " ADD COLUMN jg_formtext TEXT AFTER jg_version"
            Call My_EXECUTE(myCon, sSql, WSREC.DBDir)
        End If

    End Sub

    Private Sub EndDate_ButtonDropDownClick(sender As Object, e As ComponentModel.CancelEventArgs) Handles EndDate.ButtonDropDownClick
        'pronew 테이블 종료일자 변환 2021.05.14
        Try
            ' When the picker shows 9999-12-31, the dropdown opens on 9998-12-31 instead. Any
            ' exception is swallowed so the dropdown still opens.
            If EndDate.Text = "9999-12-31" Then
                EndDate.Value = New DateTime(9998, 12, 31)
            End If
        Catch ex As Exception

        End Try

    End Sub

    '기존코드재변환-코드결과 동시 체크 방지.
    Private Sub chkReConv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReConv.CheckedChanged
        ' Unticking the other box raises its handler, but that handler acts only when checked, so
        ' the two handlers do not loop.
        If chkReConv.Checked Then
            chkAddConv.Checked = False
        End If
    End Sub

    Private Sub chkAddConv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddConv.CheckedChanged
        If chkAddConv.Checked Then
            chkReConv.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Being a Structure, a cfaRecord is copied on assignment, so changing a copy does not alter
    ''' the original.
    ''' </summary>
    Private Structure cfaRecord
        Public Seq As Integer
        Public FormName As String
        Public AttrCode As String
        Public Index As String
        Public AttrName As String
        Public [Type] As String
        Public Encoding As String
        Public Row As Integer
        Public Col As Integer
        Public Size As Integer
        Public MaxRows As Integer
        Public Caltype As String
        Public Calculation As String
        Public Etc1 As String
        Public Etc2 As String
        Public Etc3 As String
        Public Etc4 As String
        Public Etc5 As String
    End Structure

End Class
