' Copies one kind of certificate out of the jinlist header table and the jgsogoen detail table
' into certificate-list entries, under form code "0205". JgSogoenConv first selects the header
' rows, optionally limited to the chkTerm period, then makes sure the detail table exists and
' downloads three form versions. It then walks the headers in descending jl_num order and fills
' the shared clR record with patient, hospital and doctor data from each header's first joined
' detail row. Unless CertificateListExist reports the entry already present, it writes a header
' with CLDataConv and then one value per form control with CLADataConv. Two detail layouts are
' read: one column per field, or one delimited jg_formtext string.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread.Model
Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient
Imports cspModels.modTables
Imports FarPoint.Win.Spread
Imports DevComponents.DotNetBar

Partial Public Class frmConv
	Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False without converting anything when the header query throws or finds no rows, or
    ''' when the jgsogoen table is missing. Otherwise it visits every header row and returns True,
    ''' even if every row was skipped or failed inside its own Try. clR is cleared only once, before
    ''' the loop, so any field a row does not assign keeps the previous row's value; in practice
    ''' every field used below is reassigned for each row.
    ''' </summary>
    Private Function JgSogoenConv() As Boolean
        Dim SQL As String = ""
        ' Header rows from jinlist. It stays Nothing if the query throws, and the emptiness check
        ' below treats that the same as zero rows.
        Dim myList As DataTable = Nothing
        Dim subSQL As String = ""
        ' Detail rows for the current header. It is reassigned on every iteration and only its
        ' first row is ever read.
        Dim subList As DataTable = Nothing

        ' Total number of header rows, used as the denominator of the progress percentage.
        Dim nCount As Integer
        ' One-based position of the row being processed. It is incremented before the progress
        ' text is built, so the first row shows 1 / n and the last shows n / n.
        Dim nCnt As Integer = 0

        Dim sSYmd As String = "" '시작일자
        Dim sEYmd As String = "" '종료일자
        ' Both bounds are filled only when the period box is ticked. Removing the hyphens turns a
        ' picker text such as "2023-01-11" into "20230111" before it is compared with jl_ymd. When
        ' the box is unticked both stay empty and the date clause is not added at all, so they are
        ' never sent to the database.
        If chkTerm.CheckState = System.Windows.Forms.CheckState.Checked Then
            sSYmd = Replace(StartDate.Text, "-", "")
            sEYmd = Replace(EndDate.Text, "-", "")
        End If
        Try
            ' The header query selects every column of jinlist, restricted to rows of kind "28".
            ' The same code "28" is handed to JindanListConv once the loop ends.
            SQL = " SELECT * FROM jinlist"
            SQL = SQL & " WHERE jl_gubun = '" & "28" & "' "
            ' Rows whose jl_dc is exactly '1' are left out. Under SQL rules a NULL jl_dc makes the
            ' comparison unknown rather than true, so rows with a NULL jl_dc are left out as well.
            SQL = SQL & " AND jl_dc <> '1' "
            If chkTerm.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' BETWEEN includes both end dates. Each bound passes through
                ' MySqlHelper.EscapeString before it is placed inside single quotes in the
                ' statement text. The clause is appended only under the same check-box condition
                ' that filled the bounds above.
                SQL = SQL & " AND jl_ymd between '" & MySqlHelper.EscapeString(sSYmd) & "' AND '" & MySqlHelper.EscapeString(sEYmd) & "' "
            End If
            ' Descending jl_num order means the progress bar starts at the highest number and
            ' works downwards.
            SQL = SQL & " ORDER BY jl_num DESC "
            ' The statement runs on the form's connection myCon against the database named in
            ' WSREC.DBDir. Any exception it raises is caught just below instead of ending the
            ' function.
            myList = My_SELECT(myCon, SQL, WSREC.DBDir)
        Catch ex As Exception
            ' A failed header query is only logged, together with its SQL text. Execution then
            ' falls through to the emptiness check, which returns False because myList was never
            ' assigned.
            ErrLog("csp제증명Conv", "Frm제증명Conv.JgSogoenConv()", SQL, True)
        End Try

        ' OrElse short-circuits, so Rows is never touched when myList is Nothing. With nothing to
        ' convert the function reports False before any form download or table check.
        If myList Is Nothing OrElse myList.Rows.Count = 0 Then
            myList = Nothing
            JgSogoenConv = False
            Exit Function
        End If

        ' The shared record is reset once for the whole run. It then receives the form code and
        ' display name that every certificate converted in this run carries.
        CertificateListRecordClear(clR)
        clR.Form = "0205"
        clR.Formname = "장기요양소견서"
        ' This check comes after the header query. If the jgsogoen detail table is absent from
        ' WSREC.DBDir, no detail row could ever be joined, so the run stops with False before any
        ' form is downloaded or any row is touched.
        If TableExist(myCon, "", WSREC.DBDir, "jgsogoen", False) = False Then
            JgSogoenConv = False
            Exit Function
        End If
        ' Called exactly once, after the table is known to exist and before any detail row is
        ' read.
        JgSogoenFieldCheck()
        ' These three strings are the only versions downloaded. The mapping further down assigns
        ' clR.Version only "20230111" or "20230927", and the layout Select handles only those two.
        ' "20230302" is therefore downloaded but never chosen for a row in this function.
        Dim cversion As String() = {"20230111", "20230302", "20230927"}

        For Each cv As String In cversion
            ' Each version of form "0205" is downloaded in turn. Its attribute definitions are
            ' fetched only when that download returns True. A False result for one version does
            ' not stop the remaining versions.
            If FormDownLoad(clR.Form, cv) = True Then
                FormAttrDownLoad(clR.Form, cv)
            End If
        Next

        ' nCount is at least 1 at this point, because an empty result returned earlier, so the
        ' percentage below never divides by zero.
        nCount = myList.Rows.Count
        For Each dR As DataRow In myList.Rows
            ' Lets the window repaint the progress bar and process pending messages between rows.
            ' This also means user input can be handled while the conversion is still running.
            System.Windows.Forms.Application.DoEvents()
            nCnt = nCnt + 1
            ' The progress text shows the position, the total, and the row's number, chart and
            ' name. Appending "" turns a DBNull column into empty text before Trim, the same idiom
            ' used for every column read in this function.
            Bar.Text = "장기요양소견서 ( " & nCnt & " / " & nCount & " ) " & Trim(dR("jl_num") & "") & " " & Trim(dR("jl_chart") & "") & " " & Trim(dR("jl_suname") & "")
            ' The ratio is a Double; for example, row 1 of 3 gives 33.33…, which is converted
            ' implicitly to the progress value. The last row always gives exactly 100.
            Bar.Value = (nCnt / nCount) * 100
            ' Header columns are copied into the shared record. Num later keys both the detail
            ' query and the existence check. Balhang, the jl_ymd value, and Meonheo feed
            ' DocInfoSeek. Balhang is also written unchanged as the issue date.
            clR.Saup = Trim(dR("jl_saup") & "")
            clR.Num = Trim(dR("jl_num") & "")
            clR.Chart = Trim(dR("jl_chart") & "")
            clR.Suname = Trim(dR("jl_suname") & "")
            clR.Balhang = Trim(dR("jl_ymd") & "")
            clR.Jinchal = Trim(dR("jl_jinchal") & "")
            clR.Meonheo = Trim(dR("jl_meonheo") & "")
            clR.Username = Trim(dR("jl_inuser") & "")
            Try
                ' Decryptsql supplies one extra select expression built from jg_jumin. Its second
                ' argument matches the column name that is read back as "jumin" further down;
                ' DataTable resolves that name regardless of case.
                subSQL = " SELECT *, " & Decryptsql("jg_jumin", "Jumin") & "  FROM jgsogoen"
                ' Because the join is INNER on the chart number, a detail row whose chart has no
                ' matching wj row is not returned. The header is then skipped exactly as if it had
                ' no detail at all.
                subSQL = subSQL & " INNER JOIN wj ON jg_chart = wj_chart "
                ' Detail rows are matched to the header only by jg_num. The number passes through
                ' MySqlHelper.EscapeString before it is quoted. If several rows match, only the
                ' first is used below.
                subSQL = subSQL & " WHERE jg_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                subList = My_SELECT(myCon, subSQL, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.JgSogoenConv()", subSQL, True)
                ' A failed detail query is logged and the row is skipped. The jump goes to the
                ' label directly before Next, so the loop continues with the next header.
                GoTo continueLoop
            End Try
            ' A header with no joined detail row produces no certificate entry and no log line.
            If subList.Rows.Count = 0 Then
                GoTo continueLoop
            End If
            ' Only the first detail row is read. Every .Item in the block below refers to that
            ' row.
            With subList.Rows(0)
                Dim strVer As String = Trim(.Item("jg_version") & "")
                ' The stored jg_version decides which of the two layouts below is read. Only
                ' "20230301" selects the delimited jg_formtext layout, which is tagged "20230927".
                ' "00000000", an empty value or any other value falls back to "20230111", the
                ' column-per-field layout.
                Select Case strVer
                    Case "20230301"
                        clR.Version = "20230927"
                    Case "00000000"
                        clR.Version = "20230111"
                    Case Else
                        clR.Version = "20230111" '2023년1월11일 개정이전 양식
                End Select
                ' The selected decrypted column is passed once more through DecryptValue with the
                ' WSREC.Setup237 setting before it is kept. Age and Sex below are both derived
                ' from this result, so an empty result affects both.
                clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                ' Today's date goes in as eight digits in yyyyMMdd form. Only the first three
                ' characters of NaiGaesan's result are kept, and Val reads their leading digits; a
                ' result starting with a non-digit therefore gives 0.
                clR.Age = Val(Microsoft.VisualBasic.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                ' The seventh character of the decrypted value decides the sex text. Odd digits
                ' give "남". Anything else, including an even digit, a hyphen or the empty string
                ' that Mid returns for a short value, gives "여".
                Select Case Mid(clR.Jumin, 7, 1)
                    Case "1", "3", "5", "7", "9" '남자     
                        clR.Sex = "남"
                    Case Else  '여자
                        clR.Sex = "여"
                End Select
                ' Patient contact fields come straight from the detail row, trimmed, with DBNull
                ' turned into empty text.
                clR.Tel = Trim(.Item("jg_tel") & "")
                clR.Post = Trim(.Item("jg_post") & "")
                clR.Juso = Trim(.Item("jg_juso") & "")
                clR.DoctorName = Trim(.Item("jg_doctorname") & "")
                ' Hospital details are looked up by code for the row's jl_saup value, so rows with
                ' different saup values get their own hospital data. HosName joins two of these
                ' lookups with a single space, so it is a lone space when both are empty.
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")
                ' Called with the licence number, issue date, saup and doctor name. clR.Kwamok is
                ' passed in here and is then used on the next line, prefixed with "16", as the
                ' lookup key for the subject name.
                DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' Conversion happens only when this returns False. The call receives Reconv and
                ' Addconv along with claR.clAuto, and claR.clAuto is what CLDataConv receives
                ' next. The existence check thus runs before any write for this row; when it
                ' returns True the row is passed over silently.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                    Try
                        ' Creates the certificate-list entry for claR.clAuto. Each CLADataConv
                        ' call after it writes one named control value. The optional third
                        ' argument ("000", "001", …) picks one item of a multi-item control such
                        ' as a radio group.
                        CLDataConv(claR.clAuto)
                        ' The serial number is formatted with a hyphen after the first four digit
                        ' places. Num "12345" gives Val 12345 and prints "0000-012345". A
                        ' non-numeric Num gives Val 0 and prints "0000-000000".
                        CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"))
                        ' Fields with no source in the stored data are written as empty text; the
                        ' same applies to the signature and seal fields below.
                        CLADataConv("tx접수번호", "")
                        CLADataConv("tx수진자명", clR.Suname)
                        CLADataConv("lb주민번호", clR.Jumin)
                        CLADataConv("tx나이", clR.Age)
                        CLADataConv("tx전화번호", clR.Tel)
                        ' This control receives fixed label text rather than patient data.
                        CLADataConv("tt주소12", "주 소 :")
                        CLADataConv("tx주소AREA", clR.Juso)
                        ' Exactly one of the two age items is set: 65 and over marks item 000, and
                        ' anything below marks item 001. Because Age came from Val, an age that
                        ' could not be read counts as 0 and lands in the under-65 item.
                        If Val(clR.Age) >= 65 Then
                            CLADataConv("co나이", "1", "000")
                            CLADataConv("co나이", "0", "001")
                        ElseIf Val(clR.Age) < 65 Then
                            CLADataConv("co나이", "0", "000")
                            CLADataConv("co나이", "1", "001")
                        End If
                        ' The issue date is jl_ymd exactly as stored in the header, without
                        ' reformatting.
                        CLADataConv("dt발행일", clR.Balhang)
                        CLADataConv("tx의사성명", clR.DoctorName)
                        CLADataConv("tx의사면허번호", clR.Meonheo)
                        CLADataConv("lb병원명칭", clR.HosName)
                        CLADataConv("lb병원요양기호", clR.Yoyangkiho)
                        CLADataConv("ta병원주소", clR.HosJuso)
                        CLADataConv("lb병원전화번호", clR.HosTel)
                        CLADataConv("txDocSign", "")
                        CLADataConv("tx병원직인", "")

                        '아래는 변환 전 양식
                        '장기요양 소견서
                        Select Case clR.Version
                            ' Column-per-field layout. Every form item has its own jgsogoen
                            ' column, and each multi-check item is stored as one string of
                            ' single-character flags that is read position by position.
                            Case "20230111"
                                ' Left and Mid return an empty string instead of failing when the
                                ' string is shorter than the requested position, so a short or
                                ' empty jg_1_chk writes empty values for the missing boxes. Trim
                                ' runs first, so a leading space would shift every later position
                                ' by one.
                                CLADataConv("ck_1_chk1", Microsoft.VisualBasic.Left(Trim(.Item("jg_1_chk") & ""), 1))
                                CLADataConv("ck_1_chk2", Mid(Trim(.Item("jg_1_chk") & ""), 2, 1))
                                CLADataConv("ck_1_chk3", Mid(Trim(.Item("jg_1_chk") & ""), 3, 1))
                                CLADataConv("ck_1_chk4", Mid(Trim(.Item("jg_1_chk") & ""), 4, 1))
                                CLADataConv("ck_1_chk5", Mid(Trim(.Item("jg_1_chk") & ""), 5, 1))
                                CLADataConv("ck_1_chk6", Mid(Trim(.Item("jg_1_chk") & ""), 6, 1))
                                CLADataConv("ck_1_chk7", Mid(Trim(.Item("jg_1_chk") & ""), 7, 1))
                                CLADataConv("ck_1_chk8", Mid(Trim(.Item("jg_1_chk") & ""), 8, 1))
                                CLADataConv("ck_1_chk9", Mid(Trim(.Item("jg_1_chk") & ""), 9, 1))
                                CLADataConv("ck_1_chk10", Mid(Trim(.Item("jg_1_chk") & ""), 10, 1))
                                CLADataConv("ck_1_chk11", Mid(Trim(.Item("jg_1_chk") & ""), 11, 1))
                                CLADataConv("ck_1_chk12", Mid(Trim(.Item("jg_1_chk") & ""), 12, 1))
                                CLADataConv("ck_1_chk13", Mid(Trim(.Item("jg_1_chk") & ""), 13, 1))
                                CLADataConv("ck_1_chk14", Mid(Trim(.Item("jg_1_chk") & ""), 14, 1))
                                CLADataConv("ck_1_chk15", Mid(Trim(.Item("jg_1_chk") & ""), 15, 1))
                                CLADataConv("ck_1_chk16", Mid(Trim(.Item("jg_1_chk") & ""), 16, 1))
                                CLADataConv("ck_1_chk17", Mid(Trim(.Item("jg_1_chk") & ""), 17, 1))
                                CLADataConv("ck_1_chk18", Mid(Trim(.Item("jg_1_chk") & ""), 18, 1))
                                CLADataConv("ck_1_chk19", Mid(Trim(.Item("jg_1_chk") & ""), 19, 1))
                                CLADataConv("ck_1_chk20", Mid(Trim(.Item("jg_1_chk") & ""), 20, 1))
                                ' The 21st box takes the last character. That is position 21 only
                                ' when the string is exactly 21 characters; with 20 characters it
                                ' repeats the flag already written to box 20.
                                CLADataConv("ck_1_chk21", Microsoft.VisualBasic.Right(Trim(.Item("jg_1_chk") & ""), 1))
                                CLADataConv("tx_2_a_txt1", Trim(.Item("jg_2_a_txt1") & ""))
                                CLADataConv("tx_2_a_txt2", Trim(.Item("jg_2_a_txt2") & ""))
                                CLADataConv("tx_2_a_txt3", Trim(.Item("jg_2_a_txt3") & ""))

                                ' Up to three onset dates are stored in separate columns. They are
                                ' read into local strings so each can be length-checked before
                                ' being split.
                                Dim s발병일1 As String = Trim(.Item("jg_2_a_ymd1") & "")
                                Dim s발병일2 As String = Trim(.Item("jg_2_a_ymd2") & "")
                                Dim s발병일3 As String = Trim(.Item("jg_2_a_ymd3") & "")

                                '옵셔널 발병일1~3
                                If s발병일1.Length = 8 Then
                                    ' A date counts only at exactly eight characters, split as
                                    ' four, two and two: "12345678" gives "1234", "56" and "78".
                                    ' Item 000 receives the first date, 001 the second and 002 the
                                    ' third.
                                    CLADataConv("tx발병년", Microsoft.VisualBasic.Left(s발병일1, 4), "000")
                                    CLADataConv("tx발병월", Mid(s발병일1, 5, 2), "000")
                                    CLADataConv("tx발병일", Mid(s발병일1, 7, 2), "000")
                                Else
                                    ' Any other length, including empty, writes empty text to all
                                    ' three parts of that slot, so no previous value remains in
                                    ' it.
                                    CLADataConv("tx발병년", "", "000")
                                    CLADataConv("tx발병월", "", "000")
                                    CLADataConv("tx발병일", "", "000")
                                End If
                                ' Second onset date, following the same rules, written to item
                                ' 001.
                                If s발병일2.Length = 8 Then
                                    CLADataConv("tx발병년", Microsoft.VisualBasic.Left(s발병일2, 4), "001")
                                    CLADataConv("tx발병월", Mid(s발병일2, 5, 2), "001")
                                    CLADataConv("tx발병일", Mid(s발병일2, 7, 2), "001")
                                Else
                                    CLADataConv("tx발병년", "", "001")
                                    CLADataConv("tx발병월", "", "001")
                                    CLADataConv("tx발병일", "", "001")
                                End If
                                ' Third onset date, following the same rules, written to item 002.
                                If s발병일3.Length = 8 Then
                                    CLADataConv("tx발병년", Microsoft.VisualBasic.Left(s발병일3, 4), "002")
                                    CLADataConv("tx발병월", Mid(s발병일3, 5, 2), "002")
                                    CLADataConv("tx발병일", Mid(s발병일3, 7, 2), "002")
                                Else
                                    CLADataConv("tx발병년", "", "002")
                                    CLADataConv("tx발병월", "", "002")
                                    CLADataConv("tx발병일", "", "002")
                                End If

                                ' Free-text field, trimmed and copied unchanged.
                                CLADataConv("ta_2_b_txt", Trim(.Item("jg_2_b_txt") & ""))

                                '선택 : 0
                                Select Case Trim(.Item("jg_2_c_opt") & "")
                                    ' Single choice among four items: the stored digit selects the
                                    ' item that gets "1", and the other three get "0". A value
                                    ' outside "0" to "3", such as an empty column, matches no Case
                                    ' and writes nothing for this group.
                                    Case "0"
                                        '치매
                                        CLADataConv("co_2_c_opt", "1", "000")
                                        CLADataConv("co_2_c_opt", "0", "001")
                                        CLADataConv("co_2_c_opt", "0", "002")
                                        CLADataConv("co_2_c_opt", "0", "003")
                                    Case "1"
                                        '뇌혈관
                                        CLADataConv("co_2_c_opt", "0", "000")
                                        CLADataConv("co_2_c_opt", "1", "001")
                                        CLADataConv("co_2_c_opt", "0", "002")
                                        CLADataConv("co_2_c_opt", "0", "003")
                                    Case "2"
                                        CLADataConv("co_2_c_opt", "0", "000")
                                        CLADataConv("co_2_c_opt", "0", "001")
                                        CLADataConv("co_2_c_opt", "1", "002")
                                        CLADataConv("co_2_c_opt", "0", "003")
                                    Case "3"
                                        CLADataConv("co_2_c_opt", "0", "000")
                                        CLADataConv("co_2_c_opt", "0", "001")
                                        CLADataConv("co_2_c_opt", "0", "002")
                                        CLADataConv("co_2_c_opt", "1", "003")
                                End Select
                                ' Text that accompanies the four-way choice above. It is written
                                ' whatever the choice was, including when the choice wrote
                                ' nothing.
                                CLADataConv("tx_2_c_txt", Trim(.Item("jg_2_c_txt") & ""))

                                '3. 전반적 상태(최근 기준)
                                '  가. 신체기능 상태
                                '  1) 옵션1 - 선택 1
                                Select Case Trim(.Item("jg_3_a_1_opt1") & "")
                                    ' Six-way single choice: the stored digit "0" to "5" is the
                                    ' index of the item set to "1", and the other five get "0".
                                    ' The same mapping repeats for opt2, opt3 and opt4, each
                                    ' reading its own column.
                                    Case "0"
                                        CLADataConv("co_3_a_1_opt1", "1", "000")
                                        CLADataConv("co_3_a_1_opt1", "0", "001")
                                        CLADataConv("co_3_a_1_opt1", "0", "002")
                                        CLADataConv("co_3_a_1_opt1", "0", "003")
                                        CLADataConv("co_3_a_1_opt1", "0", "004")
                                        CLADataConv("co_3_a_1_opt1", "0", "005")
                                    Case "1"
                                        CLADataConv("co_3_a_1_opt1", "0", "000")
                                        CLADataConv("co_3_a_1_opt1", "1", "001")
                                        CLADataConv("co_3_a_1_opt1", "0", "002")
                                        CLADataConv("co_3_a_1_opt1", "0", "003")
                                        CLADataConv("co_3_a_1_opt1", "0", "004")
                                        CLADataConv("co_3_a_1_opt1", "0", "005")
                                    Case "2"
                                        CLADataConv("co_3_a_1_opt1", "0", "000")
                                        CLADataConv("co_3_a_1_opt1", "0", "001")
                                        CLADataConv("co_3_a_1_opt1", "1", "002")
                                        CLADataConv("co_3_a_1_opt1", "0", "003")
                                        CLADataConv("co_3_a_1_opt1", "0", "004")
                                        CLADataConv("co_3_a_1_opt1", "0", "005")
                                    Case "3"
                                        CLADataConv("co_3_a_1_opt1", "0", "000")
                                        CLADataConv("co_3_a_1_opt1", "0", "001")
                                        CLADataConv("co_3_a_1_opt1", "0", "002")
                                        CLADataConv("co_3_a_1_opt1", "1", "003")
                                        CLADataConv("co_3_a_1_opt1", "0", "004")
                                        CLADataConv("co_3_a_1_opt1", "0", "005")
                                    Case "4"
                                        CLADataConv("co_3_a_1_opt1", "0", "000")
                                        CLADataConv("co_3_a_1_opt1", "0", "001")
                                        CLADataConv("co_3_a_1_opt1", "0", "002")
                                        CLADataConv("co_3_a_1_opt1", "0", "003")
                                        CLADataConv("co_3_a_1_opt1", "1", "004")
                                        CLADataConv("co_3_a_1_opt1", "0", "005")
                                    Case "5"
                                        CLADataConv("co_3_a_1_opt1", "0", "000")
                                        CLADataConv("co_3_a_1_opt1", "0", "001")
                                        CLADataConv("co_3_a_1_opt1", "0", "002")
                                        CLADataConv("co_3_a_1_opt1", "0", "003")
                                        CLADataConv("co_3_a_1_opt1", "0", "004")
                                        CLADataConv("co_3_a_1_opt1", "1", "005")
                                End Select

                                ' Same six-way mapping for the second column; an unmatched value
                                ' again leaves the whole group unwritten.
                                Select Case Trim(.Item("jg_3_a_1_opt2") & "")
                                    Case "0"
                                        CLADataConv("co_3_a_1_opt2", "1", "000")
                                        CLADataConv("co_3_a_1_opt2", "0", "001")
                                        CLADataConv("co_3_a_1_opt2", "0", "002")
                                        CLADataConv("co_3_a_1_opt2", "0", "003")
                                        CLADataConv("co_3_a_1_opt2", "0", "004")
                                        CLADataConv("co_3_a_1_opt2", "0", "005")
                                    Case "1"
                                        CLADataConv("co_3_a_1_opt2", "0", "000")
                                        CLADataConv("co_3_a_1_opt2", "1", "001")
                                        CLADataConv("co_3_a_1_opt2", "0", "002")
                                        CLADataConv("co_3_a_1_opt2", "0", "003")
                                        CLADataConv("co_3_a_1_opt2", "0", "004")
                                        CLADataConv("co_3_a_1_opt2", "0", "005")
                                    Case "2"
                                        CLADataConv("co_3_a_1_opt2", "0", "000")
                                        CLADataConv("co_3_a_1_opt2", "0", "001")
                                        CLADataConv("co_3_a_1_opt2", "1", "002")
                                        CLADataConv("co_3_a_1_opt2", "0", "003")
                                        CLADataConv("co_3_a_1_opt2", "0", "004")
                                        CLADataConv("co_3_a_1_opt2", "0", "005")
                                    Case "3"
                                        CLADataConv("co_3_a_1_opt2", "0", "000")
                                        CLADataConv("co_3_a_1_opt2", "0", "001")
                                        CLADataConv("co_3_a_1_opt2", "0", "002")
                                        CLADataConv("co_3_a_1_opt2", "1", "003")
                                        CLADataConv("co_3_a_1_opt2", "0", "004")
                                        CLADataConv("co_3_a_1_opt2", "0", "005")
                                    Case "4"
                                        CLADataConv("co_3_a_1_opt2", "0", "000")
                                        CLADataConv("co_3_a_1_opt2", "0", "001")
                                        CLADataConv("co_3_a_1_opt2", "0", "002")
                                        CLADataConv("co_3_a_1_opt2", "0", "003")
                                        CLADataConv("co_3_a_1_opt2", "1", "004")
                                        CLADataConv("co_3_a_1_opt2", "0", "005")
                                    Case "5"
                                        CLADataConv("co_3_a_1_opt2", "0", "000")
                                        CLADataConv("co_3_a_1_opt2", "0", "001")
                                        CLADataConv("co_3_a_1_opt2", "0", "002")
                                        CLADataConv("co_3_a_1_opt2", "0", "003")
                                        CLADataConv("co_3_a_1_opt2", "0", "004")
                                        CLADataConv("co_3_a_1_opt2", "1", "005")
                                End Select

                                ' Same six-way mapping for the third column.
                                Select Case Trim(.Item("jg_3_a_1_opt3") & "")
                                    Case "0"
                                        CLADataConv("co_3_a_1_opt3", "1", "000")
                                        CLADataConv("co_3_a_1_opt3", "0", "001")
                                        CLADataConv("co_3_a_1_opt3", "0", "002")
                                        CLADataConv("co_3_a_1_opt3", "0", "003")
                                        CLADataConv("co_3_a_1_opt3", "0", "004")
                                        CLADataConv("co_3_a_1_opt3", "0", "005")
                                    Case "1"
                                        CLADataConv("co_3_a_1_opt3", "0", "000")
                                        CLADataConv("co_3_a_1_opt3", "1", "001")
                                        CLADataConv("co_3_a_1_opt3", "0", "002")
                                        CLADataConv("co_3_a_1_opt3", "0", "003")
                                        CLADataConv("co_3_a_1_opt3", "0", "004")
                                        CLADataConv("co_3_a_1_opt3", "0", "005")
                                    Case "2"
                                        CLADataConv("co_3_a_1_opt3", "0", "000")
                                        CLADataConv("co_3_a_1_opt3", "0", "001")
                                        CLADataConv("co_3_a_1_opt3", "1", "002")
                                        CLADataConv("co_3_a_1_opt3", "0", "003")
                                        CLADataConv("co_3_a_1_opt3", "0", "004")
                                        CLADataConv("co_3_a_1_opt3", "0", "005")
                                    Case "3"
                                        CLADataConv("co_3_a_1_opt3", "0", "000")
                                        CLADataConv("co_3_a_1_opt3", "0", "001")
                                        CLADataConv("co_3_a_1_opt3", "0", "002")
                                        CLADataConv("co_3_a_1_opt3", "1", "003")
                                        CLADataConv("co_3_a_1_opt3", "0", "004")
                                        CLADataConv("co_3_a_1_opt3", "0", "005")
                                    Case "4"
                                        CLADataConv("co_3_a_1_opt3", "0", "000")
                                        CLADataConv("co_3_a_1_opt3", "0", "001")
                                        CLADataConv("co_3_a_1_opt3", "0", "002")
                                        CLADataConv("co_3_a_1_opt3", "0", "003")
                                        CLADataConv("co_3_a_1_opt3", "1", "004")
                                        CLADataConv("co_3_a_1_opt3", "0", "005")
                                    Case "5"
                                        CLADataConv("co_3_a_1_opt3", "0", "000")
                                        CLADataConv("co_3_a_1_opt3", "0", "001")
                                        CLADataConv("co_3_a_1_opt3", "0", "002")
                                        CLADataConv("co_3_a_1_opt3", "0", "003")
                                        CLADataConv("co_3_a_1_opt3", "0", "004")
                                        CLADataConv("co_3_a_1_opt3", "1", "005")
                                End Select

                                ' Same six-way mapping for the fourth column.
                                Select Case Trim(.Item("jg_3_a_1_opt4") & "")
                                    Case "0"
                                        CLADataConv("co_3_a_1_opt4", "1", "000")
                                        CLADataConv("co_3_a_1_opt4", "0", "001")
                                        CLADataConv("co_3_a_1_opt4", "0", "002")
                                        CLADataConv("co_3_a_1_opt4", "0", "003")
                                        CLADataConv("co_3_a_1_opt4", "0", "004")
                                        CLADataConv("co_3_a_1_opt4", "0", "005")
                                    Case "1"
                                        CLADataConv("co_3_a_1_opt4", "0", "000")
                                        CLADataConv("co_3_a_1_opt4", "1", "001")
                                        CLADataConv("co_3_a_1_opt4", "0", "002")
                                        CLADataConv("co_3_a_1_opt4", "0", "003")
                                        CLADataConv("co_3_a_1_opt4", "0", "004")
                                        CLADataConv("co_3_a_1_opt4", "0", "005")
                                    Case "2"
                                        CLADataConv("co_3_a_1_opt4", "0", "000")
                                        CLADataConv("co_3_a_1_opt4", "0", "001")
                                        CLADataConv("co_3_a_1_opt4", "1", "002")
                                        CLADataConv("co_3_a_1_opt4", "0", "003")
                                        CLADataConv("co_3_a_1_opt4", "0", "004")
                                        CLADataConv("co_3_a_1_opt4", "0", "005")
                                    Case "3"
                                        CLADataConv("co_3_a_1_opt4", "0", "000")
                                        CLADataConv("co_3_a_1_opt4", "0", "001")
                                        CLADataConv("co_3_a_1_opt4", "0", "002")
                                        CLADataConv("co_3_a_1_opt4", "1", "003")
                                        CLADataConv("co_3_a_1_opt4", "0", "004")
                                        CLADataConv("co_3_a_1_opt4", "0", "005")
                                    Case "4"
                                        CLADataConv("co_3_a_1_opt4", "0", "000")
                                        CLADataConv("co_3_a_1_opt4", "0", "001")
                                        CLADataConv("co_3_a_1_opt4", "0", "002")
                                        CLADataConv("co_3_a_1_opt4", "0", "003")
                                        CLADataConv("co_3_a_1_opt4", "1", "004")
                                        CLADataConv("co_3_a_1_opt4", "0", "005")
                                    Case "5"
                                        CLADataConv("co_3_a_1_opt4", "0", "000")
                                        CLADataConv("co_3_a_1_opt4", "0", "001")
                                        CLADataConv("co_3_a_1_opt4", "0", "002")
                                        CLADataConv("co_3_a_1_opt4", "0", "003")
                                        CLADataConv("co_3_a_1_opt4", "0", "004")
                                        CLADataConv("co_3_a_1_opt4", "1", "005")
                                End Select

                                '2)자세 및 움직임
                                CLADataConv("ck_3_a_2_chk1", Microsoft.VisualBasic.Left(Trim(.Item("jg_3_a_2_chk") & ""), 1))
                                ' Boxes 2 to 7 read positions 2 to 7 of jg_3_a_2_chk directly, in
                                ' line with box 1 above.
                                CLADataConv("ck_3_a_2_chk2", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 2, 1))
                                CLADataConv("ck_3_a_2_chk3", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 3, 1))
                                CLADataConv("ck_3_a_2_chk4", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 4, 1))
                                CLADataConv("ck_3_a_2_chk5", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 5, 1))
                                CLADataConv("ck_3_a_2_chk6", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 6, 1))
                                CLADataConv("ck_3_a_2_chk7", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 7, 1))
                                ' Box 8 takes the last character, not position 8. For a
                                ' 14-character string that is position 14, while boxes 9 to 14
                                ' read positions 8 to 13. The stored order and the control
                                ' numbering therefore differ in this group.
                                CLADataConv("ck_3_a_2_chk8", Microsoft.VisualBasic.Right(Trim(.Item("jg_3_a_2_chk") & ""), 1))
                                CLADataConv("ck_3_a_2_chk9", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 8, 1))
                                CLADataConv("ck_3_a_2_chk10", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 9, 1))
                                CLADataConv("ck_3_a_2_chk11", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 10, 1))
                                CLADataConv("ck_3_a_2_chk12", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 11, 1))
                                CLADataConv("ck_3_a_2_chk13", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 12, 1))
                                CLADataConv("ck_3_a_2_chk14", Mid(Trim(.Item("jg_3_a_2_chk") & ""), 13, 1))
                                Select Case Trim(.Item("jg_3_a_2_opt1") & "")
                                    ' This two-way group runs in reverse compared with most
                                    ' others: "0" sets item 001 and "1" sets item 000. The same
                                    ' reversal holds for opt2 and opt3 below.
                                    Case "0"
                                        CLADataConv("co_3_a_2_opt1", "0", "000")
                                        CLADataConv("co_3_a_2_opt1", "1", "001")
                                    Case "1"
                                        CLADataConv("co_3_a_2_opt1", "1", "000")
                                        CLADataConv("co_3_a_2_opt1", "0", "001")
                                End Select

                                Select Case Trim(.Item("jg_3_a_2_opt2") & "")
                                    Case "0"
                                        CLADataConv("co_3_a_2_opt2", "0", "000")
                                        CLADataConv("co_3_a_2_opt2", "1", "001")
                                    Case "1"
                                        CLADataConv("co_3_a_2_opt2", "1", "000")
                                        CLADataConv("co_3_a_2_opt2", "0", "001")
                                End Select

                                Select Case Trim(.Item("jg_3_a_2_opt3") & "")
                                    Case "0"
                                        CLADataConv("co_3_a_2_opt3", "0", "000")
                                        CLADataConv("co_3_a_2_opt3", "1", "001")
                                    Case "1"
                                        CLADataConv("co_3_a_2_opt3", "1", "000")
                                        CLADataConv("co_3_a_2_opt3", "0", "001")
                                End Select
                                ' Three free-text fields for this section, each trimmed.
                                CLADataConv("tx_3_a_2_txt1", Trim(.Item("jg_3_a_2_txt1") & ""))
                                CLADataConv("tx_3_a_2_txt2", Trim(.Item("jg_3_a_2_txt2") & ""))
                                CLADataConv("tx_3_a_2_txt3", Trim(.Item("jg_3_a_2_txt3") & ""))

                                '3)식사기능(요양병원 입소대상자의 경우 작성)
                                Select Case Trim(.Item("jg_3_a_3_opt1") & "")
                                    ' Three-way choices for opt1 to opt3 of this section, each
                                    ' mapping "0"/"1"/"2" to items 000/001/002. An empty column
                                    ' writes nothing.
                                    Case "0"
                                        CLADataConv("co_3_a_3_opt1", "1", "000")
                                        CLADataConv("co_3_a_3_opt1", "0", "001")
                                        CLADataConv("co_3_a_3_opt1", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_a_3_opt1", "0", "000")
                                        CLADataConv("co_3_a_3_opt1", "1", "001")
                                        CLADataConv("co_3_a_3_opt1", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_a_3_opt1", "0", "000")
                                        CLADataConv("co_3_a_3_opt1", "0", "001")
                                        CLADataConv("co_3_a_3_opt1", "1", "002")
                                End Select
                                Select Case Trim(.Item("jg_3_a_3_opt2") & "")
                                    Case "0"
                                        CLADataConv("co_3_a_3_opt2", "1", "000")
                                        CLADataConv("co_3_a_3_opt2", "0", "001")
                                        CLADataConv("co_3_a_3_opt2", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_a_3_opt2", "0", "000")
                                        CLADataConv("co_3_a_3_opt2", "1", "001")
                                        CLADataConv("co_3_a_3_opt2", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_a_3_opt2", "0", "000")
                                        CLADataConv("co_3_a_3_opt2", "0", "001")
                                        CLADataConv("co_3_a_3_opt2", "1", "002")
                                End Select
                                Select Case Trim(.Item("jg_3_a_3_opt3") & "")
                                    Case "0"
                                        CLADataConv("co_3_a_3_opt3", "1", "000")
                                        CLADataConv("co_3_a_3_opt3", "0", "001")
                                        CLADataConv("co_3_a_3_opt3", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_a_3_opt3", "0", "000")
                                        CLADataConv("co_3_a_3_opt3", "1", "001")
                                        CLADataConv("co_3_a_3_opt3", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_a_3_opt3", "0", "000")
                                        CLADataConv("co_3_a_3_opt3", "0", "001")
                                        CLADataConv("co_3_a_3_opt3", "1", "002")
                                End Select
                                Select Case Trim(.Item("jg_3_a_3_opt4") & "")
                                    ' opt4 has only two items and uses the usual direction: "0"
                                    ' marks item 000 and "1" marks item 001.
                                    Case "0"
                                        CLADataConv("co_3_a_3_opt4", "1", "000")
                                        CLADataConv("co_3_a_3_opt4", "0", "001")
                                    Case "1"
                                        CLADataConv("co_3_a_3_opt4", "0", "000")
                                        CLADataConv("co_3_a_3_opt4", "1", "001")
                                End Select
                                ' Free text for this section, written regardless of the choices
                                ' above.
                                CLADataConv("tx_3_a_3_txt", Trim(.Item("jg_3_a_3_txt") & ""))
                                '나. 인지기능 및 정신상태
                                Select Case Trim(.Item("jg_3_b_1_opt1") & "")
                                    ' Five three-way groups follow, opt1 to opt5 of section 나-1,
                                    ' each mapping "0"/"1"/"2" to items 000/001/002.
                                    Case "0"
                                        CLADataConv("co_3_b_1_opt1", "1", "000")
                                        CLADataConv("co_3_b_1_opt1", "0", "001")
                                        CLADataConv("co_3_b_1_opt1", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_b_1_opt1", "0", "000")
                                        CLADataConv("co_3_b_1_opt1", "1", "001")
                                        CLADataConv("co_3_b_1_opt1", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_b_1_opt1", "0", "000")
                                        CLADataConv("co_3_b_1_opt1", "0", "001")
                                        CLADataConv("co_3_b_1_opt1", "1", "002")
                                End Select
                                Select Case Trim(.Item("jg_3_b_1_opt2") & "")
                                    Case "0"
                                        CLADataConv("co_3_b_1_opt2", "1", "000")
                                        CLADataConv("co_3_b_1_opt2", "0", "001")
                                        CLADataConv("co_3_b_1_opt2", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_b_1_opt2", "0", "000")
                                        CLADataConv("co_3_b_1_opt2", "1", "001")
                                        CLADataConv("co_3_b_1_opt2", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_b_1_opt2", "0", "000")
                                        CLADataConv("co_3_b_1_opt2", "0", "001")
                                        CLADataConv("co_3_b_1_opt2", "1", "002")
                                End Select

                                Select Case Trim(.Item("jg_3_b_1_opt3") & "")
                                    Case "0"
                                        CLADataConv("co_3_b_1_opt3", "1", "000")
                                        CLADataConv("co_3_b_1_opt3", "0", "001")
                                        CLADataConv("co_3_b_1_opt3", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_b_1_opt3", "0", "000")
                                        CLADataConv("co_3_b_1_opt3", "1", "001")
                                        CLADataConv("co_3_b_1_opt3", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_b_1_opt3", "0", "000")
                                        CLADataConv("co_3_b_1_opt3", "0", "001")
                                        CLADataConv("co_3_b_1_opt3", "1", "002")
                                End Select

                                Select Case Trim(.Item("jg_3_b_1_opt4") & "")
                                    Case "0"
                                        CLADataConv("co_3_b_1_opt4", "1", "000")
                                        CLADataConv("co_3_b_1_opt4", "0", "001")
                                        CLADataConv("co_3_b_1_opt4", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_b_1_opt4", "0", "000")
                                        CLADataConv("co_3_b_1_opt4", "1", "001")
                                        CLADataConv("co_3_b_1_opt4", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_b_1_opt4", "0", "000")
                                        CLADataConv("co_3_b_1_opt4", "0", "001")
                                        CLADataConv("co_3_b_1_opt4", "1", "002")
                                End Select

                                Select Case Trim(.Item("jg_3_b_1_opt5") & "")
                                    Case "0"
                                        CLADataConv("co_3_b_1_opt5", "1", "000")
                                        CLADataConv("co_3_b_1_opt5", "0", "001")
                                        CLADataConv("co_3_b_1_opt5", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_b_1_opt5", "0", "000")
                                        CLADataConv("co_3_b_1_opt5", "1", "001")
                                        CLADataConv("co_3_b_1_opt5", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_b_1_opt5", "0", "000")
                                        CLADataConv("co_3_b_1_opt5", "0", "001")
                                        CLADataConv("co_3_b_1_opt5", "1", "002")
                                End Select

                                Select Case Trim(.Item("jg_3_b_2_opt") & "")
                                    ' Two-way choice in the usual direction, unlike the reversed
                                    ' groups in section 3-가-2.
                                    Case "0"
                                        CLADataConv("co_3_b_2_opt", "1", "000")
                                        CLADataConv("co_3_b_2_opt", "0", "001")
                                    Case "1"
                                        CLADataConv("co_3_b_2_opt", "0", "000")
                                        CLADataConv("co_3_b_2_opt", "1", "001")
                                End Select
                                ' The stored flags here are not in control order. Box ← position:
                                ' 1←3, 2←7, 3←12, 4←1, 5←11, 6←9, 7←4, 8←8, 9←6, 10←10, 11←5,
                                ' 12←2. Box 13 takes the last character, which is position 13 for
                                ' a 13-character string.
                                CLADataConv("ck_3_b_2_chk1", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 3, 1))
                                CLADataConv("ck_3_b_2_chk2", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 7, 1))
                                CLADataConv("ck_3_b_2_chk3", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 12, 1))
                                CLADataConv("ck_3_b_2_chk4", Microsoft.VisualBasic.Left(Trim(.Item("jg_3_b_2_chk") & ""), 1))
                                CLADataConv("ck_3_b_2_chk5", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 11, 1))
                                CLADataConv("ck_3_b_2_chk6", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 9, 1))
                                CLADataConv("ck_3_b_2_chk7", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 4, 1))
                                CLADataConv("ck_3_b_2_chk8", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 8, 1))
                                CLADataConv("ck_3_b_2_chk9", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 6, 1))
                                CLADataConv("ck_3_b_2_chk10", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 10, 1))
                                CLADataConv("ck_3_b_2_chk11", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 5, 1))
                                CLADataConv("ck_3_b_2_chk12", Mid(Trim(.Item("jg_3_b_2_chk") & ""), 2, 1))
                                CLADataConv("ck_3_b_2_chk13", Microsoft.VisualBasic.Right(Trim(.Item("jg_3_b_2_chk") & ""), 1))
                                ' Free text for section 3-나-3.
                                CLADataConv("tx_3_b_3_txt", Trim(.Item("jg_3_b_3_txt") & ""))

                                ' Four-way choices for opt1 and opt2 of section 다, using items 000
                                ' to 003. A value outside "0" to "3" writes nothing.
                                Select Case Trim(.Item("jg_3_c_opt1") & "")
                                    Case "0"
                                        CLADataConv("co_3_c_opt1", "1", "000")
                                        CLADataConv("co_3_c_opt1", "0", "001")
                                        CLADataConv("co_3_c_opt1", "0", "002")
                                        CLADataConv("co_3_c_opt1", "0", "003")
                                    Case "1"
                                        CLADataConv("co_3_c_opt1", "0", "000")
                                        CLADataConv("co_3_c_opt1", "1", "001")
                                        CLADataConv("co_3_c_opt1", "0", "002")
                                        CLADataConv("co_3_c_opt1", "0", "003")
                                    Case "2"
                                        CLADataConv("co_3_c_opt1", "0", "000")
                                        CLADataConv("co_3_c_opt1", "0", "001")
                                        CLADataConv("co_3_c_opt1", "1", "002")
                                        CLADataConv("co_3_c_opt1", "0", "003")
                                    Case "3"
                                        CLADataConv("co_3_c_opt1", "0", "000")
                                        CLADataConv("co_3_c_opt1", "0", "001")
                                        CLADataConv("co_3_c_opt1", "0", "002")
                                        CLADataConv("co_3_c_opt1", "1", "003")
                                End Select

                                Select Case Trim(.Item("jg_3_c_opt2") & "")
                                    Case "0"
                                        CLADataConv("co_3_c_opt2", "1", "000")
                                        CLADataConv("co_3_c_opt2", "0", "001")
                                        CLADataConv("co_3_c_opt2", "0", "002")
                                        CLADataConv("co_3_c_opt2", "0", "003")
                                    Case "1"
                                        CLADataConv("co_3_c_opt2", "0", "000")
                                        CLADataConv("co_3_c_opt2", "1", "001")
                                        CLADataConv("co_3_c_opt2", "0", "002")
                                        CLADataConv("co_3_c_opt2", "0", "003")
                                    Case "2"
                                        CLADataConv("co_3_c_opt2", "0", "000")
                                        CLADataConv("co_3_c_opt2", "0", "001")
                                        CLADataConv("co_3_c_opt2", "1", "002")
                                        CLADataConv("co_3_c_opt2", "0", "003")
                                    Case "3"
                                        CLADataConv("co_3_c_opt2", "0", "000")
                                        CLADataConv("co_3_c_opt2", "0", "001")
                                        CLADataConv("co_3_c_opt2", "0", "002")
                                        CLADataConv("co_3_c_opt2", "1", "003")
                                End Select

                                '4. 인지기능 관리에 대한 사항
                                Select Case Trim(.Item("jg_4_opt1") & "")
                                    ' Eight two-way groups, opt1 to opt8, all in the usual
                                    ' direction: "0" marks item 000 and "1" marks item 001. An
                                    ' empty column leaves its group unwritten.
                                    Case "0"
                                        CLADataConv("co_4_opt1", "1", "000")
                                        CLADataConv("co_4_opt1", "0", "001")
                                    Case "1"
                                        CLADataConv("co_4_opt1", "0", "000")
                                        CLADataConv("co_4_opt1", "1", "001")
                                End Select
                                Select Case Trim(.Item("jg_4_opt2") & "")
                                    Case "0"
                                        CLADataConv("co_4_opt2", "1", "000")
                                        CLADataConv("co_4_opt2", "0", "001")
                                    Case "1"
                                        CLADataConv("co_4_opt2", "0", "000")
                                        CLADataConv("co_4_opt2", "1", "001")
                                End Select
                                Select Case Trim(.Item("jg_4_opt3") & "")
                                    Case "0"
                                        CLADataConv("co_4_opt3", "1", "000")
                                        CLADataConv("co_4_opt3", "0", "001")
                                    Case "1"
                                        CLADataConv("co_4_opt3", "0", "000")
                                        CLADataConv("co_4_opt3", "1", "001")
                                End Select
                                Select Case Trim(.Item("jg_4_opt4") & "")
                                    Case "0"
                                        CLADataConv("co_4_opt4", "1", "000")
                                        CLADataConv("co_4_opt4", "0", "001")
                                    Case "1"
                                        CLADataConv("co_4_opt4", "0", "000")
                                        CLADataConv("co_4_opt4", "1", "001")
                                End Select

                                Select Case Trim(.Item("jg_4_opt5") & "")
                                    Case "0"
                                        CLADataConv("co_4_opt5", "1", "000")
                                        CLADataConv("co_4_opt5", "0", "001")
                                    Case "1"
                                        CLADataConv("co_4_opt5", "0", "000")
                                        CLADataConv("co_4_opt5", "1", "001")
                                End Select
                                Select Case Trim(.Item("jg_4_opt6") & "")
                                    Case "0"
                                        CLADataConv("co_4_opt6", "1", "000")
                                        CLADataConv("co_4_opt6", "0", "001")
                                    Case "1"
                                        CLADataConv("co_4_opt6", "0", "000")
                                        CLADataConv("co_4_opt6", "1", "001")
                                End Select

                                Select Case Trim(.Item("jg_4_opt7") & "")
                                    Case "0"
                                        CLADataConv("co_4_opt7", "1", "000")
                                        CLADataConv("co_4_opt7", "0", "001")
                                    Case "1"
                                        CLADataConv("co_4_opt7", "0", "000")
                                        CLADataConv("co_4_opt7", "1", "001")
                                End Select

                                Select Case Trim(.Item("jg_4_opt8") & "")
                                    Case "0"
                                        CLADataConv("co_4_opt8", "1", "000")
                                        CLADataConv("co_4_opt8", "0", "001")
                                    Case "1"
                                        CLADataConv("co_4_opt8", "0", "000")
                                        CLADataConv("co_4_opt8", "1", "001")
                                End Select

                                ' Free text closing section 4.
                                CLADataConv("tx_4_txt", Trim(.Item("jg_4_txt") & ""))

                                ' Boxes 1 to 5 read positions 1 to 5 of jg_5_a_chk and box 6 takes
                                ' its last character. The last character is position 6 only when
                                ' the string is exactly six characters.
                                CLADataConv("ck_5_a_chk1", Microsoft.VisualBasic.Left(Trim(.Item("jg_5_a_chk") & ""), 1))
                                CLADataConv("ck_5_a_chk2", Mid(Trim(.Item("jg_5_a_chk") & ""), 2, 1))
                                CLADataConv("ck_5_a_chk3", Mid(Trim(.Item("jg_5_a_chk") & ""), 3, 1))
                                CLADataConv("ck_5_a_chk4", Mid(Trim(.Item("jg_5_a_chk") & ""), 4, 1))
                                CLADataConv("ck_5_a_chk5", Mid(Trim(.Item("jg_5_a_chk") & ""), 5, 1))
                                CLADataConv("ck_5_a_chk6", Microsoft.VisualBasic.Right(Trim(.Item("jg_5_a_chk") & ""), 1))
                                CLADataConv("tx_5_a_txt", Trim(.Item("jg_5_a_txt") & ""))
                                ' Boxes 1 to 6 read positions 1 to 6 of jg_5_b_2_chk and box 7
                                ' takes its last character.
                                CLADataConv("ck_5_b_2_chk1", Microsoft.VisualBasic.Left(Trim(.Item("jg_5_b_2_chk") & ""), 1))
                                CLADataConv("ck_5_b_2_chk2", Mid(Trim(.Item("jg_5_b_2_chk") & ""), 2, 1))
                                CLADataConv("ck_5_b_2_chk3", Mid(Trim(.Item("jg_5_b_2_chk") & ""), 3, 1))
                                CLADataConv("ck_5_b_2_chk4", Mid(Trim(.Item("jg_5_b_2_chk") & ""), 4, 1))
                                CLADataConv("ck_5_b_2_chk5", Mid(Trim(.Item("jg_5_b_2_chk") & ""), 5, 1))
                                CLADataConv("ck_5_b_2_chk6", Mid(Trim(.Item("jg_5_b_2_chk") & ""), 6, 1))
                                CLADataConv("ck_5_b_2_chk7", Microsoft.VisualBasic.Right(Trim(.Item("jg_5_b_2_chk") & ""), 1))
                                '5 - 옵셔널
                                Select Case Trim(.Item("jg_5_c_opt") & "")
                                    ' Three-way choice with items 000 to 002; any value outside
                                    ' "0" to "2" writes nothing.
                                    Case "0"
                                        CLADataConv("co_5_c_opt", "1", "000")
                                        CLADataConv("co_5_c_opt", "0", "001")
                                        CLADataConv("co_5_c_opt", "0", "002")
                                    Case "1"
                                        CLADataConv("co_5_c_opt", "0", "000")
                                        CLADataConv("co_5_c_opt", "1", "001")
                                        CLADataConv("co_5_c_opt", "0", "002")
                                    Case "2"
                                        CLADataConv("co_5_c_opt", "0", "000")
                                        CLADataConv("co_5_c_opt", "0", "001")
                                        CLADataConv("co_5_c_opt", "1", "002")
                                End Select
                                CLADataConv("tx_5_c_txt", Trim(.Item("jg_5_c_txt") & ""))
                                ' The final free-text area, trimmed. It is the last value written
                                ' for the column-per-field layout.
                                CLADataConv("ta_6_txt", Trim(.Item("jg_6_txt") & ""))
                            ' Delimited layout: every answer lives in the single column
                            ' jg_formtext as fields separated by the character with code 2, read
                            ' in a fixed order by index. Sub-lists inside a field are turned into
                            ' arrays by getSubArray, with its second argument matching the highest
                            ' index read afterwards.
                            Case "20230927"

                                ' Holds the parsed fields for this row only; it is released after
                                ' the last field is written.
                                Dim pJgSogoen As New JgSogoenSubRecord
                                ' A NULL jg_formtext cannot be converted to String for Split and
                                ' throws, which lands in the Catch after the Select. An empty
                                ' string splits into a single empty field.
                                Dim strArray() As String = Split(.Item("jg_formtext"), ChrW(2))
                                ' Forces exactly 70 fields, indices 0 to 69. Shorter text is
                                ' padded with Nothing and fields beyond 69 are dropped, so every
                                ' index read below exists. A padded Nothing compares equal to ""
                                ' and unequal to "0", which decides the If/Else and emptiness
                                ' tests below.
                                ReDim Preserve strArray(69) '기본 70개

                                '1. 질병 상병
                                pJgSogoen.Disease = getSubArray(strArray(0), 23)
                                ' Field 0 holds the disease flags. Indices 0 to 23 of the result
                                ' are read, which makes 24 boxes across four sub-groups; this
                                ' block covers indices 0 to 14.
                                CLADataConv("ck_1_1_1", pJgSogoen.Disease(0))
                                CLADataConv("ck_1_1_2", pJgSogoen.Disease(1))
                                CLADataConv("ck_1_1_3", pJgSogoen.Disease(2))
                                CLADataConv("ck_1_1_4", pJgSogoen.Disease(3))
                                CLADataConv("ck_1_1_5", pJgSogoen.Disease(4))
                                CLADataConv("ck_1_2_1", pJgSogoen.Disease(5))
                                CLADataConv("ck_1_2_2", pJgSogoen.Disease(6))
                                CLADataConv("ck_1_2_3", pJgSogoen.Disease(7))
                                CLADataConv("ck_1_2_4", pJgSogoen.Disease(8))
                                CLADataConv("ck_1_2_5", pJgSogoen.Disease(9))
                                CLADataConv("ck_1_2_6", pJgSogoen.Disease(10))
                                CLADataConv("ck_1_2_7", pJgSogoen.Disease(11))
                                CLADataConv("ck_1_2_8", pJgSogoen.Disease(12))
                                CLADataConv("ck_1_2_9", pJgSogoen.Disease(13))
                                CLADataConv("ck_1_2_10", pJgSogoen.Disease(14))

                                ' The ck_1_3 boxes continue the same array at indices 15 to 17.
                                CLADataConv("ck_1_3_1", pJgSogoen.Disease(15))
                                CLADataConv("ck_1_3_2", pJgSogoen.Disease(16))
                                CLADataConv("ck_1_3_3", pJgSogoen.Disease(17))

                                ' ck_1_4_1 to ck_1_4_6 take the remaining indices 18 to 23.
                                CLADataConv("ck_1_4_1", pJgSogoen.Disease(18))
                                CLADataConv("ck_1_4_2", pJgSogoen.Disease(19))
                                CLADataConv("ck_1_4_3", pJgSogoen.Disease(20))
                                CLADataConv("ck_1_4_4", pJgSogoen.Disease(21))
                                CLADataConv("ck_1_4_5", pJgSogoen.Disease(22))
                                CLADataConv("ck_1_4_6", pJgSogoen.Disease(23))

                                '2. 진료구분
                                pJgSogoen.Subject = getSubArray(strArray(1), 14)
                                ' Field 1 holds 15 subject flags, indices 0 to 14, which map
                                ' one-to-one onto ck_1_5_1 to ck_1_5_15.
                                CLADataConv("ck_1_5_1", pJgSogoen.Subject(0))
                                CLADataConv("ck_1_5_2", pJgSogoen.Subject(1))
                                CLADataConv("ck_1_5_3", pJgSogoen.Subject(2))
                                CLADataConv("ck_1_5_4", pJgSogoen.Subject(3))
                                CLADataConv("ck_1_5_5", pJgSogoen.Subject(4))
                                CLADataConv("ck_1_5_6", pJgSogoen.Subject(5))
                                CLADataConv("ck_1_5_7", pJgSogoen.Subject(6))
                                CLADataConv("ck_1_5_8", pJgSogoen.Subject(7))
                                CLADataConv("ck_1_5_9", pJgSogoen.Subject(8))
                                CLADataConv("ck_1_5_10", pJgSogoen.Subject(9))
                                CLADataConv("ck_1_5_11", pJgSogoen.Subject(10))
                                CLADataConv("ck_1_5_12", pJgSogoen.Subject(11))
                                CLADataConv("ck_1_5_13", pJgSogoen.Subject(12))
                                CLADataConv("ck_1_5_14", pJgSogoen.Subject(13))
                                CLADataConv("ck_1_5_15", pJgSogoen.Subject(14))

                                '2-1. (1,5)항목 한방과옵션 txt
                                pJgSogoen.hSubject = strArray(2)
                                ' Fields 2 and 3 are single text values: a combo selection and a
                                ' free-text entry.
                                CLADataConv("cb한방과목", pJgSogoen.hSubject)
                                pJgSogoen.eSubject = strArray(3)
                                CLADataConv("tx_1_5_2", Trim(pJgSogoen.eSubject & ""))
                                pJgSogoen.Chojae = strArray(4)
                                ' Binary choice on field 4: only "0" marks item 000, and any other
                                ' value, including an empty or padded field, marks item 003. The
                                ' item numbers are not positions 0 and 1. Unlike the Select
                                ' groups, an If/Else always writes one side.
                                If pJgSogoen.Chojae = "0" Then
                                    CLADataConv("co_1_5_3", "1", "000")
                                    CLADataConv("co_1_5_3", "0", "003")
                                Else
                                    CLADataConv("co_1_5_3", "0", "000")
                                    CLADataConv("co_1_5_3", "1", "003")
                                End If
                                pJgSogoen.Term = strArray(5)

                                ' Three-way choice on field 5 with items 000 to 002; an unmatched
                                ' value writes nothing for the group.
                                Select Case pJgSogoen.Term
                                    Case "0"
                                        CLADataConv("co_1_5_1", "1", "000")
                                        CLADataConv("co_1_5_1", "0", "001")
                                        CLADataConv("co_1_5_1", "0", "002")
                                    Case "1"
                                        CLADataConv("co_1_5_1", "0", "000")
                                        CLADataConv("co_1_5_1", "1", "001")
                                        CLADataConv("co_1_5_1", "0", "002")
                                    Case "2"
                                        CLADataConv("co_1_5_1", "0", "000")
                                        CLADataConv("co_1_5_1", "0", "001")
                                        CLADataConv("co_1_5_1", "1", "002")
                                End Select
                                pJgSogoen.Jymd = strArray(6)
                                ' Field 6 is a date. When present, it is written and item 000 of
                                ' co_1_5_2 is set. When empty, nothing is written, so neither the
                                ' date nor that item is cleared.
                                If pJgSogoen.Jymd <> "" Then
                                    CLADataConv("dt_1_5_3", pJgSogoen.Jymd)
                                    CLADataConv("co_1_5_2", "1", "000")
                                End If
                                pJgSogoen.Ins = strArray(7)

                                ' Field 7 maps "0"/"1"/"2" to items 000/004/005.
                                Select Case pJgSogoen.Ins
                                    Case "0"
                                        CLADataConv("co_1_5_4", "1", "000")
                                        CLADataConv("co_1_5_4", "0", "004")
                                        CLADataConv("co_1_5_4", "0", "005")
                                    Case "1"
                                        CLADataConv("co_1_5_4", "0", "000")
                                        CLADataConv("co_1_5_4", "1", "004")
                                        CLADataConv("co_1_5_4", "0", "005")
                                    Case "2"
                                        CLADataConv("co_1_5_4", "0", "000")
                                        CLADataConv("co_1_5_4", "0", "004")
                                        CLADataConv("co_1_5_4", "1", "005")
                                End Select

                                '(1-가)주진단명 txt
                                pJgSogoen.T1_가_Disease = getSubArray(strArray(8), 1)
                                ' Field 8 gives two main diagnosis names, written to text boxes 1
                                ' and 3. Their dates come from field 9 and go to boxes 2 and 4.
                                CLADataConv("tx_2_ga1_1", Trim(pJgSogoen.T1_가_Disease(0) & ""))
                                CLADataConv("tx_2_ga1_3", Trim(pJgSogoen.T1_가_Disease(1) & ""))

                                '(1-가)발병일
                                pJgSogoen.T1_가_Date = getSubArray(strArray(9), 1)
                                ' Dates pair with the names above by position: entry 0 goes with
                                ' name 0 and entry 1 with name 1.
                                CLADataConv("dt_2_ga1_2", pJgSogoen.T1_가_Date(0))
                                CLADataConv("dt_2_ga1_4", pJgSogoen.T1_가_Date(1))

                                '(1-나)부진단명
                                pJgSogoen.T1_나_Disease = getSubArray(strArray(10), 2)
                                ' Field 10 gives three sub-diagnosis names, for boxes 1, 3 and 5.
                                ' Field 11 supplies only two dates, for boxes 2 and 4, so the
                                ' third name has no date written beside it.
                                CLADataConv("tx_2_na1_1", Trim(pJgSogoen.T1_나_Disease(0) & ""))
                                CLADataConv("tx_2_na1_3", Trim(pJgSogoen.T1_나_Disease(1) & ""))
                                CLADataConv("tx_2_na1_5", Trim(pJgSogoen.T1_나_Disease(2) & ""))
                                '(1-나)발병일
                                pJgSogoen.T1_나_Date = getSubArray(strArray(11), 1)
                                CLADataConv("dt_2_na1_2", pJgSogoen.T1_나_Date(0))
                                CLADataConv("dt_2_na1_4", pJgSogoen.T1_나_Date(1))

                                '(1-다-1)
                                pJgSogoen.O1_다_1 = strArray(12)
                                ' Binary choice on field 12: "0" marks item 000, and anything else
                                ' marks item 005.
                                If pJgSogoen.O1_다_1 = "0" Then
                                    CLADataConv("co_2_da1_1", "1", "000")
                                    CLADataConv("co_2_da1_1", "0", "005")
                                Else
                                    CLADataConv("co_2_da1_1", "0", "000")
                                    CLADataConv("co_2_da1_1", "1", "005")
                                End If
                                ' Fields 13 to 15 are plain values: a date, a day count and a
                                ' disease text.
                                pJgSogoen.T1_다_1_Date = strArray(13)
                                CLADataConv("dt_2_da1_1", pJgSogoen.T1_다_1_Date)
                                pJgSogoen.T1_다_1_Ilsu = strArray(14)
                                CLADataConv("tx_2_da1_1", Trim(pJgSogoen.T1_다_1_Ilsu & ""))
                                pJgSogoen.T1_다_1_Disease = strArray(15)
                                CLADataConv("tx_2_da1_2", Trim(pJgSogoen.T1_다_1_Disease & ""))
                                pJgSogoen.O1_다_2 = strArray(16)
                                ' Field 16 maps "0"/"1"/"2" to items 000/008/009. This group's
                                ' name starts with co_1, while the groups around it start with
                                ' co_2.
                                Select Case pJgSogoen.O1_다_2
                                    Case "0"
                                        CLADataConv("co_1_da2_1", "1", "000")
                                        CLADataConv("co_1_da2_1", "0", "008")
                                        CLADataConv("co_1_da2_1", "0", "009")
                                    Case "1"
                                        CLADataConv("co_1_da2_1", "0", "000")
                                        CLADataConv("co_1_da2_1", "1", "008")
                                        CLADataConv("co_1_da2_1", "0", "009")
                                    Case "2"
                                        CLADataConv("co_1_da2_1", "0", "000")
                                        CLADataConv("co_1_da2_1", "0", "008")
                                        CLADataConv("co_1_da2_1", "1", "009")
                                End Select

                                '(1 - 다 - 3)
                                pJgSogoen.O1_다_3 = strArray(17)
                                ' Binary choice on field 17: "0" marks item 000, and anything else
                                ' marks item 010.
                                If pJgSogoen.O1_다_3 = "0" Then
                                    CLADataConv("co_2_da3_1", "1", "000")
                                    CLADataConv("co_2_da3_1", "0", "010")
                                Else
                                    CLADataConv("co_2_da3_1", "0", "000")
                                    CLADataConv("co_2_da3_1", "1", "010")
                                End If
                                ' Field 18 provides eight medicine names, entries 0 to 7, written
                                ' to tx_2_da3_1 to tx_2_da3_8.
                                pJgSogoen.T1_다_3_MedName = getSubArray(strArray(18), 7)
                                CLADataConv("tx_2_da3_1", Trim(pJgSogoen.T1_다_3_MedName(0) & ""))
                                CLADataConv("tx_2_da3_2", Trim(pJgSogoen.T1_다_3_MedName(1) & ""))
                                CLADataConv("tx_2_da3_3", Trim(pJgSogoen.T1_다_3_MedName(2) & ""))
                                CLADataConv("tx_2_da3_4", Trim(pJgSogoen.T1_다_3_MedName(3) & ""))
                                CLADataConv("tx_2_da3_5", Trim(pJgSogoen.T1_다_3_MedName(4) & ""))
                                CLADataConv("tx_2_da3_6", Trim(pJgSogoen.T1_다_3_MedName(5) & ""))
                                CLADataConv("tx_2_da3_7", Trim(pJgSogoen.T1_다_3_MedName(6) & ""))
                                CLADataConv("tx_2_da3_8", Trim(pJgSogoen.T1_다_3_MedName(7) & ""))

                                '(1-라-1)
                                pJgSogoen.O1_라_1 = strArray(19)
                                ' Fields 19 and 20 are three-way choices, each using items 000 to
                                ' 002.
                                Select Case pJgSogoen.O1_라_1
                                    Case "0"
                                        CLADataConv("co_2_la1_1", "1", "000")
                                        CLADataConv("co_2_la1_1", "0", "001")
                                        CLADataConv("co_2_la1_1", "0", "002")
                                    Case "1"
                                        CLADataConv("co_2_la1_1", "0", "000")
                                        CLADataConv("co_2_la1_1", "1", "001")
                                        CLADataConv("co_2_la1_1", "0", "002")
                                    Case "2"
                                        CLADataConv("co_2_la1_1", "0", "000")
                                        CLADataConv("co_2_la1_1", "0", "001")
                                        CLADataConv("co_2_la1_1", "1", "002")
                                End Select
                                '(1-라-2)
                                pJgSogoen.O1_라_2 = strArray(20)
                                Select Case pJgSogoen.O1_라_2
                                    Case "0"
                                        CLADataConv("co_2_la2_1", "1", "000")
                                        CLADataConv("co_2_la2_1", "0", "001")
                                        CLADataConv("co_2_la2_1", "0", "002")
                                    Case "1"
                                        CLADataConv("co_2_la2_1", "0", "000")
                                        CLADataConv("co_2_la2_1", "1", "001")
                                        CLADataConv("co_2_la2_1", "0", "002")
                                    Case "2"
                                        CLADataConv("co_2_la2_1", "0", "000")
                                        CLADataConv("co_2_la2_1", "0", "001")
                                        CLADataConv("co_2_la2_1", "1", "002")
                                End Select
                                '(1-마-1)
                                pJgSogoen.O1_마_1 = strArray(21)
                                ' Binary choice on field 21 with items 000 and 001.
                                If pJgSogoen.O1_마_1 = "0" Then
                                    CLADataConv("co_2_ma1_1", "1", "000")
                                    CLADataConv("co_2_ma1_1", "0", "001")
                                Else
                                    CLADataConv("co_2_ma1_1", "0", "000")
                                    CLADataConv("co_2_ma1_1", "1", "001")
                                End If
                                ' Field 22 holds eight disease flags, entries 0 to 7. Field 23 is
                                ' the free text beside them.
                                pJgSogoen.C1_마_1_Disease = getSubArray(strArray(22), 7)
                                CLADataConv("ck_2_ma1_1", pJgSogoen.C1_마_1_Disease(0))
                                CLADataConv("ck_2_ma1_2", pJgSogoen.C1_마_1_Disease(1))
                                CLADataConv("ck_2_ma1_3", pJgSogoen.C1_마_1_Disease(2))
                                CLADataConv("ck_2_ma1_4", pJgSogoen.C1_마_1_Disease(3))
                                CLADataConv("ck_2_ma1_5", pJgSogoen.C1_마_1_Disease(4))
                                CLADataConv("ck_2_ma1_6", pJgSogoen.C1_마_1_Disease(5))
                                CLADataConv("ck_2_ma1_7", pJgSogoen.C1_마_1_Disease(6))
                                CLADataConv("ck_2_ma1_8", pJgSogoen.C1_마_1_Disease(7))

                                '(1-마-1) 기타질병 txt 우측입력란
                                pJgSogoen.T1_마_1_Disease = strArray(23)
                                CLADataConv("tx_2_ma1_1", Trim(pJgSogoen.T1_마_1_Disease & ""))

                                '(1 - 마 - 2) 
                                pJgSogoen.O1_마_2 = strArray(24)
                                ' Field 24 maps "0"/"1"/"2" to items 000/002/003.
                                Select Case pJgSogoen.O1_마_2
                                    Case "0"
                                        CLADataConv("co_2_ma2_1", "1", "000")
                                        CLADataConv("co_2_ma2_1", "0", "002")
                                        CLADataConv("co_2_ma2_1", "0", "003")
                                    Case "1"
                                        CLADataConv("co_2_ma2_1", "0", "000")
                                        CLADataConv("co_2_ma2_1", "1", "002")
                                        CLADataConv("co_2_ma2_1", "0", "003")
                                    Case "2"
                                        CLADataConv("co_2_ma2_1", "0", "000")
                                        CLADataConv("co_2_ma2_1", "0", "002")
                                        CLADataConv("co_2_ma2_1", "1", "003")
                                End Select

                                ' Field 25 holds six disease flags, entries 0 to 5. Fields 26 and
                                ' 27 are the two text boxes that follow.
                                pJgSogoen.C1_마_2_Disease = getSubArray(strArray(25), 5)
                                CLADataConv("ck_2_ma2_1", pJgSogoen.C1_마_2_Disease(0))
                                CLADataConv("ck_2_ma2_2", pJgSogoen.C1_마_2_Disease(1))
                                CLADataConv("ck_2_ma2_3", pJgSogoen.C1_마_2_Disease(2))
                                CLADataConv("ck_2_ma2_4", pJgSogoen.C1_마_2_Disease(3))
                                CLADataConv("ck_2_ma2_5", pJgSogoen.C1_마_2_Disease(4))
                                CLADataConv("ck_2_ma2_6", pJgSogoen.C1_마_2_Disease(5))
                                '(1 - 마 - 2) -별표4  기타중증질환 txt 좌측
                                pJgSogoen.T1_마_2_Etc = strArray(26)
                                CLADataConv("tx_2_ma2_1", Trim(pJgSogoen.T1_마_2_Etc & ""))
                                '(1 - 마 - 2) -별표4  질병 txt 우측
                                pJgSogoen.T1_마_2_Disease = strArray(27)
                                CLADataConv("tx_2_ma2_2", Trim(pJgSogoen.T1_마_2_Disease & ""))

                                '(1 - 마 - 3)
                                pJgSogoen.O1_마_3 = strArray(28)
                                ' Field 28 maps "0"/"1"/"2" to items 000/004/005.
                                Select Case pJgSogoen.O1_마_3
                                    Case "0"
                                        CLADataConv("co_2_ma3_1", "1", "000")
                                        CLADataConv("co_2_ma3_1", "0", "004")
                                        CLADataConv("co_2_ma3_1", "0", "005")
                                    Case "1"
                                        CLADataConv("co_2_ma3_1", "0", "000")
                                        CLADataConv("co_2_ma3_1", "1", "004")
                                        CLADataConv("co_2_ma3_1", "0", "005")
                                    Case "2"
                                        CLADataConv("co_2_ma3_1", "0", "000")
                                        CLADataConv("co_2_ma3_1", "0", "004")
                                        CLADataConv("co_2_ma3_1", "1", "005")
                                End Select
                                '(1-마-3)1.입원
                                pJgSogoen.C1_마_3_입원 = getSubArray(strArray(29), 1)
                                ' Fields 29 and 30 each give two flags. The first pair goes to
                                ' boxes 1 and 2, the second to boxes 3 and 4 of the same ck_2_ma3
                                ' series.
                                CLADataConv("ck_2_ma3_1", pJgSogoen.C1_마_3_입원(0))
                                CLADataConv("ck_2_ma3_2", pJgSogoen.C1_마_3_입원(1))

                                '(1-마-3)2.외래
                                pJgSogoen.C1_마_3_외래 = getSubArray(strArray(30), 1)
                                CLADataConv("ck_2_ma3_3", pJgSogoen.C1_마_3_외래(0))
                                CLADataConv("ck_2_ma3_4", pJgSogoen.C1_마_3_외래(1))

                                '(7)향후진료에 대한 소견 . 가. 1. 가
                                pJgSogoen.O2_가_1_가 = strArray(31)
                                ' Binary choice on field 31. Fields 32 and 33 then give three and
                                ' two flags, for boxes ga1 to ga3 and ga4 to ga5.
                                If pJgSogoen.O2_가_1_가 = "0" Then
                                    CLADataConv("co_3_ga1_ga1", "1", "000")
                                    CLADataConv("co_3_ga1_ga1", "0", "001")
                                Else
                                    CLADataConv("co_3_ga1_ga1", "0", "000")
                                    CLADataConv("co_3_ga1_ga1", "1", "001")
                                End If
                                pJgSogoen.C2_가_1_가_사용 = getSubArray(strArray(32), 2)
                                CLADataConv("ck_3_ga1_ga1", pJgSogoen.C2_가_1_가_사용(0))
                                CLADataConv("ck_3_ga1_ga2", pJgSogoen.C2_가_1_가_사용(1))
                                CLADataConv("ck_3_ga1_ga3", pJgSogoen.C2_가_1_가_사용(2))
                                pJgSogoen.C2_가_1_가_미사용 = getSubArray(strArray(33), 1)
                                CLADataConv("ck_3_ga1_ga4", pJgSogoen.C2_가_1_가_미사용(0))
                                CLADataConv("ck_3_ga1_ga5", pJgSogoen.C2_가_1_가_미사용(1))

                                '1 - 가 - 2) 
                                pJgSogoen.O2_가_1_나 = strArray(34)
                                ' Binary choice on field 34 with items 000 and 002. Field 35 gives
                                ' four flags, for na1 to na4.
                                If pJgSogoen.O2_가_1_나 = "0" Then
                                    CLADataConv("co_3_ga1_na1", "1", "000")
                                    CLADataConv("co_3_ga1_na1", "0", "002")
                                Else
                                    CLADataConv("co_3_ga1_na1", "0", "000")
                                    CLADataConv("co_3_ga1_na1", "1", "002")
                                End If
                                pJgSogoen.C2_가_1_나_사용 = getSubArray(strArray(35), 3)
                                CLADataConv("ck_3_ga1_na1", pJgSogoen.C2_가_1_나_사용(0))
                                CLADataConv("ck_3_ga1_na2", pJgSogoen.C2_가_1_나_사용(1))
                                CLADataConv("ck_3_ga1_na3", pJgSogoen.C2_가_1_나_사용(2))
                                CLADataConv("ck_3_ga1_na4", pJgSogoen.C2_가_1_나_사용(3))

                                '1 - 가 - 3)
                                pJgSogoen.O2_가_1_다 = strArray(36)
                                ' Binary choice on field 36 with items 000 and 003. Field 37 gives
                                ' three flags.
                                If pJgSogoen.O2_가_1_다 = "0" Then
                                    CLADataConv("co_3_ga1_da1", "1", "000")
                                    CLADataConv("co_3_ga1_da1", "0", "003")
                                Else
                                    CLADataConv("co_3_ga1_da1", "0", "000")
                                    CLADataConv("co_3_ga1_da1", "1", "003")
                                End If
                                pJgSogoen.C2_가_1_다_사용 = getSubArray(strArray(37), 2)
                                CLADataConv("ck_3_ga1_da1", pJgSogoen.C2_가_1_다_사용(0))
                                CLADataConv("ck_3_ga1_da2", pJgSogoen.C2_가_1_다_사용(1))
                                CLADataConv("ck_3_ga1_da3", pJgSogoen.C2_가_1_다_사용(2))

                                '1 - 가 - 4)
                                pJgSogoen.O2_가_1_라 = strArray(38)
                                ' Binary choice on field 38 with items 000 and 004. Field 39 gives
                                ' three flags.
                                If pJgSogoen.O2_가_1_라 = "0" Then
                                    CLADataConv("co_3_ga1_ra1", "1", "000")
                                    CLADataConv("co_3_ga1_ra1", "0", "004")
                                Else
                                    CLADataConv("co_3_ga1_ra1", "0", "000")
                                    CLADataConv("co_3_ga1_ra1", "1", "004")
                                End If
                                pJgSogoen.C2_가_1_라_사용 = getSubArray(strArray(39), 2)
                                CLADataConv("ck_3_ga1_ra1", pJgSogoen.C2_가_1_라_사용(0))
                                CLADataConv("ck_3_ga1_ra2", pJgSogoen.C2_가_1_라_사용(1))
                                CLADataConv("ck_3_ga1_ra3", pJgSogoen.C2_가_1_라_사용(2))

                                '1 - 가 - 5)
                                pJgSogoen.O2_가_1_마 = strArray(40)
                                ' Binary choice on field 40 with items 000 and 005; no flag list
                                ' follows it.
                                If pJgSogoen.O2_가_1_마 = "0" Then
                                    CLADataConv("co_3_ga1_ma1", "1", "000")
                                    CLADataConv("co_3_ga1_ma1", "0", "005")
                                Else
                                    CLADataConv("co_3_ga1_ma1", "0", "000")
                                    CLADataConv("co_3_ga1_ma1", "1", "005")
                                End If

                                '2. 가 -가)
                                pJgSogoen.C2_가_2_가 = strArray(41)
                                ' Field 41 is a single flag written straight to box ga3. Boxes ga1
                                ' and ga2 are set from the height and weight values below instead
                                ' of from stored flags.
                                CLADataConv("ck_3_ga2_ga3", pJgSogoen.C2_가_2_가)
                                pJgSogoen.T2_가_2_가_Height = strArray(42)
                                ' A non-empty height writes the trimmed text and ticks its box. An
                                ' empty or padded field writes empty text and clears the box. The
                                ' test runs on the untrimmed value, so a value of only spaces
                                ' ticks the box while writing empty text. Weight, MMSE, GDS and
                                ' CDR below follow the same rule.
                                If pJgSogoen.T2_가_2_가_Height <> "" Then
                                    CLADataConv("tx_3_ga2_ga1", Trim(pJgSogoen.T2_가_2_가_Height & ""))
                                    CLADataConv("ck_3_ga2_ga1", "1")
                                Else
                                    CLADataConv("tx_3_ga2_ga1", "")
                                    CLADataConv("ck_3_ga2_ga1", "0")
                                End If
                                pJgSogoen.T2_가_2_가_Weight = strArray(43)
                                If pJgSogoen.T2_가_2_가_Weight <> "" Then
                                    CLADataConv("tx_3_ga2_ga2", Trim(pJgSogoen.T2_가_2_가_Weight & ""))
                                    CLADataConv("ck_3_ga2_ga2", "1")
                                Else
                                    CLADataConv("tx_3_ga2_ga2", "")
                                    CLADataConv("ck_3_ga2_ga2", "0")
                                End If

                                '2. 가 - 나)
                                pJgSogoen.O2_가_2_나 = strArray(44)
                                ' Field 44 is a three-way choice with items 000 to 002.
                                Select Case pJgSogoen.O2_가_2_나
                                    Case "0"
                                        CLADataConv("co_3_ga2_na1", "1", "000")
                                        CLADataConv("co_3_ga2_na1", "0", "001")
                                        CLADataConv("co_3_ga2_na1", "0", "002")
                                    Case "1"
                                        CLADataConv("co_3_ga2_na1", "0", "000")
                                        CLADataConv("co_3_ga2_na1", "1", "001")
                                        CLADataConv("co_3_ga2_na1", "0", "002")
                                    Case "2"
                                        CLADataConv("co_3_ga2_na1", "0", "000")
                                        CLADataConv("co_3_ga2_na1", "0", "001")
                                        CLADataConv("co_3_ga2_na1", "1", "002")
                                End Select

                                '2. 가 - 다)
                                pJgSogoen.O2_가_2_다 = strArray(45)
                                ' Binary choice on field 45 with items 000 and 003. Field 46 gives
                                ' two flags.
                                If pJgSogoen.O2_가_2_다 = "0" Then
                                    CLADataConv("co_3_ga2_da1", "1", "000")
                                    CLADataConv("co_3_ga2_da1", "0", "003")
                                Else
                                    CLADataConv("co_3_ga2_da1", "0", "000")
                                    CLADataConv("co_3_ga2_da1", "1", "003")
                                End If
                                pJgSogoen.C2_가_2_다_사용 = getSubArray(strArray(46), 1)
                                CLADataConv("ck_3_ga2_da1", pJgSogoen.C2_가_2_다_사용(0))
                                CLADataConv("ck_3_ga2_da2", pJgSogoen.C2_가_2_다_사용(1))

                                '2. 가 - 라)
                                pJgSogoen.O2_가_2_라 = strArray(47)
                                ' Binary choice on field 47 with items 000 and 004. Field 48 is
                                ' one flag for ra1, and field 49 holds four flags for ra2 to ra5.
                                If pJgSogoen.O2_가_2_라 = "0" Then
                                    CLADataConv("co_3_ga2_ra1", "1", "000")
                                    CLADataConv("co_3_ga2_ra1", "0", "004")
                                Else
                                    CLADataConv("co_3_ga2_ra1", "0", "000")
                                    CLADataConv("co_3_ga2_ra1", "1", "004")
                                End If

                                pJgSogoen.C2_가_2_라_사용 = strArray(48)

                                CLADataConv("ck_3_ga2_ra1", pJgSogoen.C2_가_2_라_사용)
                                pJgSogoen.C2_가_2_라_미사용 = getSubArray(strArray(49), 3)
                                CLADataConv("ck_3_ga2_ra2", pJgSogoen.C2_가_2_라_미사용(0))
                                CLADataConv("ck_3_ga2_ra3", pJgSogoen.C2_가_2_라_미사용(1))
                                CLADataConv("ck_3_ga2_ra4", pJgSogoen.C2_가_2_라_미사용(2))
                                CLADataConv("ck_3_ga2_ra5", pJgSogoen.C2_가_2_라_미사용(3))

                                '3. 나 - 가
                                pJgSogoen.O2_나_1 = strArray(50)
                                ' Binary choice on field 50. Field 51 is a date kept as text, and
                                ' field 52 holds two flags.
                                If pJgSogoen.O2_나_1 = "0" Then
                                    CLADataConv("co_3_na1_1", "1", "000")
                                    CLADataConv("co_3_na1_1", "0", "001")
                                Else
                                    CLADataConv("co_3_na1_1", "0", "000")
                                    CLADataConv("co_3_na1_1", "1", "001")
                                End If

                                pJgSogoen.T2_나_1_Date = strArray(51)
                                CLADataConv("tx_3_na1_1", Trim(pJgSogoen.T2_나_1_Date & ""))
                                pJgSogoen.C2_나_1_미사용 = getSubArray(strArray(52), 1)
                                CLADataConv("ck_3_na1_1", pJgSogoen.C2_나_1_미사용(0))
                                CLADataConv("ck_3_na1_2", pJgSogoen.C2_나_1_미사용(1))

                                pJgSogoen.O2_나_2 = strArray(53)
                                ' Binary choice on field 53 with items 000 and 002.
                                If pJgSogoen.O2_나_2 = "0" Then
                                    CLADataConv("co_3_na2_1", "1", "000")
                                    CLADataConv("co_3_na2_1", "0", "002")
                                Else
                                    CLADataConv("co_3_na2_1", "0", "000")
                                    CLADataConv("co_3_na2_1", "1", "002")
                                End If

                                ' Field 54 is one flag and field 55 a date kept as text. Fields 56
                                ' to 58 are three scores; each one ticks its own box only when
                                ' present.
                                pJgSogoen.C2_나_3 = strArray(54)
                                CLADataConv("ck_3_na3_1", pJgSogoen.C2_나_3)
                                pJgSogoen.T2_나_3_Date = strArray(55)
                                CLADataConv("tx_3_na3_1", Trim(pJgSogoen.T2_나_3_Date & ""))
                                pJgSogoen.T2_나_3_MMSE = strArray(56)
                                If pJgSogoen.T2_나_3_MMSE <> "" Then
                                    CLADataConv("tx_3_na3_2", Trim(pJgSogoen.T2_나_3_MMSE & ""))
                                    CLADataConv("ck_3_na3_2", "1")
                                Else
                                    CLADataConv("tx_3_na3_2", "")
                                    CLADataConv("ck_3_na3_2", "0")
                                End If
                                pJgSogoen.T2_나_3_GDS = strArray(57)
                                If pJgSogoen.T2_나_3_GDS <> "" Then
                                    CLADataConv("tx_3_na3_3", Trim(pJgSogoen.T2_나_3_GDS & ""))
                                    CLADataConv("ck_3_na3_3", "1")
                                Else
                                    CLADataConv("tx_3_na3_3", "")
                                    CLADataConv("ck_3_na3_3", "0")
                                End If
                                pJgSogoen.T2_나_3_CDR = strArray(58)
                                If pJgSogoen.T2_나_3_CDR <> "" Then
                                    CLADataConv("tx_3_na3_4", Trim(pJgSogoen.T2_나_3_CDR & ""))
                                    CLADataConv("ck_3_na3_4", "1")
                                Else
                                    CLADataConv("tx_3_na3_4", "")
                                    CLADataConv("ck_3_na3_4", "0")
                                End If
                                ' Field 59 gives fourteen flags, entries 0 to 13, for na4_1 to
                                ' na4_14. Field 60 is the accompanying text.
                                pJgSogoen.C2_나_4 = getSubArray(strArray(59), 13)
                                CLADataConv("ck_3_na4_1", pJgSogoen.C2_나_4(0))
                                CLADataConv("ck_3_na4_2", pJgSogoen.C2_나_4(1))
                                CLADataConv("ck_3_na4_3", pJgSogoen.C2_나_4(2))
                                CLADataConv("ck_3_na4_4", pJgSogoen.C2_나_4(3))
                                CLADataConv("ck_3_na4_5", pJgSogoen.C2_나_4(4))
                                CLADataConv("ck_3_na4_6", pJgSogoen.C2_나_4(5))
                                CLADataConv("ck_3_na4_7", pJgSogoen.C2_나_4(6))
                                CLADataConv("ck_3_na4_8", pJgSogoen.C2_나_4(7))
                                CLADataConv("ck_3_na4_9", pJgSogoen.C2_나_4(8))
                                CLADataConv("ck_3_na4_10", pJgSogoen.C2_나_4(9))
                                CLADataConv("ck_3_na4_11", pJgSogoen.C2_나_4(10))
                                CLADataConv("ck_3_na4_12", pJgSogoen.C2_나_4(11))
                                CLADataConv("ck_3_na4_13", pJgSogoen.C2_나_4(12))
                                CLADataConv("ck_3_na4_14", pJgSogoen.C2_나_4(13))
                                pJgSogoen.T2_나_4_Etc = strArray(60)
                                CLADataConv("tx_3_na4_1", Trim(pJgSogoen.T2_나_4_Etc & ""))
                                '3.향후 진료 요양소견
                                pJgSogoen.O3_가 = strArray(61)
                                ' Field 61 picks one of five separate check boxes rather than a
                                ' radio group. Only the chosen box is written with "1"; the other
                                ' four are not written at all and keep whatever state they had.
                                ' Fields 63 and 65 below follow the same pattern with three boxes.
                                Select Case pJgSogoen.O3_가
                                    Case "0"
                                        CLADataConv("ck_3_3_ga1", "1")
                                    Case "1"
                                        CLADataConv("ck_3_3_ga2", "1")
                                    Case "2"
                                        CLADataConv("ck_3_3_ga3", "1")
                                    Case "3"
                                        CLADataConv("ck_3_3_ga4", "1")
                                    Case "4"
                                        CLADataConv("ck_3_3_ga5", "1")
                                End Select
                                pJgSogoen.O3_나 = strArray(62)
                                ' Binary choice on field 62 with items 000 and 001.
                                If pJgSogoen.O3_나 = "0" Then
                                    CLADataConv("co_3_3_na1", "1", "000")
                                    CLADataConv("co_3_3_na1", "0", "001")
                                Else
                                    CLADataConv("co_3_3_na1", "0", "000")
                                    CLADataConv("co_3_3_na1", "1", "001")
                                End If
                                pJgSogoen.O3_나_미사용 = strArray(63)
                                Select Case pJgSogoen.O3_나_미사용
                                    Case "0"
                                        CLADataConv("ck_3_3_na1", "1")
                                    Case "1"
                                        CLADataConv("ck_3_3_na2", "1")
                                    Case "2"
                                        CLADataConv("ck_3_3_na3", "1")
                                End Select

                                pJgSogoen.O3_다 = strArray(64)
                                ' Binary choice on field 64 with items 000 and 002.
                                If pJgSogoen.O3_다 = "0" Then
                                    CLADataConv("co_3_3_da1", "1", "000")
                                    CLADataConv("co_3_3_da1", "0", "002")
                                Else
                                    CLADataConv("co_3_3_da1", "0", "000")
                                    CLADataConv("co_3_3_da1", "1", "002")
                                End If
                                pJgSogoen.O3_다_미사용 = strArray(65)
                                Select Case pJgSogoen.O3_다_미사용
                                    Case "0"
                                        CLADataConv("ck_3_3_da1", "1")
                                    Case "1"
                                        CLADataConv("ck_3_3_da2", "1")
                                    Case "2"
                                        CLADataConv("ck_3_3_da3", "1")
                                End Select
                                pJgSogoen.O4 = strArray(66)
                                ' Binary choice on field 66 with items 000 and 001.
                                If pJgSogoen.O4 = "0" Then
                                    CLADataConv("co_4_4_1", "1", "000")
                                    CLADataConv("co_4_4_1", "0", "001")
                                Else
                                    CLADataConv("co_4_4_1", "0", "000")
                                    CLADataConv("co_4_4_1", "1", "001")
                                End If
                                ' Field 67 gives twenty flags, entries 0 to 19, for ck_4_4_1 to
                                ' ck_4_4_20.
                                pJgSogoen.C4_미사용 = getSubArray(strArray(67), 19)
                                CLADataConv("ck_4_4_1", pJgSogoen.C4_미사용(0))
                                CLADataConv("ck_4_4_2", pJgSogoen.C4_미사용(1))
                                CLADataConv("ck_4_4_3", pJgSogoen.C4_미사용(2))
                                CLADataConv("ck_4_4_4", pJgSogoen.C4_미사용(3))
                                CLADataConv("ck_4_4_5", pJgSogoen.C4_미사용(4))
                                CLADataConv("ck_4_4_6", pJgSogoen.C4_미사용(5))
                                CLADataConv("ck_4_4_7", pJgSogoen.C4_미사용(6))
                                CLADataConv("ck_4_4_8", pJgSogoen.C4_미사용(7))
                                CLADataConv("ck_4_4_9", pJgSogoen.C4_미사용(8))
                                CLADataConv("ck_4_4_10", pJgSogoen.C4_미사용(9))
                                CLADataConv("ck_4_4_11", pJgSogoen.C4_미사용(10))
                                CLADataConv("ck_4_4_12", pJgSogoen.C4_미사용(11))
                                CLADataConv("ck_4_4_13", pJgSogoen.C4_미사용(12))
                                CLADataConv("ck_4_4_14", pJgSogoen.C4_미사용(13))
                                CLADataConv("ck_4_4_15", pJgSogoen.C4_미사용(14))
                                CLADataConv("ck_4_4_16", pJgSogoen.C4_미사용(15))
                                CLADataConv("ck_4_4_17", pJgSogoen.C4_미사용(16))
                                CLADataConv("ck_4_4_18", pJgSogoen.C4_미사용(17))
                                CLADataConv("ck_4_4_19", pJgSogoen.C4_미사용(18))
                                CLADataConv("ck_4_4_20", pJgSogoen.C4_미사용(19))
                                pJgSogoen.T4_Etc = strArray(68)
                                ' Fields 68 and 69 are written without Trim, unlike most text
                                ' values above, so surrounding spaces are kept.
                                CLADataConv("tx기타", pJgSogoen.T4_Etc)
                                pJgSogoen.Reason = strArray(69)
                                CLADataConv("ta의사소견", pJgSogoen.Reason)

                                ' Releases the parsed record; the next row that uses this layout
                                ' creates a new one.
                                pJgSogoen = Nothing
                        End Select
                    Catch ex As Exception
                        ' Any exception while writing this row's certificate is logged with the
                        ' form name, chart and number joined together, and the loop moves on to
                        ' the next header.
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try
                End If
            End With
' Target of the skip jumps above. The label sits directly before Next, so a jump ends only the
' current iteration.
continueLoop:
        Next
        ' Runs once after every row, with the same kind code "28" used in the header query.
        Call JindanListConv("28")
        ' The result tables are released before success is reported.
        myList = Nothing
        subList = Nothing
        ' True means the run reached the end, not that any certificate was written. Rows that were
        ' skipped or failed one by one do not change the result.
        JgSogoenConv = True
    End Function
End Class
