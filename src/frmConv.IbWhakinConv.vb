Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts each admission confirmation (입원확인서, jinlist gubun 06) into the 0301 certificate
    ''' form. The detail rows are jnwhakin rows of the third kind, jnwhakin_gubun1 '2' (진료확인서 is
    ''' '0', 통원확인서 '1'). Returns False when there are no rows or no jnwhakin table.
    ''' </summary>
    Private Function IbWhakinConv() As Boolean
        ' SQL is declared outside the Try so the Catch can log the exact text that failed.
        Dim SQL As String = ""
        Dim dt As DataTable = Nothing
        Dim SQL2 As String = ""
        Dim dt2 As DataTable = Nothing
        Dim lastCount As Integer
        Dim icount As Integer = 0
        Dim Symd As String = ""
        Dim Eymd As String = ""
        Dim str입원확인 As String = ""

        ' Without the check both bounds stay empty and no date filter is added, though the empty
        ' values are still passed to ClinicRows below.
        If chkTerm.CheckState = CheckState.Checked Then
            Symd = Replace(StartDate.Text, "-", "")
            Eymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            SQL = " SELECT * FROM jinlist"
            SQL &= " WHERE jl_gubun = '06' "
            SQL &= " AND jl_dc <> '1' "
            ' Dashes are stripped so both bounds compare as yyyyMMdd strings. BETWEEN includes
            ' both end dates.
            If chkTerm.CheckState = CheckState.Checked Then SQL &= " AND jl_ymd between @p0 AND @p1 "
            SQL &= " ORDER BY jl_num DESC "

            ' Symd and Eymd are passed in the same order as @p0 and @p1 in the query text.
            dt = ClinicRows(SQL, Symd, Eymd)
        Catch ex As Exception
            ' The error is logged and not rethrown, so dt stays Nothing and the check below
            ' returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.IbWhakinConv()", SQL, True)
        End Try

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            dt = Nothing
            Return False
        End If

        ' clR is cleared once, not per row. Each row overwrites the fields it sets, while Form,
        ' Version and Formname stay as set here for the whole loop.
        CertificateListRecordClear(clR)
        clR.Form = "0301"
        clR.Version = "20211105"
        clR.Formname = "입원확인서"

        ' The table check comes after the header query, so a missing jnwhakin table returns False
        ' even when header rows were found, and the form is not downloaded.
        If Not TableExist(myCon, "", WSREC.DBDir, "jnwhakin", False) Then Return False
        ' Attributes are downloaded only when the form download returns True.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        ' lastCount is above zero here because empty results returned earlier.
        lastCount = dt.Rows.Count

        For Each dr As DataRow In dt.Rows
            ' Lets the form repaint the progress bar during the long loop.
            Application.DoEvents()
            icount += 1
            Bar.Text = "입원확인서 ( " & icount & " / " & lastCount & " ) " & Trim(dr("jl_num") & "") & " " & Trim(dr("jl_chart") & "") & " " & Trim(dr("jl_suname") & "")
            ' For example, 3 of 12 gives 25, and the last row gives 100.
            Bar.Value = (icount / lastCount) * 100
            clR.Saup = Trim(dr("jl_saup") & "")
            ' Num is the key for the detail query below and for the duplicate check.
            clR.Num = Trim(dr("jl_num") & "")
            clR.Chart = Trim(dr("jl_chart") & "")
            clR.Suname = Trim(dr("jl_suname") & "")
            clR.Balhang = Trim(dr("jl_ymd") & "")
            clR.Jinchal = Trim(dr("jl_jinchal") & "")
            clR.Meonheo = Trim(dr("jl_meonheo") & "")
            clR.Username = Trim(dr("jl_inuser") & "")

            Try
                ' The column that Decryptsql adds is read below as "jumin".
                SQL2 = " SELECT *, " & Decryptsql("jnwhakin_sujumin", "Jumin") & "  FROM jnwhakin"
                ' With an INNER JOIN, a detail row whose chart has no wj match returns nothing,
                ' and the header is then skipped.
                SQL2 &= " INNER JOIN wj ON jnwhakin_chartnum = wj_chart "
                SQL2 &= " WHERE jnwhakin_gubun1 = '2' "
                SQL2 &= " AND jnwhakin_num = @p0 "
                ' clR.Num is bound to @p0, which matches the detail rows to this header.
                dt2 = ClinicRows(SQL2, clR.Num)
            Catch ex As Exception
                ' A failed detail query is logged, and the loop moves on to the next header.
                ErrLog("csp제증명Conv", "Frm제증명Conv.IbWhakinConv()", SQL2, True)
                Continue For
            End Try

            ' A header with no detail row is skipped. Only the first detail row is used.
            If dt2.Rows.Count = 0 Then Continue For

            With dt2.Rows(0)
                clR.Yuhyung = Trim(.Item("jnwhakin_yuhyung") & "")
                ' Jumin must be set before the age and sex steps below, which both read it.
                clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(.Item("wj_birthday") & "")
                ' A birthday is kept only if it is a real yyyyMMdd date.
                If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then clR.Birth = ""
                ' Only the first three characters of the result are parsed, and Val stops at the
                ' first non-digit.
                clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                ' An odd seventh digit gives 남; anything else, including a short number, gives 여.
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

                ' All hospital details are looked up by Saup with fixed item codes. HosName joins
                ' items 003 and 004 with a space.
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                ' "0" means the stay is over (하였음); any other value means it goes on (중임).
                If Trim(.Item("jnwhakin_gubun") & "") = "0" Then str입원확인 = "하였음" Else str입원확인 = "중임"

                ' Kwamok is not set anywhere else in this loop, so the subject lookup on the next
                ' line depends on this call.
                DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                ' Subject codes are looked up with the "16" prefix.
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' Only certificates not already listed are converted.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                    Try
                        ' The list record is written before its attribute values. It uses the same
                        ' claR.clAuto that was passed to CertificateListExist.
                        CLDataConv(claR.clAuto)

                        CLADataConv("lb차트번호", clR.Chart, "")
                        ' For example, "123" becomes "0000-000123".
                        CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                        CLADataConv("lb주민번호", clR.Jumin, "")
                        CLADataConv("tx수진자명", clR.Suname, "")
                        CLADataConv("lb성별", clR.Sex, "")
                        CLADataConv("dt생년월일", clR.Birth, "")
                        CLADataConv("tx나이", clR.Age, "")
                        ' This item holds fixed label text, not patient data.
                        CLADataConv("tt환자의주소2", "환자의 주소", "")
                        CLADataConv("tx우편번호", clR.Post, "")
                        CLADataConv("tx주소AREA", clR.Juso, "")
                        CLADataConv("tx전화번호", clR.Tel, "")

                        ' "0" and "1" tick one of the two co상병 options; any other value ticks none.
                        If Trim(.Item("jnwhakin_check") & "") = "0" Then
                            ' The third argument picks the option item, so "000" and "001" are the
                            ' two choices of the same control.
                            CLADataConv("co상병", "1", "000")
                            CLADataConv("co상병", "0", "001")
                        ElseIf Trim(.Item("jnwhakin_check") & "") = "1" Then
                            CLADataConv("co상병", "0", "000")
                            CLADataConv("co상병", "1", "001")
                        End If

                        CLADataConv("ta상병명칭", Trim(.Item("jnwhakin_byongname") & ""), "")
                        ' All ten code fields are joined even when empty, so each code keeps its
                        ' own line.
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

                        CLADataConv("ta치료소견", Trim(.Item("jnwhakin_chiryo") & ""), "")
                        ' The admission and discharge dates are copied as stored. Unlike Birth,
                        ' they are not checked as dates.
                        CLADataConv("dt입원일", Trim(.Item("jnwhakin_fromib") & ""), "")
                        CLADataConv("dt퇴원일", Trim(.Item("jnwhakin_toib") & ""), "")
                        CLADataConv("tx비고", Trim(.Item("jnwhakin_bigo") & ""), "")
                        ' The issue date is the header's jl_ymd, the same column that the date
                        ' filter uses.
                        CLADataConv("dt발행일", clR.Balhang, "")
                        CLADataConv("lb병원명칭", clR.HosName, "")
                        CLADataConv("ta병원주소", clR.HosJuso, "")
                        CLADataConv("lb병원전화번호", clR.HosTel, "")
                        CLADataConv("lb병원팩스번호", clR.HosFax, "")
                        CLADataConv("tx의사면허번호", clR.Meonheo, "")
                        CLADataConv("tx의사성명", clR.DoctorName, "")
                        ' The signature and seal fields are written empty.
                        CLADataConv("txDocSign", "", "")
                        CLADataConv("tx병원직인", "", "")
                        ' str입원확인 is set on every row before this point, so it never carries over
                        ' from the previous row.
                        CLADataConv("cb입원확인여부", str입원확인, "")
                    Catch ex As Exception
                        ' Only the form name, chart and number are logged, joined with no
                        ' separator. The loop then goes on to the next header.
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try
                End If
            End With
        Next

        ' Runs after the loop for gubun 06 even when every row was skipped.
        JindanListConv("06")
        ' The tables are released before returning.
        dt = Nothing : dt2 = Nothing
        ' True is returned whenever header rows were found, even if every one was skipped.
        Return True

    End Function

End Class
