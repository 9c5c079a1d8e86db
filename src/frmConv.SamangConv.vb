Imports System.Runtime.InteropServices
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports MySql.Data.MySqlClient
Imports GrapeCity.Spreadsheet
Imports cspVarSetup.modVars
Imports cspModels
Imports cspModCommon.modCommon
Imports FarPoint.Win.Spread.Model


Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts every death-certificate list entry (jl_gubun '05', jl_dc not '1') into the new
    ''' form. Returns False if no entries match or the jnsamang table is missing. Otherwise it
    ''' returns True, even when single records were skipped or logged as failed.
    ''' </summary>
    Private Function SamangConv() As Boolean
        Dim SQL As String = ""
        Dim dt As DataTable = Nothing
        Dim SubSQL As String
        ' RecCount is set once from the list row count and is the divisor for the progress
        ' percentage.
        Dim RecCount As Integer
        Dim I As Integer = 0
        ' Both bounds stay empty unless the term checkbox is fully checked, and they are used only
        ' in the BETWEEN clause of the list query.
        Dim FromFDate As String = ""
        Dim ToFDate As String = ""
        ' argWChartNum does two jobs: it filters the list query to one chart, and at the end it
        ' decides whether JindanListConv runs.
        Dim argWChartNum As String = ""

        ' Only a chart box that holds more than spaces is looked at, and the zero padding below is
        ' applied only to numeric input. IsNumeric rejects text such as "12a", so such input is
        ' ignored rather than cut down to its digits by Val.
        If Trim(txtSelChart.Text) <> "" Then
            If IsNumeric(txtSelChart.Text) Then
                ' Chart numbers are matched as 8-digit zero-padded strings, so "123" becomes
                ' "00000123". Non-numeric input leaves the filter empty and all charts are
                ' converted.
                argWChartNum = Format(Val(txtSelChart.Text), "00000000")
            End If
        End If

        ' Only CheckState.Checked applies the range. An indeterminate checkbox counts as unchecked
        ' and converts every date.
        If chkTerm.CheckState = CheckState.Checked Then
            ' Dates are compared as digit strings with the dashes removed. BETWEEN includes both
            ' ends, and the picker text must give the same digit order as jl_ymd.
            FromFDate = Replace(StartDate.Text, "-", "")
            ToFDate = Replace(EndDate.Text, "-", "")
        End If

        '## (1) 리스트 ###################################################################################################################################
        '사망진단서
        SQL = " SELECT * FROM jinlist"
        ' '05' is also the code passed to JindanListConv at the end, so both steps cover the same
        ' certificate type.
        SQL = SQL & " WHERE jl_gubun = '05' "
        ' Entries marked jl_dc = '1' are left out of this conversion.
        SQL = SQL & " AND jl_dc <> '1' "
        If argWChartNum <> "" Then
            ' The chart value is concatenated without escaping. It only ever holds what Format
            ' produced from a number in the chart box.
            SQL = SQL & " AND jl_Chart = '" & argWChartNum & "' "
        End If
        If chkTerm.CheckState = CheckState.Checked Then
            ' EscapeString is applied to each bound because the date text comes straight from the
            ' pickers.
            SQL = SQL & " AND jl_ymd between '" & MySqlHelper.EscapeString(FromFDate) & "' AND '" & MySqlHelper.EscapeString(ToFDate) & "' "
        End If
        ' Highest jl_num first, so the progress text counts down through the numbers.
        SQL = SQL & " ORDER BY jl_num DESC "

        ' The list query runs outside any Try block here, so an exception from My_SELECT leaves
        ' SamangConv rather than being logged.
        dt = My_SELECT(myCon, SQL, WSREC.DBDir)

        ' An empty result returns False before any form download, so nothing is fetched when there
        ' is nothing to convert.
        If dt.Rows.Count = 0 Then
            ' Clearing dt before the early exit drops the only reference to the empty table.
            dt = Nothing
            ' Assigning to the function name sets the return value, and Exit Function returns it
            ' at once.
            SamangConv = False
            Exit Function
        End If

        ' Form code and version are passed to FormDownLoad, FormAttrDownLoad and
        ' CertificateListExist, so they must be set before those calls.
        CertificateListRecordClear(clR)
        ' 0105 is also the form JindanListConv assigns to list type "05". The death certificates
        ' and the jindanlist rows converted at the end therefore land on one form.
        clR.Form = "0105"
        ' The version travels with the form code into FormDownLoad and FormAttrDownLoad, so both
        ' fetch the 19950103 layout of form 0105.
        clR.Version = "19950103"
        ' Formname is used in this function only in the error log text written when a record
        ' fails.
        clR.Formname = "사망진단서"
        ' Each entry starts again from this record, so an entry with no second doctor keeps none.
        Dim clEmpty As CertificateListRecord = clR

        ' Without jnsamang there is no detail to join, so the run stops. Form attributes are
        ' downloaded only when the form download reports success.
        If TableExist(myCon, "", WSREC.DBDir, "jnsamang", False) = False Then
            ' Returning here leaves clR holding the cleared record with the 0105 header, because
            ' it was set just above.
            SamangConv = False
            Exit Function
        Else
            '##  Form 참조 ############################################################################################################################
            '제증명 양식을 다운로드하고 서식자료 다운로드
            If FormDownLoad(clR.Form, clR.Version) Then
                ' FormAttrDownLoad is reached only when FormDownLoad returns True. A failed form
                ' download still lets the loop run with whatever attributes are already present.
                FormAttrDownLoad(clR.Form, clR.Version)
            End If
        End If

        ' dt has at least one row here, since the empty case returned above.
        RecCount = dt.Rows.Count
        For Each Row As DataRow In dt.Rows
            ' DoEvents lets the progress bar repaint during the loop. It also lets other form
            ' events run between records.
            Application.DoEvents()
            clR = clEmpty
            I = I + 1
            ' The progress line shows the counter, then the entry's number, chart and name,
            ' trimmed.
            Bar.Text = "사망진단서 ( " & I & " / " & RecCount & " ) " & Trim(Row.Item("jl_num") & "") & " " & Trim(Row.Item("jl_chart") & "") & " " & Trim(Row.Item("jl_suname") & "")
            ' RecCount is at least 1 here because of the check above, so there is no division by
            ' zero. For example, record 3 of 8 gives CInt(37.5), which is 38, and the last record
            ' gives 100.
            Bar.Value = CInt(I / RecCount * 100)

            ' These list fields are overwritten for every row. The detail fields below are set
            ' only when a jnsamang row is found.
            clR.Saup = Trim(Row.Item("jl_saup") & "")
            ' clR.Num keys the jnsamang lookup, the CertificateListExist check and the zero-padded
            ' 연번호 field, so it must be set before all three.
            clR.Num = Trim(Row.Item("jl_num") & "")
            clR.Chart = Trim(Row.Item("jl_chart") & "")
            clR.Suname = Trim(Row.Item("jl_suname") & "")
            ' Balhang is the list date jl_ymd. It is passed to both DocInfoSeek calls and is later
            ' written as 발행일.
            clR.Balhang = Trim(Row.Item("jl_ymd") & "")
            clR.Jinchal = Trim(Row.Item("jl_jinchal") & "")
            ' Meonheo is the first doctor's license from the list row. It goes to the first
            ' DocInfoSeek call and later to tx의사면허번호.
            clR.Meonheo = Trim(Row.Item("jl_meonheo") & "")
            clR.Username = Trim(Row.Item("jl_inuser") & "")


            '사망진단서
            SubSQL = " SELECT *, " & Decryptsql("jnsamang_jumin", "Jumin") & " FROM jnsamang"
            ' Because of the inner join, an entry whose chart has no wj row returns no detail row
            ' and is skipped.
            SubSQL = SubSQL & " INNER JOIN wj ON jnsamang_chartnum = wj_chart "
            ' The number is escaped before being placed in the literal. Only rows whose
            ' jnsamang_num equals the list entry's jl_num are fetched.
            SubSQL = SubSQL & " WHERE jnsamang_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "

            ' dt1 is declared inside the loop, so each entry gets its own detail table.
            Dim dt1 As DataTable = My_SELECT(myCon, SubSQL, WSREC.DBDir)

            ' Only the first detail row for this number is used. With no detail row, nothing is
            ' written for this entry and the loop moves on.
            If dt1.Rows.Count <> 0 Then
                Dim w As DataRow = dt1.Rows(0)
                ' Yuhyung is written to the tx유형 field.
                clR.Yuhyung = Trim(w.Item("jnsamang_yuhyung") & "")

                ' The decrypted resident number feeds the age and sex calculations below and is
                ' written as lb주민번호.
                clR.Jumin = DecryptValue(Trim(w.Item("jumin") & ""), WSREC.Setup237)

                ' jnsamang_realborn is tried first as the birth date, before the wj fallback
                ' below.
                clR.Birth = Trim(w.Item("jnsamang_realborn") & "")
                ' Val keeps only the leading digits and Format adds the dashes, so an empty
                ' jnsamang_realborn becomes "0000-00-00". IsDate rejects that, and the birth date
                ' then falls back to wj_birthday from the joined patient row.
                If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                    ' The wj_birthday fallback is used as it stands, without the date check
                    ' applied to jnsamang_realborn.
                    clR.Birth = Trim(w.Item("wj_birthday") & "")
                End If
                ' Age is the numeric value of the first three characters that NaiGaesan returns
                ' for today and the resident number. It is measured against the run date, not the
                ' death date. Val stops at the first non-digit, so a padded "045" becomes "45".
                clR.Age = CStr(Val(Strings.Left(modCommon.NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3)))
                ' The seventh character of the resident number decides sex. An odd digit maps to
                ' 남; anything else, including a number shorter than seven characters, maps to 여.
                Select Case Mid(clR.Jumin, 7, 1)
                    Case "1", "3", "5", "7", "9"
                        clR.Sex = "남"
                    Case Else
                        clR.Sex = "여"
                End Select
                ' Post and Juso are kept on clR. The address fields on the form are written again
                ' straight from the same jnsamang columns.
                clR.Tel = Trim(w.Item("jnsamang_tel") & "")
                clR.Post = Trim(w.Item("jnsamang_post") & "")
                clR.Juso = Trim(w.Item("jnsamang_subunji") & "")
                ' The first doctor's name comes from jnsamang_doctorname2 and the second's from
                ' jnsamang_doctorname. Meonheo comes from the list row and Meonheo2 from
                ' jnsamang_meonheo.
                clR.DoctorName = Trim(w.Item("jnsamang_doctorname2") & "")
                ' Jinchal2 and Meonheo2 describe the second doctor and feed the second DocInfoSeek
                ' call.
                clR.Jinchal2 = Trim(w.Item("jnsamang_jinchal") & "")
                clR.Meonheo2 = Trim(w.Item("jnsamang_meonheo") & "")
                clR.DoctorName2 = Trim(w.Item("jnsamang_doctorname") & "")

                ' Each HosInfoSeek call reads one clinic item by a three-digit code. The same
                ' codes are used by the other conversions in this class.
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                ' The hospital name joins two lookups with a single space. All of these lookups
                ' are keyed by the entry's jl_saup.
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                ' The representative comes from clinic item "006", as in RequestConv.
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                ' Only "1" gives the plain title. Any other value, including empty, gives the
                ' title with 시체검안서.
                If Trim(w.Item("jnsamang_gubun") & "") = "1" Then
                    ' Etc2 holds the document title chosen from jnsamang_gubun.
                    clR.Etc2 = "사망진단서"
                Else
                    clR.Etc2 = "사망진단서(시체검안서)"
                End If

                ' clR.Jongbl goes to both DocInfoSeek calls and is read later for co의사종류. The
                ' value it holds after the second call is the one that picks the doctor-type
                ' option.
                Call DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                ' The department key is "16" followed by the code, so code "01" looks up "1601".
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' The second call writes into Kwamok2 and License2 but reuses clR.Jongbl. That
                ' overwrites the value the first call left there.
                Call DocInfoSeek(clR.Meonheo2, clR.Balhang, clR.Saup, clR.DoctorName2, clR.Kwamok2, clR.License2, clR.Jongbl)
                ' The second department name is looked up the same way, e.g. code "02" gives key
                ' "1602".
                clR.KwamokName2 = ktMyungSeek("16" & clR.Kwamok2)

                '## 기존 자료를 찾음 ###################################################################################################################
                If Not CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then
                    ' An exception while writing fields is logged with form name, chart and
                    ' number, and the loop continues. Fields written before the failure stay as
                    ' they are in this function.
                    Try
                        ' CLDataConv creates the list entry under claR.clAuto before any field is
                        ' added. claR.clAuto is the same value handed to CertificateListExist just
                        ' above.
                        Call CLDataConv(claR.clAuto)
                        ' Each CLADataConv call writes one form field by control name. The third
                        ' argument selects the option index for co fields and is empty for plain
                        ' fields.
                        Call CLADataConv("lb차트번호", clR.Chart, "")
                        Call CLADataConv("tx유형", clR.Yuhyung, "")
                        ' The dash is a literal in the pattern, so number 123 is written as
                        ' "0000-000123".
                        Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                        Call CLADataConv("tx수진자명", clR.Suname, "")
                        Call CLADataConv("lb성별", clR.Sex, "")
                        Call CLADataConv("lb주민번호", clR.Jumin, "")
                        Call CLADataConv("dt생년월일", clR.Birth, "")

                        ' Occupation is written straight from the detail row without being stored
                        ' on clR.
                        Call CLADataConv("tx직업", Trim(w.Item("jnsamang_jikup") & ""), "")
                        ' tt fields carry the fixed caption text, with the spacing as it appears
                        ' on the form.
                        Call CLADataConv("tt등록기준지", "⑥ 등 록 기 준 지", "")
                        ' The registered-origin address comes from jnsamang_bonjukjuso, next to
                        ' its fixed caption.
                        Call CLADataConv("tx등록기준지", Trim(w.Item("jnsamang_bonjukjuso") & ""), "")
                        Call CLADataConv("tt주소1", "⑦ 주            소", "")
                        ' These post and address values come from the same columns as clR.Post and
                        ' clR.Juso above.
                        Call CLADataConv("tx우편번호", Trim(w.Item("jnsamang_post") & ""), "")
                        Call CLADataConv("tx주소", Trim(w.Item("jnsamang_subunji") & ""), "")
                        ' Dates are written as stored in jnsamang, with no format check.
                        Call CLADataConv("dt발병일", Trim(w.Item("jnsamang_balymd") & ""), "")
                        ' Either branch writes the trimmed time, since an empty value writes an
                        ' empty string as well.
                        If Trim(w.Item("jnsamang_balhm") & "") <> "" Then
                            Call CLADataConv("dt발병시간", Trim(w.Item("jnsamang_balhm") & ""), "")
                        Else
                            Call CLADataConv("dt발병시간", "", "")
                        End If
                        ' The death date is written raw, like the onset date.
                        Call CLADataConv("dt사망일", Trim(w.Item("jnsamang_samangymd") & ""), "")
                        If Trim(w.Item("jnsamang_samanghm") & "") <> "" Then
                            Call CLADataConv("dt사망시간", Trim(w.Item("jnsamang_samanghm") & ""), "")
                        Else
                            Call CLADataConv("dt사망시간", "", "")
                        End If
                        Call CLADataConv("tt사망장소", "⑩ 사 망 장 소", "")
                        ' The free-text death place is written whatever option is chosen below.
                        Call CLADataConv("tx사망장소", Trim(w.Item("jnsamang_jangsobunji") & ""), "")

                        '사망장소
                        If Trim(w.Item("jnsamang_njangsomyung") & "") = "0" Then
                            Call CLADataConv("co사망장소", "1", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "1" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "1", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "2" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "1", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "3" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "1", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "4" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "1", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "5" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "1", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "6" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "1", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "7" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "1", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "8" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "1", "008")
                            Call CLADataConv("co사망장소", "0", "009")
                        ElseIf Trim(w.Item("jnsamang_njangsomyung") & "") = "9" Then
                            Call CLADataConv("co사망장소", "0", "000")
                            Call CLADataConv("co사망장소", "0", "001")
                            Call CLADataConv("co사망장소", "0", "002")
                            Call CLADataConv("co사망장소", "0", "003")
                            Call CLADataConv("co사망장소", "0", "004")
                            Call CLADataConv("co사망장소", "0", "005")
                            Call CLADataConv("co사망장소", "0", "006")
                            Call CLADataConv("co사망장소", "0", "007")
                            Call CLADataConv("co사망장소", "0", "008")
                            Call CLADataConv("co사망장소", "1", "009")
                        End If
                        ' The "other place" text is written for every entry, even when a numbered
                        ' option is checked.
                        Call CLADataConv("tx기타사망장소", Trim(w.Item("jnsamang_kitajangso") & ""), "")

                        ' The direct cause and the three underlying causes come from jikupsain,
                        ' junggansain, sunhangsain and rasain, in that order.
                        Call CLADataConv("ta직접사인", Trim(w.Item("jnsamang_jikupsain") & ""), "")
                        Call CLADataConv("ta가의원인", Trim(w.Item("jnsamang_junggansain") & ""), "")
                        Call CLADataConv("ta나의원인", Trim(w.Item("jnsamang_sunhangsain") & ""), "")
                        Call CLADataConv("ta다의원인", Trim(w.Item("jnsamang_rasain") & ""), "")

                        ' The period numbers are shifted by one: tx기간1 takes jnsamang_gigan, and
                        ' tx기간2 to tx기간4 take gigan1 to gigan3.
                        Call CLADataConv("tx기간1", Trim(w.Item("jnsamang_gigan") & ""), "")
                        Call CLADataConv("tx기간2", Trim(w.Item("jnsamang_gigan1") & ""), "")
                        Call CLADataConv("tx기간3", Trim(w.Item("jnsamang_gigan2") & ""), "")
                        Call CLADataConv("tx기간4", Trim(w.Item("jnsamang_gigan3") & ""), "")

                        ' Body findings, surgery findings, surgery date and autopsy findings are
                        ' copied as stored.
                        Call CLADataConv("ta신체상황", Trim(w.Item("jnsamang_sinchesahang") & ""), "")
                        Call CLADataConv("ta수술소견", Trim(w.Item("jnsamang_susulso") & ""), "")
                        Call CLADataConv("dt수술일", Trim(w.Item("jnsamang_susulymd") & ""), "")
                        Call CLADataConv("ta해부소견", Trim(w.Item("jnsamang_heabuso") & ""), "")
                        ' Death kind "0" to "2" checks one of three options, "000" to "002". Other
                        ' values write no option rows.
                        If Trim(w.Item("jnsamang_samanggubun") & "") = "0" Then
                            Call CLADataConv("co사망종류", "1", "000")
                            Call CLADataConv("co사망종류", "0", "001")
                            Call CLADataConv("co사망종류", "0", "002")
                        ElseIf Trim(w.Item("jnsamang_samanggubun") & "") = "1" Then
                            Call CLADataConv("co사망종류", "0", "000")
                            Call CLADataConv("co사망종류", "1", "001")
                            Call CLADataConv("co사망종류", "0", "002")
                        ElseIf Trim(w.Item("jnsamang_samanggubun") & "") = "2" Then
                            Call CLADataConv("co사망종류", "0", "000")
                            Call CLADataConv("co사망종류", "0", "001")
                            Call CLADataConv("co사망종류", "1", "002")
                        End If

                        ' Accident kind "0" to "5" checks one of six options, "000" to "005".
                        ' Other values write no option rows.
                        If Trim(w.Item("jnsamang_nsagogubun") & "") = "0" Then
                            Call CLADataConv("co사고종류", "1", "000")
                            Call CLADataConv("co사고종류", "0", "001")
                            Call CLADataConv("co사고종류", "0", "002")
                            Call CLADataConv("co사고종류", "0", "003")
                            Call CLADataConv("co사고종류", "0", "004")
                            Call CLADataConv("co사고종류", "0", "005")
                        ElseIf Trim(w.Item("jnsamang_nsagogubun") & "") = "1" Then
                            Call CLADataConv("co사고종류", "0", "000")
                            Call CLADataConv("co사고종류", "1", "001")
                            Call CLADataConv("co사고종류", "0", "002")
                            Call CLADataConv("co사고종류", "0", "003")
                            Call CLADataConv("co사고종류", "0", "004")
                            Call CLADataConv("co사고종류", "0", "005")
                        ElseIf Trim(w.Item("jnsamang_nsagogubun") & "") = "2" Then
                            Call CLADataConv("co사고종류", "0", "000")
                            Call CLADataConv("co사고종류", "0", "001")
                            Call CLADataConv("co사고종류", "1", "002")
                            Call CLADataConv("co사고종류", "0", "003")
                            Call CLADataConv("co사고종류", "0", "004")
                            Call CLADataConv("co사고종류", "0", "005")
                        ElseIf Trim(w.Item("jnsamang_nsagogubun") & "") = "3" Then
                            Call CLADataConv("co사고종류", "0", "000")
                            Call CLADataConv("co사고종류", "0", "001")
                            Call CLADataConv("co사고종류", "0", "002")
                            Call CLADataConv("co사고종류", "1", "003")
                            Call CLADataConv("co사고종류", "0", "004")
                            Call CLADataConv("co사고종류", "0", "005")
                        ElseIf Trim(w.Item("jnsamang_nsagogubun") & "") = "4" Then
                            Call CLADataConv("co사고종류", "0", "000")
                            Call CLADataConv("co사고종류", "0", "001")
                            Call CLADataConv("co사고종류", "0", "002")
                            Call CLADataConv("co사고종류", "0", "003")
                            Call CLADataConv("co사고종류", "1", "004")
                            Call CLADataConv("co사고종류", "0", "005")
                        ElseIf Trim(w.Item("jnsamang_nsagogubun") & "") = "5" Then
                            Call CLADataConv("co사고종류", "0", "000")
                            Call CLADataConv("co사고종류", "0", "001")
                            Call CLADataConv("co사고종류", "0", "002")
                            Call CLADataConv("co사고종류", "0", "003")
                            Call CLADataConv("co사고종류", "0", "004")
                            Call CLADataConv("co사고종류", "1", "005")
                        End If
                        ' The "other accident kind" text is written whatever the option above.
                        Call CLADataConv("tx기타사고종류", Trim(w.Item("jnsamang_kitasago") & ""), "")

                        ' Intent "0" to "3" checks one of four options, "000" to "003". Other
                        ' values write no option rows.
                        If Trim(w.Item("jnsamang_yeabugubun") & "") = "0" Then
                            Call CLADataConv("co의도성여부", "1", "000")
                            Call CLADataConv("co의도성여부", "0", "001")
                            Call CLADataConv("co의도성여부", "0", "002")
                            Call CLADataConv("co의도성여부", "0", "003")
                        ElseIf Trim(w.Item("jnsamang_yeabugubun") & "") = "1" Then
                            Call CLADataConv("co의도성여부", "0", "000")
                            Call CLADataConv("co의도성여부", "1", "001")
                            Call CLADataConv("co의도성여부", "0", "002")
                            Call CLADataConv("co의도성여부", "0", "003")
                        ElseIf Trim(w.Item("jnsamang_yeabugubun") & "") = "2" Then
                            Call CLADataConv("co의도성여부", "0", "000")
                            Call CLADataConv("co의도성여부", "0", "001")
                            Call CLADataConv("co의도성여부", "1", "002")
                            Call CLADataConv("co의도성여부", "0", "003")
                        ElseIf Trim(w.Item("jnsamang_yeabugubun") & "") = "3" Then
                            Call CLADataConv("co의도성여부", "0", "000")
                            Call CLADataConv("co의도성여부", "0", "001")
                            Call CLADataConv("co의도성여부", "0", "002")
                            Call CLADataConv("co의도성여부", "1", "003")
                        End If

                        ' The accident date and time follow the same raw-copy pattern as the onset
                        ' and death dates.
                        Call CLADataConv("dt사고일", Trim(w.Item("jnsamang_sagoymd") & ""), "")
                        If Trim(w.Item("jnsamang_sagohm") & "") <> "" Then
                            Call CLADataConv("dt사고시간", Trim(w.Item("jnsamang_sagohm") & ""), "")
                        Else
                            Call CLADataConv("dt사고시간", "", "")
                        End If

                        ' This caption is plain text, without the circled number and letter
                        ' spacing of the other tt captions.
                        Call CLADataConv("tt사고발생장소", "사고발생장소", "")
                        ' The accident place text is written before its option group, as with the
                        ' death place.
                        Call CLADataConv("tx사고발생장소", Trim(w.Item("jnsamang_sagojangsobunji") & ""), "")
                        ' Accident place "0" to "8" checks one of nine options, "000" to "008".
                        ' This group has no "9", unlike the death place group above.
                        If Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "0" Then
                            Call CLADataConv("co사고발생장소", "1", "000")
                            Call CLADataConv("co사고발생장소", "0", "001")
                            Call CLADataConv("co사고발생장소", "0", "002")
                            Call CLADataConv("co사고발생장소", "0", "003")
                            Call CLADataConv("co사고발생장소", "0", "004")
                            Call CLADataConv("co사고발생장소", "0", "005")
                            Call CLADataConv("co사고발생장소", "0", "006")
                            Call CLADataConv("co사고발생장소", "0", "007")
                            Call CLADataConv("co사고발생장소", "0", "008")
                        ElseIf Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "1" Then
                            Call CLADataConv("co사고발생장소", "0", "000")
                            Call CLADataConv("co사고발생장소", "1", "001")
                            Call CLADataConv("co사고발생장소", "0", "002")
                            Call CLADataConv("co사고발생장소", "0", "003")
                            Call CLADataConv("co사고발생장소", "0", "004")
                            Call CLADataConv("co사고발생장소", "0", "005")
                            Call CLADataConv("co사고발생장소", "0", "006")
                            Call CLADataConv("co사고발생장소", "0", "007")
                            Call CLADataConv("co사고발생장소", "0", "008")
                        ElseIf Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "2" Then
                            Call CLADataConv("co사고발생장소", "0", "000")
                            Call CLADataConv("co사고발생장소", "0", "001")
                            Call CLADataConv("co사고발생장소", "1", "002")
                            Call CLADataConv("co사고발생장소", "0", "003")
                            Call CLADataConv("co사고발생장소", "0", "004")
                            Call CLADataConv("co사고발생장소", "0", "005")
                            Call CLADataConv("co사고발생장소", "0", "006")
                            Call CLADataConv("co사고발생장소", "0", "007")
                            Call CLADataConv("co사고발생장소", "0", "008")
                        ElseIf Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "3" Then
                            Call CLADataConv("co사고발생장소", "0", "000")
                            Call CLADataConv("co사고발생장소", "0", "001")
                            Call CLADataConv("co사고발생장소", "0", "002")
                            Call CLADataConv("co사고발생장소", "1", "003")
                            Call CLADataConv("co사고발생장소", "0", "004")
                            Call CLADataConv("co사고발생장소", "0", "005")
                            Call CLADataConv("co사고발생장소", "0", "006")
                            Call CLADataConv("co사고발생장소", "0", "007")
                            Call CLADataConv("co사고발생장소", "0", "008")
                        ElseIf Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "4" Then
                            Call CLADataConv("co사고발생장소", "0", "000")
                            Call CLADataConv("co사고발생장소", "0", "001")
                            Call CLADataConv("co사고발생장소", "0", "002")
                            Call CLADataConv("co사고발생장소", "0", "003")
                            Call CLADataConv("co사고발생장소", "1", "004")
                            Call CLADataConv("co사고발생장소", "0", "005")
                            Call CLADataConv("co사고발생장소", "0", "006")
                            Call CLADataConv("co사고발생장소", "0", "007")
                            Call CLADataConv("co사고발생장소", "0", "008")
                        ElseIf Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "5" Then
                            Call CLADataConv("co사고발생장소", "0", "000")
                            Call CLADataConv("co사고발생장소", "0", "001")
                            Call CLADataConv("co사고발생장소", "0", "002")
                            Call CLADataConv("co사고발생장소", "0", "003")
                            Call CLADataConv("co사고발생장소", "0", "004")
                            Call CLADataConv("co사고발생장소", "1", "005")
                            Call CLADataConv("co사고발생장소", "0", "006")
                            Call CLADataConv("co사고발생장소", "0", "007")
                            Call CLADataConv("co사고발생장소", "0", "008")
                        ElseIf Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "6" Then
                            Call CLADataConv("co사고발생장소", "0", "000")
                            Call CLADataConv("co사고발생장소", "0", "001")
                            Call CLADataConv("co사고발생장소", "0", "002")
                            Call CLADataConv("co사고발생장소", "0", "003")
                            Call CLADataConv("co사고발생장소", "0", "004")
                            Call CLADataConv("co사고발생장소", "0", "005")
                            Call CLADataConv("co사고발생장소", "1", "006")
                            Call CLADataConv("co사고발생장소", "0", "007")
                            Call CLADataConv("co사고발생장소", "0", "008")
                        ElseIf Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "7" Then
                            Call CLADataConv("co사고발생장소", "0", "000")
                            Call CLADataConv("co사고발생장소", "0", "001")
                            Call CLADataConv("co사고발생장소", "0", "002")
                            Call CLADataConv("co사고발생장소", "0", "003")
                            Call CLADataConv("co사고발생장소", "0", "004")
                            Call CLADataConv("co사고발생장소", "0", "005")
                            Call CLADataConv("co사고발생장소", "0", "006")
                            Call CLADataConv("co사고발생장소", "1", "007")
                            Call CLADataConv("co사고발생장소", "0", "008")
                        ElseIf Trim(w.Item("jnsamang_nsagojangsomyung") & "") = "8" Then
                            Call CLADataConv("co사고발생장소", "0", "000")
                            Call CLADataConv("co사고발생장소", "0", "001")
                            Call CLADataConv("co사고발생장소", "0", "002")
                            Call CLADataConv("co사고발생장소", "0", "003")
                            Call CLADataConv("co사고발생장소", "0", "004")
                            Call CLADataConv("co사고발생장소", "0", "005")
                            Call CLADataConv("co사고발생장소", "0", "006")
                            Call CLADataConv("co사고발생장소", "0", "007")
                            Call CLADataConv("co사고발생장소", "1", "008")
                        End If
                        ' The "other accident place" text is written for every entry.
                        Call CLADataConv("tx기타사고발생장소", Trim(w.Item("jnsamang_kitasagojangso") & ""), "")

                        ' Only the hospital name and address are written to this form. The phone,
                        ' fax and post values on clR are not used here.
                        Call CLADataConv("lb병원명칭", clR.HosName, "")

                        Call CLADataConv("ta병원주소", clR.HosJuso, "")

                        '의사종류
                        If clR.Jongbl = "1" Then
                            Call CLADataConv("co의사종류", "1", "000")
                            Call CLADataConv("co의사종류", "0", "001")
                            Call CLADataConv("co의사종류", "0", "002")
                        ElseIf clR.Jongbl = "2" Then
                            Call CLADataConv("co의사종류", "0", "000")
                            Call CLADataConv("co의사종류", "1", "001")
                            Call CLADataConv("co의사종류", "0", "002")
                        ElseIf clR.Jongbl = "3" Then
                            Call CLADataConv("co의사종류", "0", "000")
                            Call CLADataConv("co의사종류", "0", "001")
                            Call CLADataConv("co의사종류", "1", "002")
                        End If

                        ' License and name are those of the first doctor, from the list row and
                        ' jnsamang_doctorname2.
                        Call CLADataConv("tx의사면허번호", clR.Meonheo, "")
                        Call CLADataConv("tx의사성명", clR.DoctorName, "")

                        ' The issue date is the list entry's jl_ymd.
                        Call CLADataConv("dt발행일", clR.Balhang, "")

                        ' The signature and seal fields are created empty.
                        Call CLADataConv("txDocSign", "", "")
                        Call CLADataConv("tx병원직인", "", "")
                    Catch ex As Exception
                        ' The log text joins form name, chart and number with no separator, e.g.
                        ' "사망진단서" & "00000123" & "45".
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try

                End If
            End If
            ' The detail table is released before the next entry.
            dt1 = Nothing
        Next

        ' The list conversion runs only when no chart filter is given. The date filter does not
        ' affect this step.
        If argWChartNum = "" Then
            ' With no chart filter, jindanlist rows of type "05" are also converted into form 0105
            ' through cerlR. Only rows not already listed are added.
            Call JindanListConv("05")
        End If

        ' The list table is released once every entry has been handled.
        dt = Nothing

        ' True is returned even if no entry was written, since skips and logged failures do not
        ' change the result.
        SamangConv = True

    End Function

End Class
