' Converts health examination certificate records into the certificate-list format. It first
' selects jinlist rows with jl_gubun '17' and jl_dc not '1', optionally limited to a date range.
' For each row it loads the matching hilban record joined with wj and fills the shared clR record
' with patient, hospital and doctor details. When CertificateListExist reports no existing entry,
' it writes the form attributes through CLDataConv and CLADataConv. Bar shows progress per row,
' and JindanListConv("17") runs after the loop. The function returns False when the listing query
' fails or finds nothing, or when the hilban table is missing.
Option Explicit On

Imports MySql.Data.MySqlClient
Imports cspModCommon
Imports cspModels.modTypes
Imports cspModCommon.modCommon
Imports cspModCommon.modConst

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function HilbanConv() As Boolean
        Dim sSql As String = ""
        Dim Rs As DataTable = Nothing
        Dim tSql As String = ""
        Dim tRs As DataTable = Nothing
        Dim listRow As System.Data.DataRow

        Dim nTotalCount As Integer
        Dim nCurrentCount As Integer = 0

        Dim sWDate1 As String = ""
        Dim sWDate2 As String = ""

        ' Dashes are stripped so the dates compare as plain strings against jl_ymd, e.g.
        ' "2021-11-05" becomes "20211105"; when chkTerm is unchecked both stay empty and no date
        ' filter is added.
        If chkTerm.CheckState = CheckState.Checked Then
            sWDate1 = Replace(StartDate.Text, "-", "")
            sWDate2 = Replace(EndDate.Text, "-", "")
        End If

        Try
            sSql = " SELECT * FROM jinlist"
            sSql = sSql & " WHERE jl_gubun = '17' "
            sSql = sSql & " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then sSql = sSql & " AND jl_ymd between '" & MySqlHelper.EscapeString(sWDate1) & "' AND '" & MySqlHelper.EscapeString(sWDate2) & "' "
            sSql = sSql & " ORDER BY jl_num DESC "
            Rs = My_SELECT(myCon, sSql, WSREC.DBDir)

        Catch ex As Exception
            ' On a query error Rs stays Nothing, so the check below ends the function with False.
            Call modCommon.ErrLog("csp제증명Conv", "Frm제증명Conv.HilbanConv()", sSql, True)
        End Try

        If Rs Is Nothing OrElse Rs.Rows.Count = 0 Then
            Rs = Nothing
            HilbanConv = False
            Exit Function
        End If

        ' clR is cleared once, before the loop, so the form number, version and form name set here
        ' apply to every converted row.
        CertificateListRecordClear(clR)
        clR.Form = "0107"
        clR.Version = "20211105" '/  서식Version
        clR.Formname = "건강진단서" '/  서식명

        ' A missing hilban table stops the conversion with False even though listing rows were
        ' found.
        If TableExist(myCon, "", WSREC.DBDir, "hilban", False) = False Then
            HilbanConv = False
            Exit Function
        End If

        ' Form attributes are downloaded only when the form download itself reports True.
        If FormDownLoad(clR.Form, clR.Version) = True Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        nTotalCount = Rs.Rows.Count
        For Each listRow In Rs.Rows
            ' DoEvents lets the form repaint the progress bar and stay responsive during a long
            ' loop.
            Application.DoEvents()

            nCurrentCount = nCurrentCount + 1
            Bar.Text = "건강진단서 ( " & nCurrentCount & " / " & nTotalCount & " ) " & Trim(listRow("jl_num") & "") & " " & Trim(listRow("jl_chart") & "") & " " & Trim(listRow("jl_suname") & "")
            ' Example: row 3 of 8 gives 37.5, and CLng rounds it to 38.
            Bar.Value = CLng((nCurrentCount / nTotalCount) * 100)

            ' Appending "" turns DBNull into an empty string before Trim, so null columns become
            ' "".
            clR.Saup = Trim(listRow("jl_saup") & "")
            clR.Num = Trim(listRow("jl_num") & "")
            clR.Chart = Trim(listRow("jl_chart") & "")
            clR.Suname = Trim(listRow("jl_suname") & "")
            clR.Balhang = Trim(listRow("jl_ymd") & "")
            clR.Jinchal = Trim(listRow("jl_jinchal") & "")
            clR.Meonheo = Trim(listRow("jl_meonheo") & "")
            clR.UserName = Trim(listRow("jl_inuser") & "")

            Try
                ' The resident number is decrypted inside the SQL through the Decryptsql
                ' expression aliased as Jumin, and the join with wj on the chart number supplies
                ' the birthday.
                tSql = " SELECT *, " & modCommon.Decryptsql("hilban_sujumin", "Jumin") & " FROM hilban"
                tSql = tSql & " INNER JOIN wj ON hilban_chartnum = wj_chart "
                tSql = tSql & " WHERE hilban_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                tRs = My_SELECT(myCon, tSql, WSREC.DBDir)
            Catch ex As Exception
                ' A failed lookup is logged and only this row is skipped.
                Call modCommon.ErrLog("csp제증명Conv", "Frm제증명Conv.HilbanConv()", tSql, True)
                Continue For
            End Try
            ' A listing row with no matching hilban record is skipped without conversion.
            If tRs.Rows.Count = 0 Then
                GoTo NextRow
            End If

            With tRs.Rows(0)
                clR.Yuhyung = Trim(.Item("hilban_yuhyung") & "")
                clR.Jumin = modCommon.DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(.Item("wj_birthday") & "")
                ' Example: "19800101" formats to "1980-01-01", which is a valid date and is kept;
                ' a value that does not form a date is cleared.
                If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then
                    clR.Birth = ""
                End If
                ' Age comes from Val of the first three characters of NaiGaesan's result for
                ' today's date and the decrypted resident number.
                clR.Age = Val(Strings.Left(modCommon.NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                ' The seventh character of the resident number decides sex: odd digits give 남, and
                ' anything else, including an empty value, gives 여.
                Select Case Mid(clR.Jumin, 7, 1)
                    Case "1", "3", "5", "7", "9"
                        clR.Sex = "남"
                    Case Else
                        clR.Sex = "여"
                End Select
                clR.Tel = Trim(.Item("hilban_sutel") & "")
                clR.Post = Trim(.Item("hilban_supost") & "")
                clR.Juso = Trim(.Item("hilban_subunji") & "")
                clR.Ymd = Trim(.Item("hilban_ymd") & "")
                clR.DoctorName = Trim(.Item("hilban_doctorname") & "")

                ' Hospital details are looked up by Saup with fixed codes; the hospital name joins
                ' codes 003 and 004 with a space.
                clR.Yoyangkiho = modConv.HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = modConv.HosInfoSeek(clR.Saup, "007")
                clR.HosName = modConv.HosInfoSeek(clR.Saup, "003") & " " & modConv.HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = modConv.HosInfoSeek(clR.Saup, "006")
                clR.HosPost = modConv.HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = modConv.HosInfoSeek(clR.Saup, "012")
                clR.HosTel = modConv.HosInfoSeek(clR.Saup, "008")
                clR.HosFax = modConv.HosInfoSeek(clR.Saup, "009")

                Call modConv.DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)

                ' The Kwamok value is read right after DocInfoSeek and prefixed with "16" to look
                ' up the subject name.
                clR.KwamokName = modCommon.ktMyungSeek("16" & clR.Kwamok)

                ' Conversion happens only when no certificate-list entry exists; claR.clAuto is
                ' passed to the check and then handed to CLDataConv.
                If modConv.CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then

                    Try
                        Call CLDataConv(claR.clAuto)

                        Call CLADataConv("lb차트번호", clR.Chart, "")
                        Call CLADataConv("tx유형", clR.Yuhyung, "")
                        ' Example: Num "2021000123" becomes "2021-000123" through Val and the
                        ' 0000-000000 pattern.
                        Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                        Call CLADataConv("lb주민번호", clR.Jumin, "")
                        Call CLADataConv("tx수진자명", clR.Suname, "")
                        Call CLADataConv("lb성별", clR.Sex, "")
                        Call CLADataConv("dt생년월일", clR.Birth, "")
                        Call CLADataConv("tx나이", clR.Age, "")
                        Call CLADataConv("tt환자의주소2", "환자의 주소", "")
                        Call CLADataConv("tx우편번호", clR.Post, "")
                        Call CLADataConv("tx주소AREA", clR.Juso, "")
                        Call CLADataConv("tx전화번호", clR.Tel, "")
                        Call CLADataConv("ta치료의견", Trim(.Item("hilban_chiryo") & ""), "")
                        Call CLADataConv("tx비고", Trim(.Item("hilban_bigo") & ""), "")
                        ' A non-empty usage code is prefixed with "42" for the name lookup; an
                        ' empty code writes an empty usage.
                        If Trim(.Item("hilban_yong") & "") <> "" Then
                            Call CLADataConv("cb용도", modCommon.ktMyungSeek("42" & (.Item("hilban_yong") & "")), "")
                        Else
                            Call CLADataConv("cb용도", "", "")
                        End If
                        Call CLADataConv("dt진단일", Trim(.Item("hilban_ymd") & ""), "")
                        Call CLADataConv("ck흉부X선검사", Trim(.Item("hilban_gumsa1") & ""), "")
                        Call CLADataConv("ck일반뇨검사", Trim(.Item("hilban_gumsa2") & ""), "")
                        Call CLADataConv("ckB형간염검사", Trim(.Item("hilban_gumsa4") & ""), "")
                        Call CLADataConv("ck마약검사", Trim(.Item("hilban_gumsa5") & ""), "")
                        Call CLADataConv("ck매독검사", Trim(.Item("hilban_gumsa6") & ""), "")
                        ' hilban_gumsa3 is split: its first character is the checkbox value and
                        ' the text from the third character on is the note, e.g. "Y,abc" gives "Y"
                        ' and "abc".
                        Call CLADataConv("ck기타", Strings.Left(Trim(.Item("hilban_gumsa3") & ""), 1), "")
                        Call CLADataConv("tx기타", Mid(Trim(.Item("hilban_gumsa3") & ""), 3), "")
                        Call CLADataConv("dt발행일", clR.Balhang, "")
                        Call CLADataConv("lb병원명칭", clR.HosName, "")
                        Call CLADataConv("ta병원주소", clR.HosJuso, "")
                        Call CLADataConv("lb병원전화번호", clR.HosTel, "")
                        Call CLADataConv("lb병원팩스번호", clR.HosFax, "")
                        Call CLADataConv("tx의사면허번호", clR.Meonheo, "")
                        Call CLADataConv("tx의사성명", clR.DoctorName, "")
                        Call CLADataConv("txDocSign", "", "")
                        Call CLADataConv("tx병원직인", "", "")

                    Catch ex As Exception
                        ' A conversion error is logged with form name, chart and number joined
                        ' together, and the loop moves on.
                        Call modCommon.ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try
                End If
            End With
NextRow:
        Next

        ' After every row has been handled, the linked listing conversion runs for the same
        ' category "17".
        Call JindanListConv("17")

        Rs = Nothing
        tRs = Nothing

        ' True is returned even when some rows were skipped or failed.
        HilbanConv = True
    End Function

End Class
