Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts each fundus opinion (안저소견서, jinlist gubun 14) into the 0207 certificate form.
    ''' The detail rows are sogoen rows with so_gubun '14', read with the same columns as the
    ''' other sogoen converters. Returns False when there are no rows or no sogoen table.
    ''' </summary>
    Private Function EyeConv() As Boolean
        Dim sql As String = ""
        Dim dt As DataTable = Nothing
        Dim sql2 As String = ""
        Dim dt2 As DataTable = Nothing
        Dim total As Integer
        Dim cnt As Integer = 0
        Dim symd As String = ""
        Dim eymd As String = ""

        ' Dashes are stripped so the range compares with jl_ymd as yyyyMMdd strings. BETWEEN
        ' includes both end dates.
        If chkTerm.CheckState = CheckState.Checked Then
            symd = Replace(StartDate.Text, "-", "")
            eymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            sql = " SELECT * FROM jinlist"
            sql &= " WHERE jl_gubun = '14' "
            sql &= " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                sql &= " AND jl_ymd between @p0 AND @p1 "
            End If
            sql &= " ORDER BY jl_num DESC "

            dt = ClinicRows(sql, symd, eymd)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.EyeConv()", sql, True)
        End Try

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            dt = Nothing
            Return False
        End If

        CertificateListRecordClear(clR)
        clR.Form = "0207"
        clR.Version = "20211105"
        clR.Formname = "안저소견서"

        ' Stops before any row is read if the source table is absent.
        If Not TableExist(myCon, "", WSREC.DBDir, "sogoen", False) Then Return False
        If FormDownLoad(clR.Form, clR.Version) Then FormAttrDownLoad(clR.Form, clR.Version)

        total = dt.Rows.Count
        For Each dr As DataRow In dt.Rows
            ' Lets the progress bar repaint during a long run.
            Application.DoEvents()
            cnt += 1
            Bar.Text = "안저소견서 ( " & cnt & " / " & total & " ) " & Trim(dr("jl_num") & "") & " " & Trim(dr("jl_chart") & "") & " " & Trim(dr("jl_suname") & "")
            Bar.Value = cnt / total * 100

            clR.Saup = Trim(dr("jl_saup") & "")
            clR.Num = Trim(dr("jl_num") & "")
            clR.Chart = Trim(dr("jl_chart") & "")
            clR.Suname = Trim(dr("jl_suname") & "")
            clR.Balhang = Trim(dr("jl_ymd") & "")
            clR.Jinchal = Trim(dr("jl_jinchal") & "")
            clR.Meonheo = Trim(dr("jl_meonheo") & "")
            clR.Username = Trim(dr("jl_inuser") & "")

            Try
                ' The decrypted resident number is read back below under the alias "jumin".
                sql2 = " SELECT *, " & Decryptsql("so_sujumin", "Jumin") & " FROM sogoen"
                sql2 &= " INNER JOIN wj ON so_chartnum = wj_chart "
                sql2 &= " WHERE so_gubun = '14' "
                sql2 &= " AND so_num = @p0 "
                dt2 = ClinicRows(sql2, clR.Num)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.EyeConv()", sql2, True)
                Continue For
            End Try

            ' A header with no detail row is skipped. Only the first detail row is used.
            If dt2.Rows.Count = 0 Then Continue For
            Dim row1 As DataRow = dt2.Rows(0)

            clR.Jumin = DecryptValue(Trim(row1("jumin") & ""), WSREC.Setup237)
            clR.Birth = Trim(row1("wj_birthday") & "")
            ' A birthday is kept only if it is a real yyyyMMdd date.
            If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then clR.Birth = ""
            clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
            ' An odd seventh digit gives 남; anything else, including a short number, gives 여.
            Select Case Mid(clR.Jumin, 7, 1)
                Case "1", "3", "5", "7", "9"
                    clR.Sex = "남"
                Case Else
                    clR.Sex = "여"
            End Select
            clR.Tel = Trim(row1("so_sutel") & "")
            clR.Post = Trim(row1("so_supost") & "")
            clR.Juso = Trim(row1("so_subunji") & "")
            clR.DoctorName = Trim(row1("so_doctorname") & "")

            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
            clR.SaupNo = HosInfoSeek(clR.Saup, "007")
            clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")
            clR.HosPost = HosInfoSeek(clR.Saup, "011")
            clR.HosJuso = HosInfoSeek(clR.Saup, "012")
            clR.HosTel = HosInfoSeek(clR.Saup, "008")
            clR.HosFax = HosInfoSeek(clR.Saup, "009")

            DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
            clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

            ' Certificates already listed are not written again.
            If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then Continue For

            Try
                CLDataConv(claR.clAuto)

                CLADataConv("lb차트번호", clR.Chart)
                CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"))
                CLADataConv("lb주민번호", clR.Jumin)
                CLADataConv("tx수진자명", clR.Suname)
                CLADataConv("lb성별", clR.Sex)
                CLADataConv("dt생년월일", clR.Birth)
                CLADataConv("tx나이", clR.Age)
                CLADataConv("tt환자의주소2", "환자의 주소")
                CLADataConv("tx우편번호", clR.Post)
                CLADataConv("tx주소AREA", clR.Juso)
                CLADataConv("tx전화번호", clR.Tel)

                CLADataConv("dt진료기간", Trim(row1("so_fromymd") & ""))
                CLADataConv("dt진료기간1", Trim(row1("so_toymd") & ""))
                Dim fromYmd As String = Trim(row1("so_fromymd") & "")
                Dim toYmd As String = Trim(row1("so_toymd") & "")
                ' Inclusive day count of the treatment period, blank unless both ends are dates.
                If Is_Date(fromYmd) And Is_Date(toYmd) Then
                    CLADataConv("tx진료기간", DateDiff("d", Format(Val(fromYmd), "0000-00-00"), Format(Val(toYmd), "0000-00-00")) + 1)
                Else
                    CLADataConv("tx진료기간", "")
                End If
                CLADataConv("tx의사과목", clR.KwamokName)

                ' so_check "0" ticks option 000 and "1" ticks 001; any other value writes neither.
                If Trim(row1("so_check") & "") = "0" Then
                    CLADataConv("co상병", "1", "000")
                    CLADataConv("co상병", "0", "001")
                ElseIf Trim(row1("so_check") & "") = "1" Then
                    CLADataConv("co상병", "0", "000")
                    CLADataConv("co상병", "1", "001")
                End If

                CLADataConv("ta상병명칭", Trim(row1("so_byongname") & ""))
                ' All ten codes are joined with line breaks so each keeps its line.
                CLADataConv("ta상병코드", Trim(row1("so_code1") & "") & vbCrLf &
                                         Trim(row1("so_code2") & "") & vbCrLf &
                                         Trim(row1("so_code3") & "") & vbCrLf &
                                         Trim(row1("so_code4") & "") & vbCrLf &
                                         Trim(row1("so_code5") & "") & vbCrLf &
                                         Trim(row1("so_code6") & "") & vbCrLf &
                                         Trim(row1("so_code7") & "") & vbCrLf &
                                         Trim(row1("so_code8") & "") & vbCrLf &
                                         Trim(row1("so_code9") & "") & vbCrLf &
                                         Trim(row1("so_code10") & ""))
                CLADataConv("ta의사소견", Trim(row1("so_views") & ""))

                CLADataConv("dt발행일", clR.Balhang)
                CLADataConv("lb병원명칭", clR.HosName)
                CLADataConv("ta병원주소", clR.HosJuso)
                CLADataConv("lb병원전화번호", clR.HosTel)
                CLADataConv("lb병원팩스번호", clR.HosFax)
                CLADataConv("tx의사면허번호", clR.Meonheo)
                CLADataConv("tx의사성명", clR.DoctorName)
                CLADataConv("txDocSign", "")
                CLADataConv("tx병원직인", "")
            Catch ex As Exception
                ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
            End Try
        Next

        ' Runs once after all rows, with the gubun used in the query.
        JindanListConv("14")

        dt = Nothing
        dt2 = Nothing
        Return True
    End Function

    ''' <summary>
    ''' The rows of a query on the clinic database (WSREC.DBDir), with values(i) bound to @p{i}.
    ''' </summary>
    Private Function ClinicRows(sql As String, ParamArray values As Object()) As DataTable
        If myCon.Database <> WSREC.DBDir Then myCon.ChangeDatabase(WSREC.DBDir)
        Dim cmd As New MySqlCommand(sql, myCon)
        For i = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Dim dt As New DataTable
        Using da As New MySqlDataAdapter(cmd)
            da.Fill(dt)
        End Using
        Return dt
    End Function

End Class
