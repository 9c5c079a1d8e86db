' Runs a set of database conversion steps for this form, each against modCommon.myCon and the
' WSREC.DBDir database. Operation rows are copied from ot, capture rows are moved from cap into
' per-year tables with compressed image blobs, and codes in ltcdrglist, gd05, setup and the ch
' tables are rewritten. Progress is shown on Bar. Several steps first check that a table exists,
' or use a marker (cap_conv = 'Y', an empty ldl_etc20) so that a later run skips rows already
' done. The two buttons rerun the program and authority conversions after the user confirms.
Option Explicit On
Imports System.IO
Imports FarPoint.Win.Spread
Imports System.Runtime.InteropServices
Imports MySql.Data.MySqlClient
Imports FarPoint.Win
Imports System.Text.RegularExpressions
Imports cspModCommon
Imports cspModCommon.modCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Copies each ot row, via its GetOperation result, into the operation store through
    ''' modConv.SaveOp. Rows already present are left as they are, so a rerun adds only the missing
    ''' ones.
    ''' </summary>
    Private Sub SusulTblConv()
        Dim Saups As List(Of String)
        Dim FirstSaup As String     'cs2002 첫 사업자
        Dim OtQuery As String
        Dim dbResults As List(Of cspModels.Cs2002.Ot)
        Dim OperationObjects As List(Of cspModels.Cs2002.Operation)
        ' Both the source table ot and the target table operation must exist, or nothing is
        ' copied.
        If modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "ot", False) = False Then Exit Sub
        If modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "operation", False) = False Then Exit Sub

        Saups = modCommon.GetSaups(False)
        ' With no saup there is no value to stamp onto new rows, so the copy is skipped.
        If Saups.Count = 0 Then Exit Sub

        FirstSaup = Saups.First
        OtQuery = " SELECT * FROM ot ORDER BY ot_ymd, ot_chart "
        dbResults = modCommon.DpQuery(Of cspModels.Cs2002.Ot)(modCommon.myCon, OtQuery, modCommon.WSREC.DBDir, "cs2002")
        OperationObjects = New List(Of cspModels.Cs2002.Operation)
        ' All rows are loaded and mapped before any write, in ot_ymd, ot_chart order.
        dbResults.ForEach(Sub(obj) OperationObjects.Add(obj.GetOperation))

        ' 기존 talneTro 수술 시간 COPY 
        For Each oneResult As cspModels.Cs2002.Operation In OperationObjects
            ' The existence check is keyed on Chart and Symd only, so a second ot row with the
            ' same pair is not saved.
            If modConv.ExistOp(oneResult.Chart, oneResult.Symd) Then
            Else
                ' Every newly saved operation gets the first saup returned by GetSaups, whatever
                ' saup it had before.
                oneResult.Saup = FirstSaup
                modConv.SaveOp(oneResult)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Order matters: the per-year cap tables and the cap_conv column must exist before CapTblConv,
    ''' because its SELECT filters on cap_conv and it reads from and writes to cap{year}.
    ''' </summary>
    Private Sub CaptureConv()
        If modCommon.TableExist(modCommon.myCon, "cap", modCommon.WSREC.DBDir, "cap", False) = False Then Exit Sub

        ' Appending "" turns a DBNull or Nothing CapDir into an empty string before Trim, so a
        ' missing setting is caught here.
        If Trim(modCommon.WSREC.CapDir & "") = "" Then
            modCommon.Msg("캡처 환경설정(클라이언트 설정 - 27.캡처자료저장 디렉토리 절대경로)이 지정되어 있지 않습니다. 확인해주세요.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        '캡처 테이블 생성 
        CaptureTblCreate()

        '캡처 테이블 컬럼 추가 
        CapTblColumnAdd()

        '캡처 테이블 변환 
        CapTblConv()

    End Sub

    ''' <summary>
    ''' For each unconverted cap row, copies the image file into the program folder, compresses it,
    ''' writes a row into cap{year} and then marks the source row with cap_conv = 'Y'.
    ''' </summary>
    Private Sub CapTblConv()

        Dim Chart, Yuhyung, Ymd, Gubun, EtcCode, CapNo As String
        Dim ImageFile As String
        Dim CaBlob() As Byte = Nothing, LastFilePath As String
        Dim SaveDir As String
        Dim InCaAuto As Integer
        Dim FileExt As String = ""
        Dim DirYear As String
        Dim InsQuery As String
        Dim CapSQL As String
        Dim CapResult As DataTable
        Dim RecCnt As Integer
        Dim oneResult As DataRow

        LastFilePath = ""


        ' Rows carrying the cap_conv = 'Y' marker from an earlier run are excluded. The column
        ' defaults to '', so new rows qualify.
        CapSQL = " SELECT * FROM cap WHERE cap_conv <> 'Y' ORDER BY cap_ymd, cap_chart ASC "
        CapResult = modCommon.My_SELECT(modCommon.myCon, CapSQL, modCommon.WSREC.DBDir)
        If CapResult.Rows.Count = 0 Then
            CapResult.Dispose()
            CapResult = Nothing

            Exit Sub
        End If

        RecCnt = CapResult.Rows.Count
        ' The maximum is the row count and PerformStep advances once per row, skipped rows
        ' included.
        Bar.Maximum = RecCnt
        Bar.Value = 0

        For Each oneResult In CapResult.Rows
            Bar.PerformStep()

            Chart = Trim(oneResult.Item("cap_chart") & "")
            Yuhyung = Trim(oneResult.Item("cap_yuhyung") & "")
            Ymd = Trim(oneResult.Item("cap_ymd") & "")
            Gubun = Trim(oneResult.Item("cap_gubun") & "")
            EtcCode = Trim(oneResult.Item("cap_etc") & "")
            CapNo = Trim(oneResult.Item("cap_no") & "")

            '캡처 테이블 중복 조회후 있으면 그냥 패스한다. 
            If CapDuplicateChk(Chart, Yuhyung, Ymd, Gubun, EtcCode, CapNo) Then
                ' A skipped row keeps its cap_conv value, so it is selected again on the next run
                ' and skipped again.
                Continue For
            End If

            ' A path containing ".jpg" anywhere gives a .jpg extension. Any other non-empty path
            ' gives .bmp.
            If Trim(oneResult.Item("cap_path") & "") <> "" Then
                If oneResult.Item("cap_path").ToString.Contains(".jpg") Then
                    FileExt = ".jpg"
                Else
                    FileExt = ".bmp"
                End If
            End If

            ' The first four characters of Ymd choose both the cap{year} table and the year
            ' subfolder.
            DirYear = Strings.Left(Ymd, 4)
            ' Example: CapDir "D:\cap\", a Ymd beginning 20, EtcCode "E1", Chart "123", CapNo "7"
            ' and ".jpg" give "D:\cap\<year>\E1\123<Ymd>007.jpg". Format pads CapNo to three
            ' digits. The second Replace collapses the doubled separator left by a CapDir ending
            ' in a backslash.
            ImageFile = Replace(modCommon.WSREC.CapDir & "\" & DirYear & "\" & EtcCode & "\" & Chart & Ymd & Format(Val(CapNo), "000") & FileExt, "/", "\").Replace("\\20", "\20")

            '현재 프로그램상의 경로
            SaveDir = Application.StartupPath & "\" & "CAPTURE" & "\" & DirYear & "\" & EtcCode
            ' The value is reset per row, so a path from the previous row is never reused.
            LastFilePath = ""
            '현재 프로그램 경로에 저장할 디렉토리 있는지 확인 후 없으면 생성 
            If Directory.Exists(SaveDir) = False Then Directory.CreateDirectory(SaveDir)

            ' When the source image is missing, nothing is inserted and the row is not marked, so
            ' it is retried on the next run.
            If File.Exists(ImageFile) = True Then
                Dim fInfo As FileInfo = New FileInfo(ImageFile)  '위에서 구한 이미지파일 경로로 FileInfo 인스턴스를 만듭니다.
                LastFilePath = SaveDir & "\" & fInfo.Name
                '내 파일경로 기존 경로 복사
                '이미 있으면 Pass
                If File.Exists(LastFilePath) = False Then
                    ' An existing local copy is kept, not overwritten.
                    File.Copy(ImageFile, LastFilePath)
                End If

                ' The blob is built from the local copy, not from the source path.
                CaBlob = modCommon.CompressByte(LastFilePath)
                ' The value is 0 when ca has no matching row.
                InCaAuto = CaAutoRead(Chart, Yuhyung, Ymd, Gubun, EtcCode)

                ' REPLACE INTO overwrites any cap{year} row with the same unique key. cap_no is
                ' written through CInt, so CapNo must be numeric. The stored path uses forward
                ' slashes. The blob string goes in unquoted as {9}.
                InsQuery = String.Format(" REPLACE INTO cap{0} ( " &
                                          "   cap_caauto, cap_chart, cap_yuhyung, cap_ymd, cap_gubun, " &
                                          "   cap_etc, cap_no, cap_path, cap_index, cap_image, " &
                                          "   cap_dc, cap_indate, cap_update, cap_dcdate, cap_inuser, " &
                                          "   cap_upuser, cap_dcuser " &
                                          " ) VALUES ( " &
                                          "   '{1}', '{2}', '{3}', '{4}', '{5}', " &
                                          "   '{6}', '{7}', '{8}', '0', {9}, " &
                                          "   '0', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', '', " &
                                          "   '', '' " &
                                          " )", DirYear,
                                          InCaAuto, MySqlHelper.EscapeString(Chart), MySqlHelper.EscapeString(Yuhyung), MySqlHelper.EscapeString(Ymd), MySqlHelper.EscapeString(Gubun),
                                          MySqlHelper.EscapeString(EtcCode), CInt(CapNo), MySqlHelper.EscapeString(Replace(LastFilePath, "\", "/")), modCommon.Blob_To_Str(CaBlob))

                modCommon.My_EXECUTE(modCommon.myCon, InsQuery, modCommon.WSREC.DBDir)

                ' The source row is marked by its full six-column key. The marking runs only after
                ' the insert statement has been executed.
                InsQuery = String.Format(" UPDATE cap SET cap_conv = 'Y' " &
                                            " WHERE cap_chart = '{0}'" &
                                            " AND cap_yuhyung = '{1}'" &
                                            " AND cap_ymd = '{2}' " &
                                            " AND cap_gubun = '{3}' " &
                                            " AND cap_etc = '{4}'" &
                                            " AND cap_no = '{5}' ", MySqlHelper.EscapeString(Chart), MySqlHelper.EscapeString(Yuhyung), MySqlHelper.EscapeString(Ymd), MySqlHelper.EscapeString(Gubun), MySqlHelper.EscapeString(EtcCode), MySqlHelper.EscapeString(CapNo))

                modCommon.My_EXECUTE(modCommon.myCon, InsQuery, modCommon.WSREC.DBDir)

            End If

            ' Shows the current step against the total, for example "…12/40".
            Bar.Text = "캡처 데이터 변환중..." & Bar.Value & "/" & RecCnt
        Next

        Bar.Refresh()
        CapResult.Dispose()
        CapResult = Nothing
        Bar.Text = "캡처 데이터 변환이 완료되었습니다."
    End Sub

    ''' <summary>
    ''' Reports whether cap{year} already holds a row with the same six key values. Year is taken
    ''' from Ymd, as in CapTblConv.
    ''' </summary>
    Private Function CapDuplicateChk(Chart As String, Yuhyung As String, Ymd As String, Gubun As String, Etc As String, CapNo As String) As Boolean
        Dim CapQuery As String
        Dim CapResult As DataTable
        Dim DirYear As String
        Dim Result As Boolean

        DirYear = Strings.Left(Ymd, 4)

        CapQuery = String.Format(" SELECT cap_auto FROM cap{0} " &
                                 " WHERE cap_chart = '{1}'" &
                                 " AND cap_yuhyung = '{2}'" &
                                 " AND cap_ymd = '{3}'" &
                                 " AND cap_gubun = '{4}'" &
                                 " AND cap_etc = '{5}'" &
                                 " AND cap_no = '{6}' ",
                                 DirYear, MySqlHelper.EscapeString(Chart), MySqlHelper.EscapeString(Yuhyung), MySqlHelper.EscapeString(Ymd), MySqlHelper.EscapeString(Gubun), MySqlHelper.EscapeString(Etc), MySqlHelper.EscapeString(CapNo))

        CapResult = modCommon.My_SELECT(modCommon.myCon, CapQuery, modCommon.WSREC.DBDir)
        If CapResult.Rows.Count > 0 Then
            Result = True
        Else
            Result = False
        End If

        CapResult.Dispose()
        Return Result

    End Function

    ''' <summary>
    ''' Returns ca_auto from the first ca row that matches on five columns (no cap_no), or 0 when
    ''' none matches. Val turns a non-numeric value into 0.
    ''' </summary>
    Private Function CaAutoRead(Chart As String, Yuhyung As String, Ymd As String, Gubun As String, Etc As String) As Integer


        Dim CaInResult As DataTable
        Dim CaQuery As String
        CaQuery = String.Format(" SELECT ca_auto FROM ca " &
                                " WHERE ca_chart = '{0}'" &
                                " AND ca_yuhyung = '{1}'" &
                                " AND ca_ymd = '{2}'" &
                                " AND ca_gubun = '{3}'" &
                                " AND ca_etc = '{4}' ", MySqlHelper.EscapeString(Chart), MySqlHelper.EscapeString(Yuhyung), MySqlHelper.EscapeString(Ymd), MySqlHelper.EscapeString(Gubun), MySqlHelper.EscapeString(Etc))

        CaInResult = modCommon.My_SELECT(modCommon.myCon, CaQuery, modCommon.WSREC.DBDir)
        If CaInResult.Rows.Count = 0 Then
            CaInResult.Dispose()
            CaInResult = Nothing
            Return 0
        End If

        CaAutoRead = CInt(Val(CaInResult.Rows(0).Item("ca_auto")))

        CaInResult.Dispose()
        CaInResult = Nothing
    End Function

    ''' <summary>
    ''' Creates one cap{year} table for each distinct four-character prefix of cap_ymd, then the ca
    ''' and caso tables.
    ''' </summary>
    Private Sub CaptureTblCreate()

        Dim CapSQL As String
        Dim CapResult As DataTable
        CapSQL = " SELECT LEFT(cap_ymd, 4) AS capymd FROM cap GROUP BY capymd "
        CapResult = modCommon.My_SELECT(modCommon.myCon, CapSQL, modCommon.WSREC.DBDir)

        Dim RecCnt As Integer
        Dim Index As Integer
        Dim ImagesYmd As String
        If CapResult.Rows.Count = 0 Then
            CapResult.Dispose()
            CapResult = Nothing
            Exit Sub
        End If

        ' RecCnt is the last row index, so the loop covers every row.
        RecCnt = CapResult.Rows.Count - 1
        For Index = 0 To RecCnt
            ImagesYmd = Trim(CapResult.Rows(Index).Item("capymd") & "")
            '캡처이미지 년도별 데이터 테이블 생성 
            modCommon.TableCreate(modCommon.myCon, "cap", modCommon.WSREC.DBDir, "cap" & ImagesYmd)
        Next

        CapResult.Dispose()
        CapResult = Nothing
        '캡쳐 인덱스 테이블 
        modCommon.TableCreate(modCommon.myCon, "cap", modCommon.WSREC.DBDir, "ca")
        '캡쳐 변환 테이블 생성
        modCommon.TableCreate(modCommon.myCon, "cap", modCommon.WSREC.DBDir, "caso")

    End Sub

    ''' <summary>
    ''' Adds cap_conv to cap only when information_schema shows it is missing, so repeated runs do
    ''' not fail on a duplicate column.
    ''' </summary>
    Private Sub CapTblColumnAdd()
        Dim ColChkQuery As String
        Dim ColResult As DataTable

        '캡처 테이블에 변환 완료 표시 컬럼이 있는지 조사 
        ColChkQuery = String.Format(" SELECT * FROM information_schema.COLUMNS " &
                                    " WHERE TABLE_SCHEMA = '{0}' " &
                                    " AND COLUMN_NAME = 'cap_conv' " &
                                    " AND TABLE_NAME = 'cap' ", modCommon.WSREC.DBDir)
        ColResult = modCommon.My_SELECT(modCommon.myCon, ColChkQuery, modCommon.WSREC.DBDir)
        If ColResult.Rows.Count = 0 Then
            Dim UpdateQuery As String
            ' The '' default gives existing rows a value that passes the cap_conv <> 'Y' filter.
            UpdateQuery = " ALTER TABLE cap ADD COLUMN cap_conv CHAR(1) NOT NULL DEFAULT '' AFTER cap_path "
            modCommon.My_EXECUTE(modCommon.myCon, UpdateQuery, modCommon.WSREC.DBDir)
        End If
        ColResult.Dispose()

    End Sub

    ''' <summary>
    ''' For rows from the cutoff date on, backs up ldl_doctor into ldl_etc20 and then inverts the
    ''' doctor code. Only rows whose ldl_etc20 is still empty trigger the work.
    ''' </summary>
    Private Sub LtcConv()
        Dim LdlQuery As String
        Dim LdlResult As DataTable
        LdlQuery = " SELECT 1 FROM ltcdrglist "
        LdlQuery += " WHERE ldl_index > 0 "
        LdlQuery += " AND ldl_etc20 = '' "
        LdlQuery += " AND ldl_startymd >= '20191101' "

        LdlResult = modCommon.My_SELECT(modCommon.myCon, LdlQuery, modCommon.WSREC.DBDir)

        If LdlResult.Rows.Count > 0 Then
            '2019년 11월 1일 이상 데이터 ldl_etc20 필드가 빈문자열이면 기존에 사용되는 의사 처방을 백업 후 필드에 의사값을 셋팅한다.
            LdlQuery = " UPDATE ltcdrglist SET "
            ' The backup must come first. The next statement derives ldl_doctor from ldl_etc20,
            ' not from its own current value.
            LdlQuery += " ldl_etc20 = ldl_doctor "
            LdlQuery += " WHERE ldl_index > 0 "
            LdlQuery += " AND ldl_etc20 = '' "
            LdlQuery += " AND ldl_startymd >= '20191101' "

            modCommon.My_EXECUTE(modCommon.myCon, LdlQuery, modCommon.WSREC.DBDir)

            '2019년 11월 1일 이상 의사구분 변환 : 0:전문의 1:인턴 -> 0:인턴 1:전문의
            LdlQuery = " UPDATE ltcdrglist SET "
            ' Example: a backup of '1' gives '0'. A backup of '0' gives '1'. Any other backup
            ' value also gives '1'. Because the result comes from the backup, running this again
            ' over already-converted rows gives the same values.
            LdlQuery += " ldl_doctor = CASE WHEN ldl_etc20 = '1' THEN '0' ELSE '1' END "
            LdlQuery += " WHERE ldl_index > 0 "
            LdlQuery += " AND ldl_startymd >= '20191101' "

            modCommon.My_EXECUTE(modCommon.myCon, LdlQuery, modCommon.WSREC.DBDir)
        End If

        LdlResult.Dispose()

    End Sub

    ''' <summary>
    ''' Rewrites cprt_left and cprt_top in every cprt row. Any error is swallowed, so the rest of
    ''' the conversion continues.
    ''' </summary>
    Private Sub cprtConv()
        If modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "cprt", False) = False Then Exit Sub
        Try
            Dim UpdateQuery As String
            UpdateQuery = " UPDATE cprt SET "
            UpdateQuery += " cprt_left = CAST(cprt_left AS INTEGER), "
            UpdateQuery += " cprt_top = CAST(cprt_top AS INTEGER) "
            modCommon.My_EXECUTE(modCommon.myCon, UpdateQuery, modCommon.WSREC.DBDir)
        Catch ex As Exception
            '정수로 변환 시 오류가 남 
        End Try

    End Sub

    ''' <summary>
    ''' Ensures each listed table through TableCreate, then converts the ch tables whose suffix is
    ''' six digits, then runs the gd05 and bundling conversions.
    ''' </summary>
    Private Sub TableConv()
        Dim TableSource() As String = {"wj", "wjlog", "programlist", "versionlist", "proupdateclient", "gd01", "gd02", "gd03", "gd04", "gd05", "gd09", "gd20", "hgd01", "hgd02", "hgd03", "ptprogress"}
        Bar.Value = 0
        Bar.Text = "테이블 변환 준비중..."
        For Index As Integer = 0 To UBound(TableSource)
            Dim CurDb, ObjName As String
            Dim DataDirStr As String
            CurDb = modCommon.WSREC.DBDir
            ObjName = TableSource(Index)
            DataDirStr = ReturnDataDir(modCommon.WSREC.DBDir, ObjName)
            Select Case ObjName

                Case "wj", "wjlog"
                    TableCreate(modCommon.myCon, DataDirStr, CurDb, ObjName)
                    Dim UpdateQuery As String
                    ' Fills wj_csuname from wj_suname only where it is empty. Rows that already
                    ' have a value are kept.
                    UpdateQuery = String.Format("UPDATE {0} SET 
                                wj_csuname = wj_suname 
                                WHERE wj_csuname = '' ", ObjName)
                    modCommon.My_EXECUTE(modCommon.myCon, UpdateQuery, CurDb)
                Case "programlist", "versionlist", "proupdateclient"
                    TableCreate(modCommon.myCon, DataDirStr, CurDb, ObjName)
                Case "gd01", "gd02", "gd03", "gd04", "gd05", "gd09", "gd20", "hgd01", "hgd02", "hgd03", "ptprogress"
                    ' The gd, hgd and ptprogress tables are processed only when they already
                    ' exist. The other names are created unconditionally.
                    If CBool(TableCheck(CurDb, ObjName)) Then
                        TableCreate(modCommon.myCon, DataDirStr, CurDb, ObjName)
                    End If
            End Select
            ' Example: with 16 names, the first pass shows Int(1/16*100) = 6 and the last shows
            ' 100.
            Bar.Value = Int((Index + 1) / (TableSource.Length) * 100)
            Bar.Text = ObjName & " 테이블 변환 완료 (" & Bar.Value & "%)"

        Next
        Bar.Value = 0
        Bar.Text = "지원실 변환 준비중..."
        Dim Query, ChTable As String
        Dim ChoRec As DataTable
        ChTable = ""
        ' The LIKE pattern also matches other tables that start with "ch". The six-digit check
        ' below filters those out.
        Query = " SHOW TABLES LIKE 'ch%'"
        ChoRec = modCommon.My_SELECT(modCommon.myCon, Query, modCommon.WSREC.DBDir)
        If ChoRec.Rows.Count > 0 Then

            For i As Integer = 0 To ChoRec.Rows.Count - 1
                ChTable = Trim(ChoRec.Rows(i).Item(0) & "")

                Try
                    Dim Ch_ymd As String
                    ' Mid from position 3 drops "ch". For example, "ch202401" yields "202401" and
                    ' passes, while "chart" yields "art" and is skipped.
                    Ch_ymd = Mid(ChTable, 3)
                    Bar.Value = Int((i + 1) / ChoRec.Rows.Count * 100)
                    If IsNumeric(Ch_ymd) AndAlso Ch_ymd.Length = 6 Then
                        TableCreate(modCommon.myCon, "support", modCommon.WSREC.DBDir, ChTable)
                        ' Both UPDATEs go in one execute. The first sets ch_joje for rows where
                        ' ch_dc is not '1'. The second sets ch_outage to 3 for rows where ch_dc is
                        ' '1', ch_joje is '1' and ch_outage is 0.
                        Query = String.Format("
UPDATE {0} SET ch_joje = 1 
WHERE ch_gubun = '01' 
AND ch_dc <> '1'
AND ch_chk = '1';

UPDATE {1} SET ch_outage = 3
WHERE ch_gubun = '01' 
AND ch_dc = '1' 
AND ch_chk = '1'
AND ch_joje = '1'
AND ch_outage = 0 ;", ChTable, ChTable)

                        My_EXECUTE(modCommon.myCon, Query, modCommon.WSREC.DBDir)
                        Bar.Text = ChTable & " 테이블 변환 완료 (" & Bar.Value & "%)"
                    End If
                Catch ex As Exception
                    ' The failing query and the message are logged, and the loop moves on to the
                    ' next table.
                    modCommon.ErrLog2(Query + vbCrLf + ex.Message, True)
                End Try

            Next
        End If
        Gd05TblConv()
        BundlingConv()
        Bar.Text = "테이블 변환 모두 완료 (" & Bar.Value & "%)"
    End Sub

    ''' <summary>
    ''' Recodes gd_okchk for gd05 rows that have gd_okchk = '1' and gd_chk above '0' by string
    ''' comparison.
    ''' </summary>
    Private Sub Gd05TblConv()
        Dim Gd05SQL As String
        Dim Gd05Result As DataTable

        Gd05SQL = "
SELECT gd_auto, gd_chk, gd_okchk FROM gd05 
WHERE gd_chk > '0' 
AND gd_okchk = '1' "
        Gd05Result = modCommon.My_SELECT(modCommon.myCon, Gd05SQL, modCommon.WSREC.DBDir)
        If Gd05Result.Rows.Count > 0 Then
            Dim oneResult As DataRow
            Dim Gd05, UpdateStr As String
            Dim Auto As Double
            For Each oneResult In Gd05Result.Rows
                Dim PcrOk As String
                Gd05 = Trim(oneResult.Item("gd_chk") & "")
                PcrOk = ""
                Auto = CDbl(Trim(CStr(oneResult.Item("gd_auto"))))
                ' gd_chk "1" gives '2', "5" gives '1', anything else gives '0'. After one run only
                ' the gd_chk "5" rows still have '1', and a rerun gives them '1' again.
                Select Case Gd05
                    Case "1"
                        PcrOk = "2"
                    Case "5"
                        PcrOk = "1"
                    Case Else
                        PcrOk = "0"
                End Select


                UpdateStr = String.Format("
UPDATE gd05 SET gd_okchk = '{0}' WHERE gd_auto = {1} ", PcrOk, Auto)
                modCommon.My_EXECUTE(modCommon.myCon, UpdateStr, modCommon.WSREC.DBDir)
            Next
        End If
        Gd05Result.Dispose()
    End Sub

    ''' <summary>
    ''' Rewrites setup entries 101, 103 and 104 under su_kwamok '00'. Entries 103 and 104 receive
    ''' fixed literals on every run.
    ''' </summary>
    Private Sub SetupConv()
        Dim UpdateStr As String
        Dim su_value As String
        Dim SetupTable As DataTable
        UpdateStr = " SELECT su_value FROM setup "
        UpdateStr += " WHERE su_kwamok = '00' "
        UpdateStr += " AND su_no = '101' "

        SetupTable = modCommon.My_SELECT(modCommon.myCon, UpdateStr, modCommon.WSREC.DBDir)

        If SetupTable.Rows.Count > 0 Then
            ' The first character is replaced with "4" and the rest is kept: "1ABC" becomes
            ' "4ABC". A missing row or an empty value gives "4".
            su_value = "4" & Mid(Trim(CStr(SetupTable.Rows(0).Item("su_value"))), 2)
        Else
            su_value = "4"
        End If

        SetupTable = Nothing
        UpdateStr = " UPDATE setup SET "
        UpdateStr += " su_value = '" & MySqlHelper.EscapeString(su_value) & "' "
        UpdateStr += " WHERE su_kwamok = '00' AND su_no = '101'"
        modCommon.My_EXECUTE(modCommon.myCon, UpdateStr, modCommon.WSREC.DBDir)

        UpdateStr = " UPDATE setup SET "
        UpdateStr += " su_value = '203.0.113.10' "
        UpdateStr += " WHERE su_kwamok = '00' AND su_no = '103'"
        modCommon.My_EXECUTE(modCommon.myCon, UpdateStr, modCommon.WSREC.DBDir)

        UpdateStr = " UPDATE setup SET "
        UpdateStr += " su_value = '10015' "
        UpdateStr += " WHERE su_kwamok = '00' AND su_no = '104'"
        modCommon.My_EXECUTE(modCommon.myCon, UpdateStr, modCommon.WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' The Boolean result is returned as Object, so callers apply CBool. The names are placed in
    ''' the SQL unescaped.
    ''' </summary>
    Friend Function TableCheck(ByVal DBName As String, ByVal TblName As String) As Object
        Dim blnResults As Boolean = False
        Dim sql As String
        Dim dt As DataTable
        sql = " SHOW TABLES FROM " & DBName & " LIKE '" & TblName & "' "
        dt = modCommon.My_SELECT(modCommon.myCon, sql, DBName)
        If dt.Rows.Count = 0 Then
            blnResults = False
        Else
            blnResults = True
        End If
        Return blnResults
    End Function

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub btnProgram_Click(sender As Object, e As EventArgs) Handles btnProgram.Click
        ' Answering No cancels. Otherwise the pronew table is checked and the program data is
        ' downloaded again.
        If Msg("프로그램 관리를 재변환 하시겠습니까?", MessageBoxButtons.YesNo, 1, "") = DialogResult.No Then
            Exit Sub
        End If

        PronewTblCheck()
        ProgramDataDown()
    End Sub

    Private Sub btnAuth_Click(sender As Object, e As EventArgs) Handles btnAuth.Click
        If Msg("사용자 권한을 재변환 하시겠습니까?", MessageBoxButtons.YesNo, 1, "") = DialogResult.No Then
            Exit Sub
        End If

        ' The authnew table is ensured before AuthorithConvSub runs.
        TableCreate(myCon, "", WSREC.DBDir, "authnew")
        AuthorithConvSub()
    End Sub

    ''' <summary>
    ''' Downloads the program data when pronew is missing or empty, or when the server's pronew
    ''' holds more rows than the local one.
    ''' </summary>
    Private Sub ProgramConv()


        Dim sql As String
        Dim localCountRec As DataTable = Nothing
        Dim serverCountRec As DataTable = Nothing
        PronewTblCheck()
        If Not modCommon.TableExists(WSREC.DBDir, "pronew") Then
            ProgramDataDown()
        Else
            Try
                sql = " SELECT COUNT(*) as cnt FROM pronew"
                localCountRec = modCommon.My_SELECT(myCon, sql, WSREC.DBDir)

                If localCountRec.Rows.Count = 0 Then
                    ProgramDataDown()
                Else
                    ' Local row count of pronew, compared below with the server count.
                    Dim toCount As Integer = localCountRec.Rows(0).Item("cnt")

                    sql = " SELECT COUNT(*)  as cnt FROM pronew "
                    ' The server count is read through svCon from the "test" database, not from
                    ' WSREC.DBDir.
                    serverCountRec = modCommon.My_SELECT(svCon, sql, "test")

                    If serverCountRec.Rows.Count > 0 Then
                        ' An equal or smaller server count leaves the local data as it is.
                        If serverCountRec.Rows(0).Item("cnt") > toCount Then
                            ProgramDataDown()
                        End If
                    End If

                    localCountRec = Nothing
                End If
            Catch ex As Exception
                ' Any error ends the check silently. The status text below still reports
                ' completion.
                localCountRec = Nothing
            End Try
        End If


        Bar.Text = "프로그램 관리 변환이 완료되었습니다"


    End Sub
End Class
