' Converts issued outpatient-visit certificates into certificate list records. List rows come from
' jinlist, with gubun '25' and dc not '1', optionally limited to a date range. Each row then loads
' its detail from jnwhakin joined with wj, decrypts the resident number, derives birth date, age
' and sex, and gathers hospital and doctor data into the shared clR. If CertificateListExist
' reports no existing entry, a header is written through CLDataConv(claR.clAuto), followed by one
' CLADataConv call per form field. After the loop, JindanListConv("25") runs.
Imports cspModCommon.modCommon
Imports cspModels
Imports FarPoint.Win.Spread
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False when no list rows match or the jnwhakin table is absent. Otherwise it returns
    ''' True after the loop, even if individual rows failed and were logged.
    ''' </summary>
    Private Function TongWhakinConv() As Boolean
        Dim SQL As String = ""
        Dim dt As DataTable = Nothing

        Dim SQL2 As String = ""
        Dim dt2 As DataTable = Nothing
        Dim lastCount As Integer
        Dim icount As Integer = 0
        Dim Symd As String = ""
        Dim Eymd As String = ""
        Dim str입원확인 As String = ""

        ' Dashes are stripped, so 2021-11-05 becomes 20211105. That string is then compared
        ' inclusively against jl_ymd with BETWEEN.
        If chkTerm.CheckState = CheckState.Checked Then
            Symd = Replace(StartDate.Text, "-", "")
            Eymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            SQL = " SELECT * FROM jinlist"
            SQL &= " WHERE jl_gubun = '25' "
            SQL &= " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then SQL &= " AND jl_ymd between '" & MySqlHelper.EscapeString(Symd) & "' AND '" & MySqlHelper.EscapeString(Eymd) & "' "
            ' Rows are processed newest number first.
            SQL &= " ORDER BY jl_num DESC "

            dt = My_SELECT(myCon, SQL, WSREC.DBDir)
        Catch ex As Exception
            ' After a logged failure dt stays Nothing, so the check below returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.TongWhakinConv()", SQL, True)
        End Try

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            dt = Nothing
            Return False
        End If

        ' clR is cleared once here, not per row, so each row overwrites only the fields it
        ' assigns.
        CertificateListRecordClear(clR)
        clR.Form = "0303"
        clR.Version = "20211105"
        clR.Formname = "통원확인서"

        ' When the detail table is missing, the method returns early and JindanListConv is not
        ' reached.
        If Not TableExist(myCon, "", WSREC.DBDir, "jnwhakin", False) Then Return False
        ' Form attributes are fetched only when FormDownLoad returns True.
        If (FormDownLoad(clR.Form, clR.Version) = True) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        lastCount = dt.Rows.Count

        For Each dr As DataRow In dt.Rows
            ' DoEvents lets the progress text and bar repaint during a long loop.
            Application.DoEvents()
            icount += 1
            Bar.Text = "통원확인서 ( " & icount & " / " & lastCount & " ) " & Trim(dr("jl_num") & "") & " " & Trim(dr("jl_chart") & "") & " " & Trim(dr("jl_suname") & "")
            ' For example, row 3 of 12 gives (3/12)*100 = 25.
            Bar.Value = (icount / lastCount) * 100
            clR.Saup = Trim(dr("jl_saup") & "")
            clR.Num = Trim(dr("jl_num") & "")
            clR.Chart = Trim(dr("jl_chart") & "")
            clR.Suname = Trim(dr("jl_suname") & "")
            clR.Balhang = Trim(dr("jl_ymd") & "")
            clR.Jinchal = Trim(dr("jl_jinchal") & "")
            clR.Meonheo = Trim(dr("jl_meonheo") & "")
            clR.Username = Trim(dr("jl_inuser") & "")

            Try
                SQL2 = " SELECT *, " & Decryptsql("jnwhakin_sujumin", "Jumin") & "  FROM jnwhakin"
                SQL2 &= " INNER JOIN wj ON jnwhakin_chartnum = wj_chart "
                SQL2 &= " WHERE jnwhakin_gubun1 = '1' "
                SQL2 &= " AND jnwhakin_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                dt2 = My_SELECT(myCon, SQL2, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.TongWhakinConv()", SQL2, True)
                ' A failed detail query skips only this row.
                Continue For
            End Try

            ' A list row without a matching detail (gubun1 '1', same number, chart present in wj)
            ' is skipped. Only the first detail row is used.
            If dt2.Rows.Count = 0 Then Continue For

            With dt2.Rows(0)
                clR.Yuhyung = Trim(.Item("jnwhakin_yuhyung") & "")
                clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(.Item("wj_birthday") & "")
                ' Birth is kept only if its numeric value formats as a real date, e.g. 19850312
                ' becomes 1985-03-12. Otherwise it is blanked.
                If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then clR.Birth = ""
                ' Age is the numeric value of the first three characters NaiGaesan returns for
                ' today's date and the decrypted number.
                clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                ' The seventh character of the decrypted number decides sex. Odd digits give 남,
                ' and anything else, including an empty or short value, gives 여.
                Dim myGender As String = Mid(clR.Jumin, 7, 1)
                If myGender = "1" OrElse myGender = "3" OrElse myGender = "5" OrElse myGender = "7" OrElse myGender = "9" Then
                    clR.Sex = "남"
                Else
                    clR.Sex = "여"
                End If
                clR.Tel = Trim(.Item("jnwhakin_sutel") & "")
                clR.Post = Trim(.Item("jnwhakin_supost") & "")
                clR.Juso = Trim(.Item("jnwhakin_subunji") & "")
                clR.Ymd = Trim(.Item("jnwhakin_ymd") & "")
                clR.DoctorName = Trim(.Item("jnwhakin_doctorname") & "")

                ' Each hospital field is looked up by the row's business code. The name joins
                ' items 003 and 004 with a space.
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                ' Gubun "0" fills the admission-confirmation combo with 하였음, and any other value
                ' with 중임.
                If Trim(.Item("jnwhakin_gubun") & "") = "0" Then str입원확인 = "하였음" Else str입원확인 = "중임"

                ' The doctor's license, issue date, business and name are passed here, and
                ' clR.Kwamok is then looked up with the prefix "16".
                DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' Rows already in the certificate list are skipped. The Reconv and Addconv flags
                ' are passed in and claR.clAuto is handed over before CLDataConv uses it.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                    Try
                        CLDataConv(claR.clAuto)
                        CLADataConv("lb차트번호", clR.Chart, "")
                        ' The number is reformatted numerically, e.g. 2021000123 becomes
                        ' 2021-000123.
                        CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                        CLADataConv("lb주민번호", clR.Jumin, "")
                        CLADataConv("tx수진자명", clR.Suname, "")
                        CLADataConv("lb성별", clR.Sex, "")
                        CLADataConv("dt생년월일", clR.Birth, "")
                        CLADataConv("tx나이", clR.Age, "")
                        CLADataConv("tt환자의주소2", "환자의 주소", "")
                        CLADataConv("tx우편번호", clR.Post, "")
                        CLADataConv("tx주소AREA", clR.Juso, "")
                        CLADataConv("tx전화번호", clR.Tel, "")
                        ' The third argument selects which of the two 상병 options is set. Check "0"
                        ' marks the first and "1" the second, and any other value writes neither.
                        If Trim(.Item("jnwhakin_check") & "") = "0" Then
                            CLADataConv("co상병", "1", "000")
                            CLADataConv("co상병", "0", "001")
                        ElseIf Trim(.Item("jnwhakin_check") & "") = "1" Then
                            CLADataConv("co상병", "0", "000")
                            CLADataConv("co상병", "1", "001")
                        End If
                        CLADataConv("ta상병명칭", Trim(.Item("jnwhakin_byongname") & ""), "")
                        ' All ten code columns are joined by newlines, so empty codes leave blank
                        ' lines in the text area.
                        CLADataConv("ta상병코드", Trim(.Item("jnwhakin_skcode1") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode2") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode3") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode4") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode5") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode6") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode7") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode8") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode9") & "") & vbNewLine &
                                                 Trim(.Item("jnwhakin_skcode10") & ""), "")

                        Dim iYear As String = "", iMonth As String = "", iDay As String = ""
                        Dim iYmd As String = Trim(.Item("jnwhakin_ymd") & "")
                        ' The date is split only when it is exactly eight characters, e.g.
                        ' 20211105 gives 2021, 11, 05. Otherwise all three parts stay blank.
                        If iYmd.Length = 8 Then
                            iYear = Strings.Left(iYmd, 4) : iMonth = Mid(iYmd, 5, 2) : iDay = Mid(iYmd, 7, 2)
                        End If
                        CLADataConv("tx진단년", iYear, "")
                        CLADataConv("tx진단월", iMonth, "")
                        CLADataConv("tx진단일", iDay, "")


                        CLADataConv("ta치료소견", Trim(.Item("jnwhakin_chiryo") & ""), "")
                        CLADataConv("dt입원일", Trim(.Item("jnwhakin_fromib") & ""), "")
                        CLADataConv("dt퇴원일", Trim(.Item("jnwhakin_toib") & ""), "")

                        CLADataConv("dt통원시작일", Trim(.Item("jnwhakin_fromtong") & ""), "")
                        CLADataConv("dt통원종료일", Trim(.Item("jnwhakin_totong") & ""), "")
                        ' Visit-day count, signature and seal fields are written empty.
                        CLADataConv("tx통원일수", "", "")
                        CLADataConv("tx비고", Trim(.Item("jnwhakin_bigo") & ""), "")
                        CLADataConv("dt발행일", clR.Balhang, "")
                        CLADataConv("lb병원명칭", clR.HosName, "")
                        CLADataConv("ta병원주소", clR.HosJuso, "")
                        CLADataConv("lb병원전화번호", clR.HosTel, "")
                        CLADataConv("lb병원팩스번호", clR.HosFax, "")
                        CLADataConv("tx의사면허번호", clR.Meonheo, "")
                        CLADataConv("tx의사성명", clR.DoctorName, "")
                        CLADataConv("txDocSign", "", "")
                        CLADataConv("tx병원직인", "", "")
                        CLADataConv("cb입원확인여부", str입원확인, "")

                    Catch ex As Exception
                        ' A failure while writing fields is logged with form name, chart and
                        ' number joined, and the loop moves to the next row.
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try
                End If

            End With

        Next
        ' Runs once after every row, with the same gubun used in the list query.
        JindanListConv("25")
        dt = Nothing : dt2 = Nothing
        Return True
    End Function
End Class
