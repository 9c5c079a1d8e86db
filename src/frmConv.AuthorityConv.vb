' Copies program and user-permission data from the older tables into the newer ones, records
' already-seen notices in an ini file, and compresses stored chart-form blobs. ProgramDataDown
' fills the local pronew table from the server connection. AuthorityConv then calls
' AuthorithConvSub, which looks up program codes in that local pronew through ProgramCodeSeek, so
' the program table should be loaded first. All methods share the form's Bar control for progress
' text, and they build their SQL text with the SqlText and SqlNumber helpers defined below.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Imports cspModCommon.modCommon
Imports System.IO
Imports System.Text.Encoding
Imports FarPoint.Win.Spread
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Pulls each pronew row from the svCon connection and writes it into pronew on myCon, so the
    ''' local program table matches the server.
    ''' </summary>
    Private Sub ProgramDataDown()

        Dim SqlStr As String
        Dim rs As DataTable = Nothing

        SqlStr = " SELECT * FROM pronew "
        ' Under standard SQL comparison, a row whose pro_etc1 is NULL also fails this test and is
        ' not copied, just like rows marked 'N'.
        SqlStr += " WHERE pro_etc1 <> 'N' "
        SqlStr += " ORDER BY pro_code "

        ErrLog2(SqlStr, False)

        rs = My_SELECT(svCon, SqlStr, "test")

        Dim iCnt As Integer = rs.Rows.Count
        ErrLog2("pronew==" & iCnt, False)

        Bar.Maximum = iCnt
        Bar.Value = 0

        If rs.Rows.Count > 0 Then
            For Each rw As DataRow In rs.Rows
                Bar.PerformStep()
                ' REPLACE INTO overwrites a local row that shares a primary or unique key with the
                ' incoming one, so running this again refreshes rows rather than duplicating them.
                SqlStr = " REPLACE INTO pronew " & _
                 " ( pro_index, pro_code, pro_group, pro_subgroup, pro_myung, pro_seq, pro_groupseq, pro_subgroupseq, pro_remark, pro_hanbang, " & _
                 " pro_kind, pro_dismenu, pro_dislogin, pro_etc1, pro_etc2, pro_etc3, pro_etc4, pro_etc5 ) VALUES ( " & _
                 "  '" & SqlText(rw.Item("pro_index")) & "', '" & SqlText(rw.Item("pro_code")) & "', '" & SqlText(rw.Item("pro_group")) & "', '" & SqlText(rw.Item("pro_subgroup")) & "', '" & SqlText(rw.Item("pro_myung")) & "', "

                ' The three sequence columns go in unquoted through SqlNumber, so a blank or
                ' non-numeric value becomes SQL NULL instead of failing the insert.
                SqlStr = SqlStr _
                & " " & SqlNumber(rw.Item("pro_seq")) & ", " & SqlNumber(rw.Item("pro_groupseq")) & ", " & SqlNumber(rw.Item("pro_subgroupseq")) & ", '" & SqlText(rw.Item("pro_remark")) & "', '" & SqlText(rw.Item("pro_hanbang")) & "', '" & SqlText(rw.Item("pro_kind")) & "',  " _
                 & " '" & SqlText(rw.Item("pro_dismenu")) & "', '" & SqlText(rw.Item("pro_dislogin")) & "', '" & SqlText(rw.Item("pro_etc1")) & "', '" & SqlText(rw.Item("pro_etc2")) & "', '" & SqlText(rw.Item("pro_etc3")) & "', "

                SqlStr = SqlStr _
                 & " '" & SqlText(rw.Item("pro_etc4")) & "', '" & SqlText(rw.Item("pro_etc5")) & "'	 ) "

                My_EXECUTE(myCon, SqlStr, WSREC.DBDir)
                Bar.Text = "프로그램 관리 변환중...." & Bar.Value & "/" & iCnt
            Next
            Bar.Refresh()
        End If

        rs = Nothing
        Bar.Text = "프로그램 관리 변환이 완료되었습니다."

    End Sub

    ''' <summary>
    ''' Runs the permission conversion when authnew is missing, and otherwise only when authnew has
    ''' fewer rows than auth.
    ''' </summary>
    Private Sub AuthorityConv()

        Dim rs1 As DataTable = Nothing
        Dim rs2 As DataTable = Nothing

        Dim SqlStr As String

        ' A newly created authnew table is empty, so the conversion runs at once and the row-count
        ' check below is skipped.
        If TableExist(myCon, "", WSREC.DBDir, "authnew", False) = False Then
            TableCreate(myCon, "", WSREC.DBDir, "authnew")
            AuthorithConvSub()
            Exit Sub
        End If

        Try

            SqlStr = " SELECT COUNT(*) as cnt FROM auth"
            rs1 = My_SELECT(myCon, SqlStr, WSREC.DBDir)
            If rs1.Rows.Count > 0 Then

                SqlStr = " SELECT COUNT(*) as cnt FROM authnew"
                rs2 = My_SELECT(myCon, SqlStr, WSREC.DBDir)
                If rs2.Rows.Count > 0 Then
                    ' Example: with 120 rows in auth and 100 in authnew the conversion runs again;
                    ' with 120 in each it does not. An exception in either count query ends the
                    ' check without converting.
                    If rs2.Rows(0)("cnt") < rs1.Rows(0)("cnt") Then
                        AuthorithConvSub()
                    End If
                End If
                rs2 = Nothing
            End If
        Catch ex As Exception
        Finally
            rs1 = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Turns every auth row into an authnew row, replacing the program name with a code from
    ''' pronew. A row named 검색 also produces a second row for 청구업무 with the same flags.
    ''' </summary>
    Private Sub AuthorithConvSub()

        Dim rs As DataTable = Nothing
        Dim SqlStr As String = ""
        Dim oldProCode As String = ""

        Dim authRec As userAuthRecord
        authRec = New userAuthRecord

        Bar.Text = ""

        SqlStr = " SELECT * FROM auth "
        SqlStr += " ORDER BY auth_index, auth_user, auth_pro"

        rs = My_SELECT(myCon, SqlStr, WSREC.DBDir)
        If rs.Rows.Count = 0 Then
            rs = Nothing
            Exit Sub
        End If

        Dim iCnt As Integer = rs.Rows.Count
        Bar.Maximum = iCnt
        Bar.Value = 1

        For Each rw As DataRow In rs.Rows
            Bar.PerformStep()

            ' uaReadFromRs normalises every permission flag to "1" or "0" and leaves ProSeq at 0,
            ' which is the value written to auth_proseq.
            authRec = uaReadFromRs(rw)

            authRec.ProMyung = Trim(rw.Item("auth_pro") & "")
            ' Renames the program before the code lookup, so the code found is the one for 의사등록.
            If authRec.ProMyung = "처방전내용등록" Then
                authRec.ProMyung = "의사등록"
            End If

            ' One query per row. If the name is not found in pronew, the row is stored with the
            ' fallback code "ZZZZ999999".
            authRec.ProCode = ProgramCodeSeek(authRec.ProMyung)

            SqlStr = " REPLACE INTO authnew "
            SqlStr += " ( auth_index, auth_user, auth_procode, auth_promyung, auth_proseq, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print, "
            SqlStr += "  auth_etc1, auth_etc2, auth_etc3 ) "
            SqlStr += " VALUES ( "
            SqlStr += " '" & SqlText(authRec.Index) & "', '" & SqlText(authRec.User) & "', '" & SqlText(authRec.ProCode) & "', '" & SqlText(authRec.ProMyung) & "', " & authRec.ProSeq & ", '" & SqlText(authRec.Auth) & "', '" & SqlText(authRec.Search) & "', '" & SqlText(authRec.Insert) & "', "
            SqlStr += " '" & SqlText(authRec.Update) & "', '" & SqlText(authRec.Delete) & "', '" & SqlText(authRec.Printed) & "', '" & SqlText(authRec.Etc1) & "', '" & SqlText(authRec.Etc2) & "', '" & SqlText(authRec.Etc3) & "' ) "

            My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

            ' The extra 청구업무 row reuses this record's index, user and flags, so it carries exactly
            ' the same permissions as the 검색 row.
            If authRec.ProMyung = "검색" Then
                oldProCode = ProgramCodeSeek("청구업무")
                SqlStr = " REPLACE INTO authnew "
                SqlStr += " ( auth_index, auth_user, auth_procode, auth_promyung, auth_proseq, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print, "
                SqlStr += "  auth_etc1, auth_etc2, auth_etc3 ) "
                SqlStr += " VALUES ( "
                SqlStr += " '" & SqlText(authRec.Index) & "', '" & SqlText(authRec.User) & "', '" & SqlText(oldProCode) & "', '청구업무', " & authRec.ProSeq & ", '" & SqlText(authRec.Auth) & "', '" & SqlText(authRec.Search) & "', '" & SqlText(authRec.Insert) & "', "
                SqlStr += " '" & SqlText(authRec.Update) & "', '" & SqlText(authRec.Delete) & "', '" & SqlText(authRec.Printed) & "', '" & SqlText(authRec.Etc1) & "', '" & SqlText(authRec.Etc2) & "', '" & SqlText(authRec.Etc3) & "' ) "
                My_EXECUTE(myCon, SqlStr, WSREC.DBDir)
            End If

            Bar.Text = "사용자 권한 변환중...." & Bar.Value & "/" & iCnt
            Bar.Refresh()

        Next

        rs = Nothing

        Bar.Text = "사용자 권한 변환이 완료되었습니다"

    End Sub

    ''' <summary>
    ''' Marks every existing notice as already seen by writing a value of "1" into Notice.ini next
    ''' to the executable, under the section "Notice" for nt rows and "HNotice" for noticehosp rows.
    ''' </summary>
    Private Sub NoticeConv()
        Dim rs As DataTable = Nothing
        Dim SqlStr As String = ""
        Dim iCnt As Integer
        Dim iniFile As String = Application.StartupPath & "\Notice.ini"

        SqlStr = " SELECT * FROM nt ORDER BY nt_ymd ASC, nt_time ASC  "

        rs = My_SELECT(myCon, SqlStr, WSREC.DBDir)
        iCnt = rs.Rows.Count
        Bar.Maximum = iCnt
        Bar.Value = 0
        If rs.Rows.Count > 0 Then
            For Each rw As DataRow In rs.Rows
                Bar.PerformStep()
                ' The key is nt_ymd and nt_time joined with no separator, so the pair has to be
                ' unique for each row to get its own entry.
                IniFile_Write(iniFile, "Notice", Trim(rw.Item("nt_ymd") & "") & Trim(rw.Item("nt_time") & ""), "1")
                Bar.Text = "공지사항 변환중1...." & Bar.Value & "/" & iCnt
            Next
            Bar.Refresh()
        End If
        rs = Nothing
        SqlStr = " SELECT * FROM noticehosp ORDER BY nh_auto ASC  "

        rs = My_SELECT(myCon, SqlStr, WSREC.DBDir)
        iCnt = rs.Rows.Count
        Bar.Maximum = iCnt
        Bar.Value = 0
        If rs.Rows.Count > 0 Then
            For Each rw As DataRow In rs.Rows
                Bar.PerformStep()
                ' noticehosp entries are keyed by nh_auto alone.
                IniFile_Write(iniFile, "HNotice", Trim(rw.Item("nh_auto")), "1")
                Bar.Text = "공지사항 변환중2...." & Bar.Value & "/" & iCnt
            Next
            Bar.Refresh()
        End If


        rs = Nothing

        ' Resets the bar, because this is the last progress display of the method.
        Bar.Value = 0
        Bar.Text = ""
    End Sub

    ''' <summary>
    ''' DBNull or Nothing concatenated with "" gives an empty string. The value is trimmed and then
    ''' escaped by MySqlHelper so it can be placed between single quotes.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return MySqlHelper.EscapeString(Trim(value & ""))
    End Function

    ''' <summary>
    ''' Parses with invariant culture and thousands separators allowed. For example, " 1,234.5 "
    ''' becomes 1234.5 and is returned as "1234.5", while an empty or non-numeric value returns the
    ''' unquoted literal NULL.
    ''' </summary>
    Private Function SqlNumber(ByVal value As Object) As String
        Dim num As Decimal
        If Decimal.TryParse(Trim(value & ""), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, num) Then
            Return num.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Returns pro_code for the program whose name matches exactly, skipping rows with pro_index
    ''' '0'. If several rows match, the first row returned is used.
    ''' </summary>
    Private Function ProgramCodeSeek(ByVal Program As String) As String

        Dim rs As DataTable = Nothing
        Dim SqlStr As String = ""

        SqlStr = " SELECT * FROM pronew "
        SqlStr += " WHERE pro_index <> '0'"
        SqlStr += " AND pro_myung = '" & MySqlHelper.EscapeString(Program & "") & "' "

        rs = My_SELECT(myCon, SqlStr, WSREC.DBDir)
        If rs.Rows.Count = 0 Then
            ProgramCodeSeek = "ZZZZ999999"
        Else
            ProgramCodeSeek = Trim(rs.Rows(0)("pro_code") & "")
        End If

        rs = Nothing

    End Function

    ''' <summary>
    ''' Builds a userAuthRecord from an auth row. It starts from the cleared defaults so the proAuth
    ''' array is already sized before it is filled.
    ''' </summary>
    Private Function uaReadFromRs(ByVal dR As DataRow) As userAuthRecord

        Dim authRec As userAuthRecord
        authRec = New userAuthRecord

        uaRecordClear(authRec)

        authRec.Index = Trim(dR("auth_index") & "")
        authRec.User = Trim(dR("auth_user") & "")
        authRec.ProCode = ""
        authRec.ProMyung = Trim(dR("auth_pro") & "")
        authRec.ProSeq = 0
        authRec.Auth = Trim(dR("auth_auth") & "")
        ' auth_auth may hold "YES" in any letter case or "1"; both become "1", and any other value
        ' becomes "0".
        If UCase(authRec.Auth) = "YES" Or Trim(authRec.Auth) = "1" Then
            authRec.Auth = "1"
        Else
            authRec.Auth = "0"
        End If

        authRec.Search = Trim(dR("auth_select") & "")
        ' The other flags keep "1" only for an exact "1" after trimming. Values such as "Y" or
        ' "YES" become "0".
        If Trim(authRec.Search) <> "1" Then
            authRec.Search = "0"
        End If

        authRec.Insert = Trim(dR("auth_insert") & "")
        If Trim(authRec.Insert) <> "1" Then
            authRec.Insert = "0"
        End If

        authRec.Update = Trim(dR("auth_update") & "")
        If Trim(authRec.Update) <> "1" Then
            authRec.Update = "0"
        End If

        authRec.Delete = Trim(dR("auth_delete") & "")
        If Trim(authRec.Delete) <> "1" Then
            authRec.Delete = "0"
        End If

        authRec.Printed = Trim(dR("auth_print") & "")
        If Trim(authRec.Printed) <> "1" Then
            authRec.Printed = "0"
        End If

        authRec.InUser = ""
        authRec.Etc1 = Trim(dR("auth_etc1") & "")
        authRec.Etc2 = Trim(dR("auth_etc2") & "")
        authRec.Etc3 = Trim(dR("auth_etc3") & "")

        ' Slot 0 is set to an empty string so that the joined string holds only the six flags in
        ' order.
        authRec.proAuth(0) = ""
        authRec.proAuth(1) = authRec.Auth
        authRec.proAuth(2) = authRec.Search
        authRec.proAuth(3) = authRec.Insert
        authRec.proAuth(4) = authRec.Update
        authRec.proAuth(5) = authRec.Delete
        authRec.proAuth(6) = authRec.Printed

        ' Example: Auth 1, Search 1, Insert 0, Update 0, Delete 0, Printed 1 gives oldAuth
        ' "110001".
        authRec.oldAuth = Join(authRec.proAuth, "")

        Return authRec

    End Function

    ''' <summary>
    ''' Resets every field of the record. Index defaults to "1", not to an empty string.
    ''' </summary>
    Private Sub uaRecordClear(ByRef uaR As userAuthRecord)

        uaR.Index = "1"
        uaR.User = ""
        uaR.ProCode = ""
        uaR.ProMyung = ""
        uaR.ProSeq = 0
        uaR.Auth = ""
        uaR.Search = ""
        uaR.Insert = ""
        uaR.Update = ""
        uaR.Delete = ""
        uaR.Printed = ""
        uaR.InUser = ""
        uaR.Etc1 = ""
        uaR.Etc2 = ""
        uaR.Etc3 = ""

        Dim iLoop As Integer
        ' ReDim Preserve grows proAuth up to upper bound 6, giving seven slots. Slots 1 to 6 get
        ' "0" and slot 0 is left unassigned, which is why uaReadFromRs sets it itself.
        For iLoop = 1 To 6
            ReDim Preserve uaR.proAuth(iLoop)
            uaR.proAuth(iLoop) = "0"
        Next

        uaR.newAuth = ""
        uaR.oldAuth = ""
        uaR.Ymd = ""
        uaR.Gubun = ""

    End Sub

    ''' <summary>
    ''' If the file does not exist, the first sheet of sprForm is left unchanged.
    ''' </summary>
    Private Sub fileToSpread(ByVal filePath As String)
        If File.Exists(filePath) Then
            ' The viewer is held as Object, so axSpreadConvert is bound at run time. Its result
            ' replaces sheet 0 of sprForm.
            Dim viewer As Object = DllReflection("cspEMRNewViewer.dll", "clsEMRNewViewer")
            sprForm.Sheets(0) = viewer.axSpreadConvert(filePath)
        End If
    End Sub

    ''' <summary>
    ''' MRF 폼 데이터 압축
    ''' </summary>
    Private Sub mrfConv(Optional code As String = Nothing)
        ' Selects only forms whose ecf_etc3 is neither '1' nor '2'. A form that finishes below is
        ' set to '2', so a later run skips it and only retries forms that failed.
        Dim xSql As String =
            vbCrLf & "SELECT ecf_auto, ecf_mrfcode FROM emrchartforms" &
            vbCrLf & "WHERE ecf_etc3 NOT IN ('1', '2') "
        If Not String.IsNullOrWhiteSpace(code) Then
            xSql +=
                vbCrLf & String.Format("AND ecf_mrfcode = '{0}'", MySqlHelper.EscapeString(code))
        End If
        xSql +=
            vbCrLf & "ORDER BY ecf_mrfcode "

        Dim dt As DataTable = My_SELECT(myCon, xSql, "emr")
        Dim cnt As Integer = 0
        Dim total As Integer = dt.Rows.Count
        Dim blob As BlobReader = Nothing

        If total > 0 Then
            For Each dr As DataRow In dt.Rows
                ' The BlobReader created for the previous row is passed into the constructor of
                ' the new one.
                blob = New BlobReader(blob)
                blob.Owner = Me
                Dim ecfAuto As Double = dr("ecf_auto")
                Dim mrfCode As String = Trim(dr("ecf_mrfcode") & "")
                ' Each form's data sits in its own table named from its code. Example: code "A01"
                ' reads emrfA01 and uses temp\FA01.ss7 as the blob file path.
                Dim mrfTable As String = $"emrf{mrfCode}"
                blob.FilePath = $"{Application.StartupPath}\temp\F{mrfCode}.ss7"
                blob.Reader = Nothing
                Try
                    xSql = $"SELECT emrf_dup, emrf_image, emrf_file FROM {mrfTable}
                            WHERE emrf_ecfauto = {ecfAuto}"
                    blob.Reader = MyReader(myCon, xSql, "emr")

                    ' Each emrf_dup row of the form is read and prepared separately. The image is
                    ' compressed only when it is not NULL; otherwise Nothing is passed for ?1.
                    If blob.Reader.HasRows Then
                        Dim paramByte As New List(Of Tuple(Of String, Byte(), Byte()))

                        While blob.Reader.Read
                            Dim compressedImage As Byte() = Nothing
                            Dim compressedFile As Byte()
                            Dim dup As Integer = CInt(blob.Reader("emrf_dup"))

                            If Not IsDBNull(blob.Reader("emrf_image")) Then
                                compressedImage = CompressByte(TryCast(blob.Reader("emrf_image"), Byte()))
                            End If
                            ' ReadBlob reads emrf_file through the blob's FilePath and Reader set
                            ' above.
                            compressedFile = blob.ReadBlob("emrf_file")
                            xSql = $"UPDATE {mrfTable} SET 
                                      emrf_image = ?1,
                                      emrf_file = ?2
                                    WHERE emrf_ecfauto = {ecfAuto}
                                    AND emrf_dup = {dup};"
                            ' The UPDATE statements are only queued here. They run after the
                            ' reader is closed, because a MySQL connection cannot run other
                            ' commands while a data reader is still open on it.
                            paramByte.Add(Tuple.Create(xSql, compressedImage, compressedFile))
                        End While
                        blob.Reader.Close()
                        blob.Reader.Dispose()

                        ' Writes both byte arrays for each emrf_dup row through the ?1 and ?2
                        ' parameters.
                        For Each qValue As Tuple(Of String, Byte(), Byte()) In paramByte
                            byteToBlobField(myCon, qValue.Item1, "emr", qValue.Item2, qValue.Item3)
                        Next
                        ' The form is marked as done only after all of its rows have been
                        ' rewritten. If an exception occurs first, this line is skipped and the
                        ' form keeps its old ecf_etc3 value.
                        xSql = $"UPDATE emrchartforms SET 
                                  ecf_etc3 = '2' 
                                WHERE ecf_auto = {ecfAuto};"
                        My_EXECUTE(myCon, xSql, "emr")
                    Else
                        blob.Reader.Close()
                        blob.Reader.Dispose()
                    End If
                Catch ex As Exception
                    ' Closes a reader that the exception left open, so the next form's queries can
                    ' use the connection. The loop then carries on with the next form.
                    If blob.Reader IsNot Nothing AndAlso Not blob.Reader.IsClosed Then
                        blob.Reader.Close()
                        blob.Reader.Dispose()
                    End If
                End Try
                cnt += 1
                Bar.Text = $"압축변환중...{mrfCode} ({ecfAuto}) - ({cnt}/{total})"
                ' Progress is shown as a whole percentage. For example, 3 of 8 forms gives
                ' Int(37.5), which is 37.
                Bar.Value = Int(cnt / total * 100)
                Application.DoEvents()
            Next
        End If
        dt.Dispose()
    End Sub

End Class
