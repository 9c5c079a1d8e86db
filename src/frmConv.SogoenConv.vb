' Converts one kind of certificate record into the certificate form store. It reads jinlist rows
' with jl_gubun '12' and jl_dc not '1', optionally limited to a date range. For each row it looks
' up the matching sogoen row joined to wj by chart number and builds patient, hospital and doctor
' details. Unless CertificateListExist reports an existing entry, it writes a list entry through
' CLDataConv and then each form field through CLADataConv. It returns False when there are no
' source rows or no sogoen table, and otherwise runs JindanListConv("12") and returns True.
Imports DevComponents.DotNetBar
Imports MySql.Data.MySqlClient
Imports elreNor.modConv
Imports cspModCommon
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function SogoenConv() As Boolean
        Dim SqlStr As String = ""
        Dim DtSelect As DataTable = Nothing
        Dim SqlStr_SG As String = ""
        Dim DtSelect_Sg As DataTable = Nothing
        Dim TotCnt As Integer
        Dim CurCnt As Integer = 0
        Dim SujinStr As String = ""
        Dim EujinStr As String = ""

        ' The range is used only when the checkbox is on. Dashes are stripped so the picker text
        ' compares as digits against jl_ymd in the BETWEEN clause.
        If chkTerm.CheckState = CheckState.Checked Then
            SujinStr = Replace(StartDate.Text, "-", "")
            EujinStr = Replace(EndDate.Text, "-", "")
        End If


        Try
            SqlStr = " SELECT * FROM jinlist"
            SqlStr = SqlStr & " WHERE jl_gubun = '12' "
            SqlStr = SqlStr & " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                SqlStr = SqlStr & " AND jl_ymd between '" & SujinStr & "' AND '" & EujinStr & "' "
            End If
            ' Rows are processed from the highest jl_num down.
            SqlStr = SqlStr & " ORDER BY jl_num DESC "

            DtSelect = My_SELECT(myCon, SqlStr, WSREC.DBDir)
        Catch ex As Exception
            ' On failure the error is logged and DtSelect stays Nothing, so the check below
            ' returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.SogoenConv()", SqlStr, True)
        End Try

        If DtSelect Is Nothing OrElse DtSelect.Rows.Count = 0 Then
            DtSelect = Nothing
            Return False
        End If


        ' Form code, version and form name are set once for the whole run, while the per-row
        ' fields below are overwritten on each pass.
        CertificateListRecordClear(clR)
        clR.Form = "0201"
        clR.Version = "20211105"
        clR.Formname = "진료소견서"
        ' The conversion stops with False when the sogoen table is missing. Form attributes are
        ' downloaded only if the form download succeeds.
        If Not TableExist(myCon, "", WSREC.DBDir, "sogoen", False) Then Return False
        If FormDownLoad(clR.Form, clR.Version) Then FormAttrDownLoad(clR.Form, clR.Version)


        TotCnt = DtSelect.Rows.Count
        For Each Row As DataRow In DtSelect.Rows
            ' DoEvents lets the progress bar repaint during a long loop.
            Application.DoEvents()

            CurCnt = CurCnt + 1
            Bar.Text = "진료소견서 ( " & CurCnt & " / " & TotCnt & " ) " & Trim(Row("jl_num") & "") & " " & Trim(Row("jl_chart") & "") & " " & Trim(Row("jl_suname") & "")
            ' Percentage of rows handled, e.g. row 3 of 12 gives 25.
            Bar.Value = (CurCnt / TotCnt) * 100


            ' Appending "" before Trim turns a DBNull column into an empty string rather than
            ' raising an error.
            clR.Saup = Trim(Row("jl_saup") & "")
            clR.Num = Trim(Row("jl_num") & "")
            clR.Chart = Trim(Row("jl_chart") & "")
            clR.Suname = Trim(Row("jl_suname") & "")
            clR.Balhang = Trim(Row("jl_ymd") & "")

            clR.Jinchal = Trim(Row("jl_jinchal") & "")
            clR.Meonheo = Trim(Row("jl_meonheo") & "")
            clR.Username = Trim(Row("jl_inuser") & "")

            Try
                ' Only the first matching row is used. The decrypted column added by Decryptsql is
                ' read below under the name jumin.
                SqlStr_SG = " SELECT *, " & Decryptsql("so_sujumin", "Jumin") & " FROM sogoen"
                SqlStr_SG = SqlStr_SG & " INNER JOIN wj ON so_chartnum = wj_chart "
                SqlStr_SG = SqlStr_SG & " WHERE so_gubun = '02' "
                SqlStr_SG = SqlStr_SG & " AND so_num = '" & clR.Num & "' "
                DtSelect_Sg = My_SELECT(myCon, SqlStr_SG, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.SogoenConv()", SqlStr_SG, True)
                ' A failed lookup skips this certificate and keeps the loop going.
                Continue For
            End Try


            ' With no matching sogoen row, nothing is written for this jinlist row.
            If DtSelect_Sg.Rows.Count = 0 Then Continue For
            Dim Rows_Sg As DataRow = DtSelect_Sg.Rows(0)

            clR.Jumin = DecryptValue(Trim(Rows_Sg("jumin") & ""), WSREC.Setup237)
            clR.Birth = Trim(Rows_Sg("wj_birthday") & "")
            ' The birthday must form a real date when formatted as 0000-00-00. For example,
            ' 19800115 becomes 1980-01-15 and is kept; anything else is cleared.
            If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                clR.Birth = ""
            End If
            ' Age is the numeric value of the first three characters of the NaiGaesan result for
            ' today.
            clR.Age = Val(Strings.Left(NaiGaesan(Now.ToString("yyyyMMdd"), clR.Jumin), 3))
            ' The seventh character decides sex: odd digits give 남, and anything else, including
            ' an empty value, gives 여.
            Select Case Mid(clR.Jumin, 7, 1)
                Case "1", "3", "5", "7", "9"
                    clR.Sex = "남"
                Case Else
                    clR.Sex = "여"
            End Select
            clR.Tel = Trim(Rows_Sg("so_sutel") & "")
            clR.Post = Trim(Rows_Sg("so_supost") & "")
            clR.Juso = Trim(Rows_Sg("so_subunji") & "")
            clR.DoctorName = Trim(Rows_Sg("so_doctorname") & "")

            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
            clR.SaupNo = HosInfoSeek(clR.Saup, "007")
            ' The hospital name joins items 003 and 004 with a space.
            clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")
            clR.HosPost = HosInfoSeek(clR.Saup, "011")
            clR.HosJuso = HosInfoSeek(clR.Saup, "012")
            clR.HosTel = HosInfoSeek(clR.Saup, "008")
            clR.HosFax = HosInfoSeek(clR.Saup, "009")


            DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
            ' Kwamok, read after DocInfoSeek, is prefixed with "16" for the subject-name lookup.
            clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

            ' Fields are written only when CertificateListExist returns False. CLDataConv must run
            ' first so the field writes follow the list entry.
            If Not CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then
                Try
                    CLDataConv(claR.clAuto)

                    CLADataConv("lb차트번호", clR.Chart)
                    ' The number is padded and split, e.g. 1234567 becomes 0001-234567.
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

                    CLADataConv("dt진료기간", Trim(Rows_Sg("so_fromymd") & ""))
                    CLADataConv("dt진료기간1", Trim(Rows_Sg("so_toymd") & ""))


                    Dim FromYmd As String = Trim(Rows_Sg("so_fromymd") & "")
                    Dim ToYmd As String = Trim(Rows_Sg("so_toymd") & "")
                    ' Both dates must be valid. Days are counted inclusively, so the 1st to the
                    ' 10th of a month gives 9 + 1 = 10.
                    If Is_Date(FromYmd) And Is_Date(ToYmd) Then
                        CLADataConv("tx진료기간", DateDiff("d", Format(Val(FromYmd), "0000-00-00"), Format(Val(ToYmd), "0000-00-00"), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1)
                    Else
                        CLADataConv("tx진료기간", "")
                    End If
                    CLADataConv("tx의사과목", clR.KwamokName)


                    ' A so_check of "0" turns option 000 on and 001 off, and "1" does the reverse.
                    ' Any other value writes neither option.
                    If Trim(Rows_Sg("so_check") & "") = "0" Then '상병여부 체크
                        CLADataConv("co상병", "1", "000")
                        CLADataConv("co상병", "0", "001")
                    ElseIf Trim(Rows_Sg("so_check") & "") = "1" Then
                        CLADataConv("co상병", "0", "000")
                        CLADataConv("co상병", "1", "001")
                    End If

                    CLADataConv("ta상병명칭", Trim(Rows_Sg("so_byongname") & ""))
                    ' All ten code columns are joined with line breaks, so empty codes still leave
                    ' blank lines.
                    CLADataConv("ta상병코드", _
                                Trim(Rows_Sg("so_code1") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code2") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code3") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code4") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code5") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code6") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code7") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code8") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code9") & "") & vbCrLf & _
                                Trim(Rows_Sg("so_code10") & "") & "" _
                                )
                    CLADataConv("ta의사소견", Trim(Rows_Sg("so_views") & ""))

                    CLADataConv("dt발행일", clR.Balhang)
                    CLADataConv("lb병원명칭", clR.HosName)
                    CLADataConv("ta병원주소", clR.HosJuso)
                    CLADataConv("lb병원전화번호", clR.HosTel)
                    CLADataConv("lb병원팩스번호", clR.HosFax)
                    CLADataConv("tx의사면허번호", clR.Meonheo)
                    CLADataConv("tx의사성명", clR.DoctorName)
                    ' Signature and seal fields are written empty.
                    CLADataConv("txDocSign", "")      '의사싸인
                    CLADataConv("tx병원직인", "")      '병원직인

                Catch ex As Exception
                    ' A failure while writing any field logs the form name, chart and number, and
                    ' the loop continues with the next row.
                    ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                End Try
            End If
        Next

        ' Runs after all rows, with the same value as the jl_gubun filter.
        JindanListConv("12")

        DtSelect = Nothing
        DtSelect_Sg = Nothing

        Return True
    End Function


End Class
