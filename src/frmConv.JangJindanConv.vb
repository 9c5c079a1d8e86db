' Converts rows from jinlist into certificate records for the form labelled 장애진단서, optionally
' limited to a date range chosen on the form. JangJindanConv reads the matching list rows, then
' for each one loads its jangjindan and wj detail row and fills the shared clR record with
' patient, doctor and hospital values. When CertificateListExist reports no existing record, it
' writes the fields through CLDataConv and CLADataConv. Form definitions are fetched before and
' after the loop, and JindanListConv runs once the loop ends.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports MySql.Data.MySqlClient
Imports cspModCommon.modCommon

Partial Public Class frmConv
    Inherits OfficeForm

    ''' <summary>
    ''' Returns False when the list query fails, finds no rows, or the jangjindan table is absent,
    ''' and True after the loop finishes. Errors on a single row are logged and skipped rather than
    ''' stopping the run.
    ''' </summary>
    Private Function JangJindanConv() As Boolean

        Dim strSql As String = ""
        Dim dt As DataTable = Nothing
        Dim strSql1 As String = ""
        Dim dt1 As DataTable = Nothing
        Dim cnt As Integer
        Dim cnt2 As Integer = 0

        Dim sYmd As String = ""
        Dim eYmd As String = ""

        ' Dashes are stripped so the dates match jl_ymd as plain digits, e.g. 2024-03-01 becomes
        ' 20240301. The range is used only when chkTerm is checked.
        If chkTerm.CheckState = CheckState.Checked Then
            sYmd = Replace(StartDate.Text, "-", "")
            eYmd = Replace(EndDate.Text, "-", "")
        End If

        Try

            strSql = " SELECT * FROM jinlist"
            strSql += " WHERE jl_gubun = '21' "
            strSql += " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                strSql += " AND jl_ymd between '" + sYmd + "' AND '" + eYmd + "' "
            End If
            strSql += " ORDER BY jl_num DESC "

            ' Any query error is logged in the catch, leaving dt as Nothing, so the check below
            ' returns False.
            dt = My_SELECT(myCon, strSql, WSREC.DBDir)

        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.JangJindanConv()", strSql, True)
        End Try

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            dt = Nothing
            Return False
        End If

        ' clR is shared with the helper routines, so it is cleared once here and its form code,
        ' version and form name stay fixed for every row.
        CertificateListRecordClear(clR)
        clR.Form = "0108"
        clR.Version = "20240814"
        clR.Formname = "장애진단서"

        ' This check comes after clR is set up but before any row is processed, so a missing table
        ' converts nothing.
        If Not TableExist(myCon, "", WSREC.DBDir, "jangjindan", False) Then Return False

        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        cnt = dt.Rows.Count()

        For Each dRow As DataRow In dt.Rows
            ' DoEvents lets the progress bar and label repaint during a long loop.
            Application.DoEvents()
            cnt2 += 1


            Bar.Text = "장애진단서 ( " & cnt2 & " / " & cnt & " ) " & Trim(dRow("jl_num") & "") & " " & Trim(dRow("jl_chart") & "") & " " & Trim(dRow("jl_suname") & "")
            ' For example, row 3 of 8 gives 37.5, which CInt rounds to 38.
            Bar.Value = CInt(cnt2 / cnt * 100)

            clR.Saup = Trim(dRow("jl_saup") & "")
            clR.Num = Trim(dRow("jl_num") & "")
            clR.Chart = Trim(dRow("jl_chart") & "")
            clR.Suname = Trim(dRow("jl_suname") & "")
            clR.Balhang = Trim(dRow("jl_ymd") & "")
            clR.Jinchal = Trim(dRow("jl_jinchal") & "")
            clR.Meonheo = Trim(dRow("jl_meonheo") & "")
            clR.Username = Trim(dRow("jl_inuser") & "")

            Try

                ' The decrypted expression is read back below as the column named jumin, and
                ' DecryptValue is then applied to it.
                strSql1 = " SELECT *, " & Decryptsql("jjd_sujumin", "Jumin") & " FROM jangjindan"
                strSql1 += " INNER JOIN wj ON jjd_chartnum = wj_chart "
                strSql1 += " WHERE jjd_num = '" & clR.Num & "' "

                dt1 = My_SELECT(myCon, strSql1, WSREC.DBDir)

            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.JangJindanConv()", strSql1, True)
                Continue For
            End Try

            ' Rows with no matching jangjindan and wj record are skipped without a log entry.
            If dt1.Rows.Count = 0 Then Continue For

            Dim drow1 As DataRow = dt1.Rows(0)

            clR.Yuhyung = Trim(drow1("jjd_yuhyung") & "")
            clR.Jumin = DecryptValue(Trim(drow1("jumin") & ""), WSREC.Setup237)
            clR.Birth = Trim(drow1("wj_birthday") & "")
            ' An empty or invalid birthday is cleared: Val("") is 0, which formats as 0000-00-00,
            ' and that is not a date.
            If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                clR.Birth = ""
            End If
            ' Only the first three characters of the NaiGaesan result are kept, and Val reads
            ' their leading number.
            clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))

            ' An odd seventh character in Jumin gives 남, and anything else, including an empty or
            ' short value, gives 여.
            Select Case Mid(clR.Jumin, 7, 1)
                Case "1", "3", "5", "7", "9"
                    clR.Sex = "남"
                Case Else
                    clR.Sex = "여"
            End Select
            clR.Tel = Trim(drow1("jjd_sutel") & "")
            clR.Post = Trim(drow1("jjd_supost") & "")
            clR.Juso = Trim(drow1("jjd_subunji") & "")
            clR.License = Trim(drow1("jjd_jakyuok") & "")
            clR.DoctorName = Trim(drow1("jjd_doctorname") & "")
            clR.Kwamok = Trim(drow1("jjd_jinryo") & "")

            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
            clR.SaupNo = HosInfoSeek(clR.Saup, "007")
            clR.HosName = Trim(drow1("jjd_hosname3") & "")
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")
            clR.HosPost = HosInfoSeek(clR.Saup, "011")
            clR.HosJuso = HosInfoSeek(clR.Saup, "012")
            clR.HosTel = HosInfoSeek(clR.Saup, "008")
            clR.HosFax = HosInfoSeek(clR.Saup, "009")

            ' DocInfoSeek receives the licence, date, business and doctor values of this row, and
            ' may also supply Jongbl.
            DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)

            clR.KwamokName = ktMyungSeek("16" + clR.Kwamok)

            ' Fields are written only when no certificate record already exists for this business,
            ' form and number. The result also depends on Reconv, Addconv and claR.clAuto.
            If Not CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then
                Try

                    Dim Symd0 As String = Trim(drow1("jjd_start") & "")
                    Dim Symd1 As String = ""
                    Dim Symd2 As String = ""
                    Dim Symd3 As String = ""

                    ' CLDataConv is called with claR.clAuto before any field value is written for
                    ' the row.
                    CLDataConv(claR.clAuto)

                    ' The number is zero-padded into the display pattern, e.g. 123 becomes
                    ' 0000-000123.
                    CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                    CLADataConv("tx수진자명", clR.Suname, "")   '수진자 성명
                    CLADataConv("lb성별", clR.Sex, "")
                    CLADataConv("lb주민번호", clR.Jumin, "")

                    CLADataConv("tt주소9", "주소", "")
                    CLADataConv("tx우편번호", clR.Post, "")
                    CLADataConv("tx주소AREA", clR.Juso, "")

                    CLADataConv("tx전화번호", clR.Tel, "")
                    CLADataConv("tx장애유형", ConcatenateValues(
                        Trim(drow1("jjd_yuhyung1") & ""),
                        Trim(drow1("jjd_yuhyung2") & ""),
                        Trim(drow1("jjd_yuhyung3") & "")
                    ), "")
                    CLADataConv("ta상병명칭", ConcatenateValues(
                        Trim(drow1("jjd_neyong1") & ""),
                        Trim(drow1("jjd_neyong2") & ""),
                        Trim(drow1("jjd_neyong3") & "")
                    ), "")
                    CLADataConv("tx장애원인", ConcatenateValues(
                        Trim(drow1("jjd_wonin") & ""),
                        Trim(drow1("jjd_wonin2") & ""),
                        Trim(drow1("jjd_wonin3") & "")
                    ), "")

                    ' The year, month and day fields are written only when SplitString succeeds on
                    ' jjd_start; otherwise they are left out.
                    If SplitString(Symd0, Symd1, Symd2, Symd3) Then
                        CLADataConv("tx장애발생시기년", Symd1, "")
                        CLADataConv("tx장애발생시기월", Symd2, "")
                        CLADataConv("tx장애발생시기일", Symd3, "")
                    End If

                    CLADataConv("tx장애발생시기1", Trim(drow1("jjd_start2") & ""), "")
                    CLADataConv("tx장애발생시기2", Trim(drow1("jjd_start3") & ""), "")

                    CLADataConv("dt진료기간", Trim(drow1("jjd_jin1") & ""), "")
                    CLADataConv("dt진료기간1", Trim(drow1("jjd_jin2") & ""), "")
                    CLADataConv("dt진료기간2", Trim(drow1("jjd_ryo1") & ""), "")
                    CLADataConv("dt진료기간3", Trim(drow1("jjd_ryo2") & ""), "")

                    CLADataConv("lb병원명칭1", Trim(drow1("jjd_hosname1") & ""), "")
                    CLADataConv("tx병원명칭", Trim(drow1("jjd_hosname2") & ""), "")
                    CLADataConv("tx의사성명1", Trim(drow1("jjd_doctorname1") & ""), "")
                    CLADataConv("tx의사성명2", Trim(drow1("jjd_doctorname2") & ""), "")
                    CLADataConv("ta의사소견", Trim(drow1("jjd_views") & ""), "")
                    CLADataConv("tx필요사유", Trim(drow1("jjd_feelsayou") & ""), "")

                    CLADataConv("tx재판정시기", Trim(drow1("jjd_jaepanjung") & ""), "")

                    CLADataConv("dt발행일", clR.Balhang, "")
                    CLADataConv("tx의사면허번호", clR.Meonheo, "")

                    CLADataConv("tx의사성명", clR.DoctorName, "")
                    CLADataConv("tx의사과목", clR.KwamokName, "")

                    CLADataConv("lb병원명칭", clR.HosName, "")
                    CLADataConv("lb의사전문의번호", clR.License, "")

                    CLADataConv("tx귀하", Trim(drow1("jjd_ha") & ""), "")             '귀하
                    CLADataConv("txDocSign", "", "")             '의사사인
                    CLADataConv("tx병원직인", "", "")            '직인
                Catch ex As Exception
                    ' A failure in any field write is logged with form name, chart and number, and
                    ' the loop continues.
                    ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname + clR.Chart + clR.Num, True)
                End Try
            End If
        Next

        ' This uses the same jl_gubun value as the list query above.
        JindanListConv("21")

        ' The form download is repeated after conversion, using the same form code and version as
        ' before the loop.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        dt = Nothing

        dt1 = Nothing

        Return True

    End Function
End Class
