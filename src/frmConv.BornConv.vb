' Converts birth-certificate records into certificate-list entries, one per matching row of
' jinlist. BornConv first reads the jinlist rows with jl_gubun '10' that are not flagged with
' jl_dc '1', optionally limited to a date range. It then prepares the shared clR record and the
' form definition. For each row it loads the born row joined with wj, fills clR, and writes one
' CLADataConv value per form field unless CertificateListExist reports the entry.
' JindanListConv("10") runs after the loop, and the function returns False only when there is
' nothing to convert or the born table is missing.
Option Explicit On

Imports MySql.Data.MySqlClient
Imports cspModCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False when no jinlist rows come back, including when the query throws, or when the
    ''' born table does not exist. Otherwise it returns True after the loop, even if individual rows
    ''' were skipped or failed inside it.
    ''' </summary>
    Private Function BornConv() As Boolean
        Dim Sql As String = ""
        Dim dtList As DataTable = Nothing

        Dim Sql1 As String = ""
        Dim dt1 As DataTable = Nothing

        Dim DataCount As Integer

        Dim KK As Integer = 0
        Dim sYmd As String = ""
        Dim eYmd As String = ""

        ' The date range applies only when chkTerm is checked. Dashes are removed so a
        ' "yyyy-MM-dd" picker text becomes "yyyyMMdd", the form compared against jl_ymd in the
        ' BETWEEN clause.
        If chkTerm.CheckState = System.Windows.Forms.CheckState.Checked Then
            sYmd = Replace(StartDate.Text, "-", "")
            eYmd = Replace(EndDate.Text, "-", "")
        End If

        Try
            Sql = " SELECT * FROM jinlist"
            Sql = Sql & " WHERE jl_gubun = '10' "
            Sql = Sql & " AND jl_dc <> '1' "

            ' Both bounds are inclusive because the comparison uses BETWEEN, and each bound is
            ' escaped before it is concatenated into the SQL text.
            If chkTerm.CheckState = System.Windows.Forms.CheckState.Checked Then
                Sql = Sql & " AND jl_ymd between '" & MySqlHelper.EscapeString(sYmd) & "' AND '" & MySqlHelper.EscapeString(eYmd) & "' "
            End If

            Sql = Sql & " ORDER BY jl_num DESC "
            ' Descending jl_num order means the progress bar and the conversion walk from the
            ' highest number down.
            dtList = My_SELECT(myCon, Sql, WSREC.DBDir)
        Catch ex As Exception
            ' On a query error the exception is logged with the SQL text, and dtList stays
            ' Nothing, so the check below returns False.
            Call ErrLog("csp제증명Conv", "Frm제증명Conv.BornConv()", Sql, True)
        End Try

        If dtList Is Nothing OrElse dtList.Rows.Count = 0 Then
            dtList = Nothing
            Return False
        End If

        ' clR is cleared once here, not per row. Each loop pass overwrites the fields it assigns,
        ' and the form identity set next stays fixed for every row.
        CertificateListRecordClear(clR)
        clR.Form = "0401"
        clR.Version = "20211105"
        clR.Formname = "출생증명서"

        If TableExist(myCon, "", WSREC.DBDir, "born", False) = False Then
            Return False
        End If

        ' Attribute definitions are downloaded only when the form download itself reports True.
        If FormDownLoad(clR.Form, clR.Version) = True Then
            Call FormAttrDownLoad(clR.Form, clR.Version)
        End If

        DataCount = dtList.Rows.Count
        ' DoEvents lets the form repaint and process input between rows. The bar shows
        ' KK/DataCount as a percentage, so row 3 of 12 gives (3/12)*100 = 25.
        For Each dro As DataRow In dtList.Rows
            Application.DoEvents()
            KK += 1
            Bar.Text = "출생증명서 ( " & KK & " / " & DataCount & " ) " & Trim(dro("jl_num") & "") & " " & Trim(dro("jl_chart") & "") & " " & Trim(dro("jl_suname") & "")
            Bar.Value = (KK / DataCount) * 100

            clR.Saup = Trim(dro("jl_saup") & "")
            clR.Num = Trim(dro("jl_num") & "")
            clR.Chart = Trim(dro("jl_chart") & "")
            clR.Suname = Trim(dro("jl_suname") & "")
            clR.Balhang = Trim(dro("jl_ymd") & "")
            clR.Jinchal = Trim(dro("jl_jinchal") & "")
            clR.Meonheo = Trim(dro("jl_meonheo") & "")
            clR.Username = Trim(dro("jl_inuser") & "")

            Try
                ' The SELECT adds a column aliased "Jumin" built by Decryptsql from
                ' born_motherjumin. That column is read back as dr("jumin") and passed through
                ' DecryptValue with WSREC.Setup237. clR.Num is escaped before it goes into the
                ' WHERE clause.
                Sql1 = " SELECT *, " & Decryptsql("born_motherjumin", "Jumin") & "  FROM born"
                Sql1 = Sql1 & " INNER JOIN wj ON born_chartnum = wj_chart "
                Sql1 = Sql1 & " WHERE born_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                dt1 = My_SELECT(myCon, Sql1, WSREC.DBDir)
            Catch ex As Exception
                ' A failed detail query is logged and the row is skipped by jumping to the label
                ' just before Next, so the remaining rows still convert.
                Call ErrLog("csp제증명Conv", "Frm제증명Conv.BornConv()", Sql1, True)
                GoTo BornConvNext
            End Try

            If dt1.Rows.Count = 0 Then GoTo BornConvNext

            ' Only the first joined row is used, even if born_num matches several born rows or
            ' several wj rows.
            Dim dr As DataRow = dt1.Rows(0)

            clR.Yuhyung = Trim(dr("born_yuhyung") & "")
            clR.Jumin = DecryptValue(Trim(dr("jumin") & ""), WSREC.Setup237)
            clR.Birth = Trim(dr("born_motherborn") & "")
            ' Val reads born_motherborn as a number and formats it as 0000-00-00, so an
            ' eight-digit yyyyMMdd value becomes yyyy-MM-dd. An empty value gives Val 0, which
            ' yields "0000-00-00" and fails IsDate, so wj_birthday is used instead.
            If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then
                clR.Birth = Trim(dr("wj_birthday") & "")
            End If

            ' Val keeps only the leading numeric part of the first three characters NaiGaesan
            ' returns for today's date and the decrypted number, so trailing non-digits do not
            ' enter clR.Age.
            clR.Age = Val(Strings.Left(NaiGaesan(DateTime.Now.ToString("yyyyMMdd"), clR.Jumin), 3))

            ' The seventh character of the decrypted number decides the sex. Odd digits give 남,
            ' and anything else gives 여, including an empty or short value where Mid returns "".
            Select Case Mid(clR.Jumin, 7, 1)
                Case "1", "3", "5", "7", "9"
                    clR.Sex = "남"
                Case Else
                    clR.Sex = "여"
            End Select

            clR.Tel = Trim(dr("wj_tel") & "")
            clR.Post = Trim(dr("born_motherpost") & "")
            clR.Juso = Trim(dr("born_motherjuso") & "")
            clR.Ymd = Trim(dr("born_ymd") & "")
            clR.DoctorName = Trim(dr("born_doctorname") & "")

            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")

            clR.SaupNo = HosInfoSeek(clR.Saup, "007")

            ' The hospital name joins two HosInfoSeek values with a single space.
            clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")
            clR.HosPost = HosInfoSeek(clR.Saup, "011")
            clR.HosJuso = HosInfoSeek(clR.Saup, "012")
            clR.HosTel = HosInfoSeek(clR.Saup, "008")
            clR.HosFax = HosInfoSeek(clR.Saup, "009")

            ' clR.Kwamok is read on the next line, and clR.Jongbl selects the licence checkbox
            ' further down. Both are expected to be filled by this call from the licence number,
            ' issue date, site and doctor name.
            Call DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
            clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

            ' Conversion runs only when CertificateListExist returns False for this site, form and
            ' number, with Reconv and Addconv passed along. CLDataConv is called first with
            ' claR.clAuto, then each CLADataConv call adds one field value under that entry.
            If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                Try
                    Call CLDataConv(claR.clAuto)
                    ' Val drops any non-digits, and the mask pads the number. For example, "12345"
                    ' becomes 12345, which is written as "0000-012345".
                    Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                    Call CLADataConv("tx부성명", Trim(dr("born_fathername") & ""), "")
                    ' The father's age is computed only when a father birth date exists. Otherwise
                    ' the field is written as an empty string so it is still present.
                    If Trim(dr("born_fatherborn") & "") <> "" Then
                        Call CLADataConv("tx부나이", NaiSeek(Trim(dr("born_fatherborn") & "")), "")
                    Else
                        Call CLADataConv("tx부나이", "", "")
                    End If
                    Call CLADataConv("dt부생년월일", Trim(dr("born_fatherborn") & ""), "")
                    Call CLADataConv("tx부직업", Trim(dr("born_fatherjikup") & ""), "")
                    Call CLADataConv("tx수진자명", clR.Suname, "")
                    Call CLADataConv("tx나이", clR.Age, "")
                    Call CLADataConv("dt생년월일", clR.Birth, "")
                    Call CLADataConv("tx직업", Trim(dr("born_motherjikup") & ""), "")
                    Call CLADataConv("tt산모의주소", "산 모 의 주 소", "")
                    Call CLADataConv("tx우편번호", clR.Post, "")
                    Call CLADataConv("tx주소", clR.Juso, "")

                    Call CLADataConv("tt출생장소", "출 생 장 소", "")
                    Call CLADataConv("tx출생장소우편번호", Trim(dr("born_jangsopost") & ""), "")
                    Call CLADataConv("tx출생장소", Trim(dr("born_jangsojuso") & ""), "")

                    ' Mid(...,3) drops the first two characters of born_jangso and compares the
                    ' rest, so a value such as "02병원" matches "병원". Each branch writes all six
                    ' option indexes 000 to 005 with exactly one set to "1". A value matching none
                    ' of the six labels writes no co출생장소 rows.
                    If Mid(Trim(dr("born_jangso") & ""), 3) = "자가" Then
                        Call CLADataConv("co출생장소", "1", "000")
                        Call CLADataConv("co출생장소", "0", "001")
                        Call CLADataConv("co출생장소", "0", "002")
                        Call CLADataConv("co출생장소", "0", "003")
                        Call CLADataConv("co출생장소", "0", "004")
                        Call CLADataConv("co출생장소", "0", "005")
                    ElseIf Mid(Trim(dr("born_jangso") & ""), 3) = "병원" Then
                        Call CLADataConv("co출생장소", "0", "000")
                        Call CLADataConv("co출생장소", "1", "001")
                        Call CLADataConv("co출생장소", "0", "002")
                        Call CLADataConv("co출생장소", "0", "003")
                        Call CLADataConv("co출생장소", "0", "004")
                        Call CLADataConv("co출생장소", "0", "005")
                    ElseIf Mid(Trim(dr("born_jangso") & ""), 3) = "의원" Then
                        Call CLADataConv("co출생장소", "0", "000")
                        Call CLADataConv("co출생장소", "0", "001")
                        Call CLADataConv("co출생장소", "1", "002")
                        Call CLADataConv("co출생장소", "0", "003")
                        Call CLADataConv("co출생장소", "0", "004")
                        Call CLADataConv("co출생장소", "0", "005")
                    ElseIf Mid(Trim(dr("born_jangso") & ""), 3) = "모자보건센터" Then
                        Call CLADataConv("co출생장소", "0", "000")
                        Call CLADataConv("co출생장소", "0", "001")
                        Call CLADataConv("co출생장소", "0", "002")
                        Call CLADataConv("co출생장소", "1", "003")
                        Call CLADataConv("co출생장소", "0", "004")
                        Call CLADataConv("co출생장소", "0", "005")
                    ElseIf Mid(Trim(dr("born_jangso") & ""), 3) = "조산소" Then
                        Call CLADataConv("co출생장소", "0", "000")
                        Call CLADataConv("co출생장소", "0", "001")
                        Call CLADataConv("co출생장소", "0", "002")
                        Call CLADataConv("co출생장소", "0", "003")
                        Call CLADataConv("co출생장소", "1", "004")
                        Call CLADataConv("co출생장소", "0", "005")
                    ElseIf Mid(Trim(dr("born_jangso") & ""), 3) = "기타" Then
                        Call CLADataConv("co출생장소", "0", "000")
                        Call CLADataConv("co출생장소", "0", "001")
                        Call CLADataConv("co출생장소", "0", "002")
                        Call CLADataConv("co출생장소", "0", "003")
                        Call CLADataConv("co출생장소", "0", "004")
                        Call CLADataConv("co출생장소", "1", "005")
                    End If

                    Call CLADataConv("tx기타출생장소", Trim(dr("born_kitajangso") & ""), "")
                    Call CLADataConv("tx출생장소명칭", Trim(dr("born_jangsomyung") & ""), "")

                    Call CLADataConv("dt출생일", Trim(dr("born_ymd") & ""), "")
                    ' The birth time field is always written, either with born_hm or as an empty
                    ' string when born_hm is blank.
                    If Trim(dr("born_hm") & "") <> "" Then
                        Call CLADataConv("dt출생시간", Trim(dr("born_hm") & ""), "")
                    Else
                        Call CLADataConv("dt출생시간", "", "")
                    End If

                    ' Gender maps 남, 여 and 불상 to option indexes 000, 001 and 002. Any other value
                    ' writes no co출생아성별 rows.
                    If Trim(dr("born_gender") & "") = "남" Then
                        Call CLADataConv("co출생아성별", "1", "000")
                        Call CLADataConv("co출생아성별", "0", "001")
                        Call CLADataConv("co출생아성별", "0", "002")
                    ElseIf Trim(dr("born_gender") & "") = "여" Then
                        Call CLADataConv("co출생아성별", "0", "000")
                        Call CLADataConv("co출생아성별", "1", "001")
                        Call CLADataConv("co출생아성별", "0", "002")
                    ElseIf Trim(dr("born_gender") & "") = "불상" Then
                        Call CLADataConv("co출생아성별", "0", "000")
                        Call CLADataConv("co출생아성별", "0", "001")
                        Call CLADataConv("co출생아성별", "1", "002")
                    End If

                    Call CLADataConv("tx임신기간주", Trim(dr("born_gigan") & ""), "")
                    Call CLADataConv("tx임신기간일", Trim(dr("born_day") & ""), "")
                    Call CLADataConv("tx출생아성명", Trim(dr("born_babyname") & ""), "")

                    ' An empty embryo count clears all three options. "2" selects 000 and "3"
                    ' selects 001. Values comparing above "3" select 002 and also copy the count
                    ' into tx다태수, which is left empty in the other branches.
                    If Trim(dr("born_embryonumber") & "") = "" Then
                        Call CLADataConv("co다태", "0", "000")
                        Call CLADataConv("co다태", "0", "001")
                        Call CLADataConv("co다태", "0", "002")
                        Call CLADataConv("tx다태수", "", "")
                    ElseIf Trim(dr("born_embryonumber") & "") = "2" Then
                        Call CLADataConv("co다태", "1", "000")
                        Call CLADataConv("co다태", "0", "001")
                        Call CLADataConv("co다태", "0", "002")
                        Call CLADataConv("tx다태수", "", "")
                    ElseIf Trim(dr("born_embryonumber") & "") = "3" Then
                        Call CLADataConv("co다태", "0", "000")
                        Call CLADataConv("co다태", "1", "001")
                        Call CLADataConv("co다태", "0", "002")
                        Call CLADataConv("tx다태수", "", "")
                    ElseIf Trim(dr("born_embryonumber") & "") > "3" Then
                        Call CLADataConv("co다태", "0", "000")
                        Call CLADataConv("co다태", "0", "001")
                        Call CLADataConv("co다태", "1", "002")
                        Call CLADataConv("tx다태수", Trim(dr("born_embryonumber") & ""), "")
                    End If

                    ' Birth order "1" to "4" selects indexes 000 to 003, and an empty value writes
                    ' all four as "0". Any other value writes no co출생산순위 rows.
                    If Trim(dr("born_sunwi") & "") = "1" Then
                        Call CLADataConv("co출산순위", "1", "000")
                        Call CLADataConv("co출산순위", "0", "001")
                        Call CLADataConv("co출산순위", "0", "002")
                        Call CLADataConv("co출산순위", "0", "003")
                    ElseIf Trim(dr("born_sunwi") & "") = "2" Then
                        Call CLADataConv("co출산순위", "0", "000")
                        Call CLADataConv("co출산순위", "1", "001")
                        Call CLADataConv("co출산순위", "0", "002")
                        Call CLADataConv("co출산순위", "0", "003")
                    ElseIf Trim(dr("born_sunwi") & "") = "3" Then
                        Call CLADataConv("co출산순위", "0", "000")
                        Call CLADataConv("co출산순위", "0", "001")
                        Call CLADataConv("co출산순위", "1", "002")
                        Call CLADataConv("co출산순위", "0", "003")
                    ElseIf Trim(dr("born_sunwi") & "") = "4" Then
                        Call CLADataConv("co출산순위", "0", "000")
                        Call CLADataConv("co출산순위", "0", "001")
                        Call CLADataConv("co출산순위", "0", "002")
                        Call CLADataConv("co출산순위", "1", "003")
                    ElseIf Trim(dr("born_sunwi") & "") = "" Then
                        Call CLADataConv("co출산순위", "0", "000")
                        Call CLADataConv("co출산순위", "0", "001")
                        Call CLADataConv("co출산순위", "0", "002")
                        Call CLADataConv("co출산순위", "0", "003")
                    End If

                    Call CLADataConv("tx출생수", Trim(dr("born_bornnumber") & ""), "")
                    Call CLADataConv("tx출생남", Trim(dr("born_bornmale") & ""), "")
                    Call CLADataConv("tx출생여", Trim(dr("born_bornfemale") & ""), "")
                    Call CLADataConv("tx사산수", Trim(dr("born_stillbirth") & ""), "")
                    Call CLADataConv("tx사산남", Trim(dr("born_deadmale") & ""), "")
                    Call CLADataConv("tx사산여", Trim(dr("born_deadfemale") & ""), "")
                    Call CLADataConv("tx사산불상", Trim(dr("born_bulsang") & ""), "")
                    Call CLADataConv("tx총산아수", Trim(dr("born_totalbaby") & ""), "")
                    Call CLADataConv("tx생존자", Trim(dr("born_survivor") & ""), "")
                    Call CLADataConv("tx사망자", Trim(dr("born_death") & ""), "")
                    Call CLADataConv("tx사산자", Trim(dr("born_sasan") & ""), "")
                    Call CLADataConv("tx체중", Trim(dr("born_weight") & ""), "")
                    Call CLADataConv("tx신장", Trim(dr("born_height") & ""), "")
                    Call CLADataConv("tx건강상황", Trim(dr("born_health") & ""), "")


                    ' The issue date comes from jl_ymd on the jinlist row, not from the born row.
                    Call CLADataConv("dt발행일", clR.Balhang, "")
                    Call CLADataConv("lb병원명칭", clR.HosName, "")
                    Call CLADataConv("ta병원주소", clR.HosJuso, "")
                    Call CLADataConv("lb병원전화번호", clR.HosTel, "")
                    Call CLADataConv("lb병원팩스번호", clR.HosFax, "")
                    Call CLADataConv("tx의사면허번호", clR.Meonheo, "")

                    ' clR.Jongbl values "1", "2" and "3" check exactly one of the three licence
                    ' boxes. Any other value writes none of them.
                    If clR.Jongbl = "1" Then
                        Call CLADataConv("ck의사", "1", "")
                        Call CLADataConv("ck치과의사", "0", "")
                        Call CLADataConv("ck한의사", "0", "")
                    ElseIf clR.Jongbl = "2" Then
                        Call CLADataConv("ck의사", "0", "")
                        Call CLADataConv("ck치과의사", "1", "")
                        Call CLADataConv("ck한의사", "0", "")
                    ElseIf clR.Jongbl = "3" Then
                        Call CLADataConv("ck의사", "0", "")
                        Call CLADataConv("ck치과의사", "0", "")
                        Call CLADataConv("ck한의사", "1", "")
                    End If

                    Call CLADataConv("tx의사성명", clR.DoctorName, "")

                    ' The signature and seal fields are written with empty values.
                    Call CLADataConv("txDocSign", "", "")
                    Call CLADataConv("tx병원직인", "", "")
                Catch ex As Exception
                    ' A failure while writing fields is logged with the form name, chart and
                    ' number joined together. The loop then moves on, so any values already
                    ' written for this entry stay as they are.
                    Call ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                End Try

            End If
BornConvNext:
        Next

        ' JindanListConv runs once after all rows, with the same "10" category used in the jinlist
        ' filter.
        Call JindanListConv("10")

        dtList = Nothing
        dt1 = Nothing

        Return True
    End Function

End Class
