' Converts stored disability certificate records into certificate-list entries. JangsuConv selects
' jinlist rows of type '20', limited to the chosen date range when chkTerm is checked. For each
' row it loads the matching jangsu and wj details and fills the shared clR record with patient,
' hospital and doctor data. Unless CertificateListExist reports the entry already exists, it
' writes form field values through CLDataConv and CLADataConv. Progress is shown on Bar, and
' JindanListConv("20") runs once after the loop.
Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "장애인증명"
    ''' <summary>
    ''' Returns False when the source query fails or finds nothing, or the jangsu table is absent;
    ''' otherwise returns True after the loop, even if individual records were skipped.
    ''' </summary>
    Private Function JangsuConv() As Boolean
        Dim Sql As String = ""
        Dim dt As DataTable = Nothing
        Dim JsSql As String = ""
        Dim Dt1 As DataTable = Nothing
        Dim nCnt As Integer
        Dim Jcnt As Integer = 0
        Dim newS As String = ""
        Dim newE As String = ""

        ' Stripping dashes turns the yyyy-MM-dd text into eight digits for comparison with jl_ymd;
        ' newS and newE stay empty when the term box is unchecked.
        If chkTerm.CheckState = CheckState.Checked Then
            newS = Replace(Me.StartDate.Text, "-", "")
            newE = Replace(Me.EndDate.Text, "-", "")
        End If

        Try
            Sql = " SELECT * FROM jinlist"
            Sql &= " WHERE jl_gubun = '20' "
            Sql &= " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                Sql &= " AND jl_ymd between '" & MySqlHelper.EscapeString(newS) & "' AND '" & MySqlHelper.EscapeString(newE) & "' "
            End If
            ' Rows are processed highest jl_num first.
            Sql &= " ORDER BY jl_num DESC "
            dt = My_SELECT(myCon, Sql, WSREC.DBDir)
        Catch ex As Exception
            ' On failure dt stays Nothing, so the check below returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.JangsuConv()", Sql, True)
        End Try

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            dt = Nothing
            Return False
        End If

        ' clR is cleared only here, so each pass overwrites its fields rather than starting from a
        ' blank record.
        CertificateListRecordClear(clR)
        clR.Form = "0403"
        clR.Version = "20211105"
        clR.Formname = "장애인증명서"

        If TableExist(myCon, "", WSREC.DBDir, "jangsu", False) = False Then
            Return False
        End If

        ' Attribute definitions are fetched only when the form download succeeds.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        nCnt = dt.Rows().Count()
        For Each row As DataRow In dt.Rows
            Application.DoEvents()

            Jcnt = Jcnt + 1
            Bar.Text = "장애인증명서 ( " & Jcnt & " / " & nCnt & " ) " & Trim(row("jl_num") & "") & " " & Trim(row("jl_chart") & "") & " " & Trim(row("jl_suname") & "")

            ' Percent complete: on the 3rd of 12 rows, 3 / 12 * 100 gives 25.
            Bar.Value = (Jcnt / nCnt) * 100

            clR.Saup = Trim(row("jl_saup") & "")
            clR.Num = Trim(row("jl_num") & "")
            clR.Chart = Trim(row("jl_chart") & "")
            clR.Suname = Trim(row("jl_suname") & "")

            clR.Balhang = Trim(row("jl_ymd") & "")
            clR.Jinchal = Trim(row("jl_jinchal") & "")
            clR.Meonheo = Trim(row("jl_meonheo") & "")
            clR.Username = Trim(row("jl_inuser") & "")

            Try
                ' Decryptsql adds the decrypted columns aliased Jumin and sjumin, read below. The
                ' inner join with wj means a jangsu row without a matching chart returns nothing,
                ' and the record is skipped.
                JsSql = " SELECT *, " & Decryptsql("js_jangjumin", "Jumin") & " , " & Decryptsql("js_sujumin", "sjumin") & " FROM jangsu"
                JsSql &= " INNER JOIN wj ON js_chartnum = wj_chart "
                JsSql &= " WHERE js_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                Dt1 = My_SELECT(myCon, JsSql, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.JangsuConv()", JsSql, True)
                ' A failed detail query skips only this record.
                Continue For
            End Try

            If Dt1.Rows.Count = 0 Then
                Continue For
            End If

            With Dt1.Rows(0)
                clR.Yuhyung = Trim(.Item("js_yuhyung") & "")
                clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(.Item("wj_birthday") & "")
                ' Birth is kept only if its digits, formatted as 0000-00-00, form a valid date;
                ' otherwise it is blanked.
                If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then
                    clR.Birth = ""
                End If
                ' Age is Val of the first three characters of NaiGaesan's result for today's date
                ' and the decrypted number.
                clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))

                ' The seventh character of the decrypted number decides sex: an odd digit gives 남;
                ' anything else, including an empty or short value, gives 여.
                Select Case Mid(clR.Jumin, 7, 1)
                    Case "1", "3", "5", "7", "9"
                        clR.Sex = "남"
                    Case Else
                        clR.Sex = "여"
                End Select
                clR.Tel = Trim(.Item("wj_tel") & "")
                clR.Post = Trim(.Item("js_supost") & "")
                clR.Juso = Trim(.Item("js_sujuso") & "")
                clR.DoctorName = Trim(.Item("js_jinryoja") & "")

                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")

                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                ' This decrypted js_sujumin value goes into tx소득자주민번호, while clR.Jumin goes into
                ' lb주민번호.
                Dim Jumin As String = DecryptValue(Trim(.Item("sjumin") & ""), WSREC.Setup237)

                DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                ' DocInfoSeek runs before this lookup, which reads clR.Kwamok prefixed with "16".
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' Fields are written only when CertificateListExist returns False; claR.clAuto,
                ' passed to it, is then handed to CLDataConv.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                    Try


                        CLDataConv(claR.clAuto)

                        ' Val drops non-digits, so a number like 123 prints as 0000-000123.
                        CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                        CLADataConv("lb병원명칭1", Trim(.Item("js_sangho") & ""), "")
                        CLADataConv("lb병원사업자번호", Trim(.Item("js_saupkiho") & ""), "")
                        CLADataConv("lb병원대표자", Trim(.Item("js_daepyo") & ""), "")
                        CLADataConv("ta병원주소", Trim(.Item("js_hosjuso") & ""), "")
                        CLADataConv("tx소득자성명", Trim(.Item("js_suname") & ""), "")
                        CLADataConv("tx소득자주민번호", Jumin, "")

                        CLADataConv("tt주소7", "⑦ 주 소", "")
                        CLADataConv("tx우편번호", clR.Post, "")

                        CLADataConv("tx주소", clR.Juso, "")
                        CLADataConv("tx수진자명", clR.Suname, "")
                        CLADataConv("lb주민번호", clR.Jumin, "")

                        CLADataConv("tx소득자", Trim(.Item("js_so") & ""), "")
                        CLADataConv("tx관계", Trim(.Item("js_ja") & ""), "")

                        ' js_gigancheck chooses which co장애기간 option, 000 or 001, is set to 1; any
                        ' other value sets neither.
                        If Trim(.Item("js_gigancheck") & "") = "0" Then
                            CLADataConv("co장애기간", "1", "000")
                            CLADataConv("co장애기간", "0", "001")
                        ElseIf Trim(.Item("js_gigancheck") & "") = "1" Then
                            CLADataConv("co장애기간", "0", "000")
                            CLADataConv("co장애기간", "1", "001")
                        End If

                        ' The same flag picks the date field: 0 fills dt장애예상기간, 1 fills dt장애기간 and
                        ' clears dt장애기간1, and any other value writes no period.
                        If Trim(.Item("js_gigancheck") & "") = "0" Then
                            CLADataConv("dt장애예상기간", Trim(.Item("js_gigans") & ""), "")
                        ElseIf Trim(.Item("js_gigancheck") & "") = "1" Then
                            CLADataConv("dt장애기간", Trim(.Item("js_gigans") & ""), "")
                            CLADataConv("dt장애기간1", "", "")
                        End If

                        CLADataConv("cb장애내용", Trim(.Item("js_jangyong") & ""), "")
                        CLADataConv("cb장애증명용도", Trim(.Item("js_yongdo") & ""), "")

                        CLADataConv("dt발행일", clR.Balhang, "")
                        CLADataConv("tx의사성명", clR.DoctorName, "")
                        CLADataConv("lb병원명칭", Trim(.Item("js_balhangja") & ""), "")
                        CLADataConv("tx귀하", Trim(.Item("js_ha") & ""), "")

                        ' Signature and seal fields are written as empty values.
                        CLADataConv("txDocSign", "", "")
                        CLADataConv("tx병원직인", "", "")
                    Catch ex As Exception
                        ' A conversion error is logged with form name, chart and number, and the
                        ' rest of that record is skipped.
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                        Continue For
                    End Try
                End If
            End With
        Next row

        ' Runs once, after every row has been handled or skipped.
        JindanListConv("20")

        dt = Nothing
        Dt1 = Nothing
        Return True
    End Function
#End Region

End Class
