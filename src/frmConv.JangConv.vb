' Converts the records of one certificate type into the certificate list, with progress shown on
' the form's bar. JangConv first selects the matching jinlist rows, optionally limited to the
' dates on the form. It resets the shared clR record and fixes its form code, version and name
' once. Then, for each row, it loads the jang record joined to wj, fills clR with patient,
' hospital and doctor data, and writes the fields through CLDataConv and CLADataConv. Last, it
' hands the same list code to JindanListConv.
Imports cspModCommon.modCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "후유장애진단서"
    ''' <summary>
    ''' Returns False when the list query fails or finds no rows, or when the jang table is missing.
    ''' Otherwise it returns True, even if some rows were skipped or failed to write.
    ''' </summary>
    Private Function JangConv() As Boolean
        Dim SQL As String = ""
        Dim dt As DataTable = Nothing

        Dim Sql2 As String = ""
        Dim dt2 As DataTable = Nothing

        Dim nCount As Integer
        Dim nPno As Integer = 0
        Dim Sex As String = ""

        Dim sSymd As String = ""
        Dim sEymd As String = ""

        ' The date boxes hold dashed text, and the dashes are removed so the range matches jl_ymd
        ' in the query below. These values are used only when the term box is checked.
        If chkTerm.CheckState = CheckState.Checked Then
            sSymd = Replace(StartDate.Text, "-", "")
            sEymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            SQL = " SELECT * FROM jinlist"
            SQL = SQL & " WHERE jl_gubun = '18' "
            SQL = SQL & " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                SQL = SQL & " AND jl_ymd between '" & sSymd & "' AND '" & sEymd & "' "
            End If
            SQL = SQL & " ORDER BY jl_num DESC "
            ' If the query throws, the error is logged and dt stays Nothing, so the check below
            ' returns False.
            dt = My_SELECT(myCon, SQL, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.JangConv()", SQL, True)
        End Try
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            dt = Nothing
            Return False
        End If

        ' clR is cleared once, not per row. Each row then overwrites the fields it sets.
        CertificateListRecordClear(clR)
        clR.Form = "0106"
        clR.Version = "20211105"
        clR.Formname = "후유장애진단서"


        ' Runs after the list query, so a missing jang table ends the conversion with False.
        If TableExist(myCon, "", WSREC.DBDir, "jang", False) = False Then
            Return False
        End If

        ' Field attributes are downloaded only when the form download reports True.
        If FormDownLoad(clR.Form, clR.Version) = True Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        nCount = dt.Rows.Count
        For Each dRow As DataRow In dt.Rows
            ' Lets the window repaint between rows, so the bar and text updates show.
            System.Windows.Forms.Application.DoEvents()

            nPno = nPno + 1
            Bar.Text = "후유장애진단서 ( " & nPno & " / " & nCount & " ) " & Trim(dRow("jl_num") & "") & " " & Trim(dRow("jl_chart") & "") & " " & Trim(dRow("jl_suname") & "")
            ' The bar shows a percentage. For example, row 3 of 12 gives 3 / 12 * 100 = 25.
            Bar.Value = (nPno / nCount) * 100

            clR.Saup = Trim(dRow("jl_saup") & "")
            clR.Num = Trim(dRow("jl_num") & "")
            clR.Chart = Trim(dRow("jl_chart") & "")
            clR.Suname = Trim(dRow("jl_suname") & "")
            clR.Balhang = Trim(dRow("jl_ymd") & "")
            clR.Meonheo = Trim(dRow("jl_meonheo") & "")
            clR.Username = Trim(dRow("jl_inuser") & "")
            clR.Jinchal = Trim(dRow("jl_jinchal") & "")

            Try
                ' Decryptsql adds a decrypted column aliased Jumin, which is read below as
                ' "jumin". Only the first joined row is used.
                Sql2 = " SELECT *, " & Decryptsql("jang_jumin", "Jumin") & " FROM jang"
                Sql2 = Sql2 & " INNER JOIN wj ON jang_chart = wj_chart "
                Sql2 = Sql2 & " WHERE jang_num = '" & clR.Num & "' "
                dt2 = My_SELECT(myCon, Sql2, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.JangConv()", Sql2, True)
                ' A failed detail query is logged, and the row is skipped without stopping the
                ' loop.
                Continue For
            End Try
            ' A list row with no matching jang record writes nothing.
            If dt2.Rows.Count = 0 Then

            Else
                Dim d2Row As DataRow = dt2.Rows(0)

                clR.Yuhyung = Trim(d2Row("jang_yuhyung") & "")
                clR.Jumin = DecryptValue(Trim(d2Row("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(d2Row("wj_birthday") & "")
                ' Val turns an eight-digit yyyyMMdd string into a number, and the format inserts
                ' the dashes. A non-numeric value gives 0, which becomes "0000-00-00". That fails
                ' IsDate, so the birth date is left empty.
                If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then clR.Birth = ""
                ' Val reads up to the first non-numeric character. For example, a result beginning
                ' "45x" gives an age of 45.
                clR.Age = Val(Strings.Left(NaiGaesan(Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                ' The seventh character of the decrypted Jumin decides the sex. Odd digits map to
                ' "남". Any other value, including the empty string Mid returns for a short Jumin,
                ' maps to "여".
                Sex = Mid(clR.Jumin, 7, 1)
                If Sex = "1" Or Sex = "3" Or Sex = "5" Or Sex = "7" Or Sex = "9" Then
                    clR.Sex = "남"
                Else
                    clR.Sex = "여"
                End If
                clR.Tel = Trim(d2Row("jang_tel") & "")
                clR.Post = Trim(d2Row("jang_post") & "")
                clR.Juso = Trim(d2Row("jang_juso") & "")
                clR.Ymd = Trim(d2Row("jang_jangymd") & "")
                clR.DoctorName = Trim(d2Row("jang_doctorname") & "")


                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                ' The hospital name joins two lookups with one space between them.
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                Call DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                ' The subject name is looked up with "16" prefixed to the Kwamok value.
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' Fields are written only when CertificateListExist returns False. Reconv and
                ' Addconv are passed into that check.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                    Try
                        Call CLDataConv(claR.clAuto)
                        ' Val drops leading zeros before formatting. For example, Num "123"
                        ' becomes "0000-000123".
                        Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                        Call CLADataConv("tx수진자명", clR.Suname, "")
                        Call CLADataConv("lb성별", clR.Sex, "")
                        Call CLADataConv("dt생년월일", clR.Birth, "")
                        Call CLADataConv("lb차트번호", clR.Chart, "")
                        Call CLADataConv("lb주민번호", clR.Jumin, "")
                        Call CLADataConv("tt주소11", "주         소", "")
                        Call CLADataConv("tx우편번호", clR.Post, "")
                        Call CLADataConv("tx주소AREA", clR.Juso, "")

                        ' These values go straight from the jang row without trimming to a date or
                        ' checking them, unlike the birth date above.
                        Call CLADataConv("dt수상일", Trim(d2Row("jang_suymd") & ""), "")
                        Call CLADataConv("dt초진일", Trim(d2Row("jang_choymd") & ""), "")
                        Call CLADataConv("dt장애진단일", Trim(d2Row("jang_jangymd") & ""), "")
                        Call CLADataConv("ta상병명칭", Trim(d2Row("jang_neyong1") & ""), "")
                        Call CLADataConv("ta치료소견", Trim(d2Row("jang_neyong2") & ""), "")
                        Call CLADataConv("ta운동범위", Trim(d2Row("jang_neyong3") & ""), "")
                        Call CLADataConv("tx좌안시력좌", Trim(d2Row("jang_jleft") & ""), "")
                        Call CLADataConv("tx좌안시력우", Trim(d2Row("jang_jright") & ""), "")
                        Call CLADataConv("tx교정시력좌", Trim(d2Row("jang_gleft") & ""), "")
                        Call CLADataConv("tx교정시력우", Trim(d2Row("jang_gright") & ""), "")
                        Call CLADataConv("tx시각장애율좌", Trim(d2Row("jang_left") & ""), "")
                        Call CLADataConv("tx시각장애율우", Trim(d2Row("jang_right") & ""), "")
                        Call CLADataConv("tx청력좌", Trim(d2Row("jang_eleft") & ""), "")
                        Call CLADataConv("tx청력우", Trim(d2Row("jang_eright") & ""), "")
                        Call CLADataConv("ckASA", Trim(d2Row("jang_asa") & ""), "")
                        Call CLADataConv("ckISO", Trim(d2Row("jang_iso") & ""), "")
                        Call CLADataConv("tx적용항목", Trim(d2Row("jang_effect") & ""), "")
                        Call CLADataConv("ta상실율", Trim(d2Row("jang_neyong4") & ""), "")
                        Call CLADataConv("tx병합합산", Trim(d2Row("jang_sum") & ""), "")
                        Call CLADataConv("ta비고", Trim(d2Row("jang_neyong5") & ""), "")

                        Call CLADataConv("dt발행일", clR.Balhang, "")
                        Call CLADataConv("lb병원명칭", clR.HosName, "")
                        Call CLADataConv("ta병원주소", clR.HosJuso, "")
                        Call CLADataConv("lb병원전화번호", clR.HosTel, "")
                        Call CLADataConv("lb병원팩스번호", clR.HosFax, "")

                        Call CLADataConv("tx의사면허번호", clR.Meonheo, "")
                        Call CLADataConv("tx의사성명", clR.DoctorName, "")
                        ' The signature and seal fields are written as empty strings.
                        Call CLADataConv("txDocSign", "", "")
                        Call CLADataConv("tx병원직인", "", "")

                    Catch ex As Exception
                        ' A write failure is logged with the form name, chart and number joined
                        ' together. The loop then continues with the next row.
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try

                End If
            End If

        Next

        ' Passes the same list code that the query above filtered on, after all rows are
        ' processed.
        Call JindanListConv("18")

        dt = Nothing
        dt2 = Nothing

        Return True

    End Function

#End Region


End Class
