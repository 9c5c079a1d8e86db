' Converts certificate records of one kind into the certificate list. It reads jinlist rows with
' jl_gubun '15' that do not have jl_dc '1', optionally within a date range. For each row it looks
' up the matching adopt row joined with wj. Each source row is copied into the shared clR record
' and filled in with hospital and doctor lookups. When CertificateListExist reports no entry yet,
' the row is written field by field through CLDataConv and CLADataConv, using the form layout
' chosen by version. Form definitions for both versions are downloaded before the loop, and
' JindanListConv runs once after it.
Imports MySql.Data.MySqlClient
Imports cspModCommon.modCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "공무원 채용신체검사서"

    ''' <summary>
    ''' Returns False before any conversion when the query fails, finds no rows, or the adopt table
    ''' is missing. Failures on single rows are only logged and skipped, so True does not mean every
    ''' row was written.
    ''' </summary>
    Private Function AdoptConv() As Boolean
        Dim strSql As String = ""
        Dim RdsRec As DataTable = Nothing
        Dim latSql As String = ""
        Dim latRec As DataTable = Nothing

        Dim gCnt As Integer
        Dim RecordCnt As Integer = 0
        Dim StrTmp As String = ""
        Dim formver As String()

        Dim symd As String = ""
        Dim eymd As String = ""

        ' The date boxes hold yyyy-MM-dd text, and removing the dashes gives yyyyMMdd, which the
        ' BETWEEN below compares with jl_ymd as plain text, inclusive at both ends.
        If chkTerm.CheckState = CheckState.Checked Then
            symd = Replace(StartDate.Text, "-", "")
            eymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            strSql = " SELECT * FROM jinlist"
            strSql += " WHERE jl_gubun = '15' "
            strSql += " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                strSql += " AND jl_ymd between '" & MySqlHelper.EscapeString(symd) & "' AND '" & MySqlHelper.EscapeString(eymd) & "' "
            End If

            ' Rows are processed with the highest jl_num first.
            strSql += " ORDER BY jl_num DESC "

            RdsRec = My_SELECT(myCon, strSql, WSREC.DBDir)

        Catch ex As Exception
            ' On a query error the SQL text is logged and RdsRec stays Nothing, which the next
            ' check turns into a False return.
            ErrLog("csp제증명Conv", "Frm제증명Conv.AdoptConv()", strSql, True)
        End Try

        If RdsRec Is Nothing OrElse RdsRec.Rows.Count = 0 Then
            RdsRec = Nothing
            Return False
        End If

        ' Without the adopt table no detail can be read, so the run stops here before any form is
        ' downloaded.
        If TableExist(myCon, "", WSREC.DBDir, "adopt", False) = False Then Return False

        ' clR is cleared once here and then reused for every row, with each row overwriting the
        ' fields it assigns.
        CertificateListRecordClear(clR)
        clR.Form = "0902"
        clR.Formname = "공무원채용신검"

        ' Both layouts are fetched because each row may map to either version below. Attribute
        ' data is fetched only for a version whose form download returned True.
        formver = {"19950102", "20211105"}
        For Each strVer In formver
            If FormDownLoad(clR.Form, strVer) Then
                FormAttrDownLoad(clR.Form, strVer)
            End If
        Next

        gCnt = RdsRec.Rows.Count

        For Each rx As DataRow In RdsRec.Rows
            ' Lets the form repaint the progress bar and handle input during a long run.
            Application.DoEvents()
            RecordCnt += 1

            Bar.Text = "공무원채용신검 ( " & RecordCnt & " / " & gCnt & " ) " & Trim(rx.Item("jl_num") & "") & " " & Trim(rx.Item("jl_chart") & "") & " " &
                            Trim(rx.Item("jl_suname") & "")
            ' The division is floating point: for row 1 of 3 the value 33.33 is converted to the
            ' bar's integer value 33, and the last row gives exactly 100.
            Bar.Value = RecordCnt / gCnt * 100

            clR.Saup = Trim(rx.Item("jl_saup") & "")
            clR.Num = Trim(rx.Item("jl_num") & "")
            clR.Chart = Trim(rx.Item("jl_chart") & "")

            clR.Suname = Trim(rx.Item("jl_suname") & "")
            clR.Balhang = Trim(rx.Item("jl_ymd") & "")

            clR.Jinchal = Trim(rx.Item("jl_jinchal") & "")
            clR.Meonheo = Trim(rx.Item("jl_meonheo") & "")
            clR.Username = Trim(rx.Item("jl_inuser") & "")
            'adopt
            latSql = " SELECT *, " & Decryptsql("ad_jumin", "Jumin") & "  FROM adopt"
            latSql += " INNER JOIN wj ON ad_chart = wj_chart "
            ' The number is escaped before concatenation. Only the first matching row is used, and
            ' a jinlist entry with no adopt row is skipped without a log entry.
            latSql += " WHERE ad_yearnum = '" & MySqlHelper.EscapeString(clR.Num) & "' "

            latRec = My_SELECT(myCon, latSql, WSREC.DBDir)

            If latRec.Rows.Count = 0 Then Continue For
            With latRec.Rows(0)
                ' Only ad_version '20191224' selects the newer layout '20211105'. Every other
                ' value, including an empty one, falls back to '19950102'.
                Select Case Trim(.Item("ad_version") & "")
                    Case "20191224" : clR.Version = "20211105"
                    Case Else : clR.Version = "19950102"
                End Select

                clR.Yuhyung = Trim(.Item("ad_yuhyung") & "")
                ' The jumin column is the one added to the select list by Decryptsql, and it is
                ' passed through DecryptValue with WSREC.Setup237 before use.
                clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(.Item("wj_birthday") & "")
                ' The digits are laid out as 0000-00-00, so an eight-digit value with a month of
                ' 13 fails IsDate and is cleared. An empty value becomes 0000-00-00 and is cleared
                ' too.
                If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then clR.Birth = ""

                ' Age is the first three characters of NaiGaesan's result for today's yyyyMMdd and
                ' clR.Jumin, read by Val, which stops at the first non-numeric character.
                clR.Age = Val(Microsoft.VisualBasic.Left(NaiGaesan(DateTime.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                ' The seventh character decides clR.Sex: 1, 3, 5, 7 or 9 give 남, and anything
                ' else, including an empty or short value, gives 여.
                StrTmp = Mid(clR.Jumin, 7, 1)
                If StrTmp = "1" OrElse StrTmp = "3" OrElse StrTmp = "5" OrElse StrTmp = "7" OrElse StrTmp = "9" Then
                    clR.Sex = "남"
                Else
                    clR.Sex = "여"
                End If

                clR.Tel = Trim(.Item("wj_tel") & "")
                clR.Post = Trim(.Item("wj_post") & "")
                clR.Juso = Trim(.Item("wj_juso") & "")

                clR.DoctorName = Trim(.Item("ad_doctorname") & "")
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                ' The hospital name joins two lookups with a space, so an empty second part leaves
                ' a trailing space.
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = Trim(.Item("ad_daepyo") & "")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")


                ' The clR.Kwamok passed here is used on the next line, where '16' is prefixed to
                ' form the ktMyungSeek key; for example, '01' becomes '1601'.
                Call DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)

                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' Conversion happens only when CertificateListExist returns False for this Saup,
                ' form and number. Otherwise the row is left as it is.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                    Try
                        'Table 추가
                        Call CLDataConv(claR.clAuto)
                        ' The list row is written through CLDataConv before these field rows, all
                        ' keyed by claR.clAuto. The number is shown through Format, so 2023000123
                        ' becomes 2023-000123.
                        Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")       '연번호
                        Call CLADataConv("tx수진자명", clR.Suname, "")       '수진자명
                        Call CLADataConv("lb주민번호", clR.Jumin, "")       '주민번호
                        Call CLADataConv("tx키", Trim(.Item("ad_height") & ""), "")       '키
                        Call CLADataConv("tx체중", Trim(.Item("ad_weight") & ""), "")       '체중
                        Call CLADataConv("tx가슴둘레", Trim(.Item("ad_chest") & ""), "")       '가슴둘레
                        Call CLADataConv("tx최고혈압", Trim(.Item("ad_maxpressure") & ""), "")       '최고혈압
                        Call CLADataConv("tx최저혈압", Trim(.Item("ad_minpressure") & ""), "")       '최저혈압
                        Call CLADataConv("tx교정시력좌", Trim(.Item("ad_leye") & ""), "")       '교정시력
                        Call CLADataConv("tx교정시력우", Trim(.Item("ad_reye") & ""), "")       '교정시력
                        Call CLADataConv("cb공무원색신", Trim(.Item("ad_colorblindresult") & ""), "")        '공무원색신
                        Call CLADataConv("tx청력좌", Trim(.Item("ad_lear") & ""), "")       '청력좌
                        Call CLADataConv("tx청력우", Trim(.Item("ad_rear") & ""), "")       '청력우
                        Call CLADataConv("cb이비인후질환", Trim(.Item("ad_earresult") & ""), "")        '이비인후
                        Call CLADataConv("cb호흡기질환", Trim(.Item("ad_breatheresult") & ""), "")        '호흡기
                        Call CLADataConv("cb소화기질환", Trim(.Item("ad_digestresult") & ""), "")        '소화기
                        Call CLADataConv("cb신경질환", Trim(.Item("ad_nerveresult") & ""), "")        '신경계
                        Call CLADataConv("cb피부질환", Trim(.Item("ad_skinresult") & ""), "")        '피부질환
                        Call CLADataConv("cb안질환", Trim(.Item("ad_eyeresult") & ""), "")        '안질환
                        Call CLADataConv("cb정신질환", Trim(.Item("ad_spiritresult") & ""), "")        '정신질환
                        Call CLADataConv("cb흉부X선검사", Trim(.Item("ad_xrayresult") & ""), "")        '흉부검사
                        Call CLADataConv("ta기타", Trim(.Item("ad_kita") & ""), "")       '기타
                        Call CLADataConv("tx의사성명", clR.DoctorName, "")       '의사성명
                        Call CLADataConv("ta합격불합격사유", Trim(.Item("ad_reason") & ""), "")       '합격불합격사유
                        Call CLADataConv("ta판정보류사유", Trim(.Item("ad_bigo") & ""), "")       '판정보류사유
                        Call CLADataConv("dt발행일", clR.Balhang, "")       '발행일
                        Call CLADataConv("lb병원명칭", clR.HosName, "")       '병원명칭
                        Call CLADataConv("lb병원대표자", clR.Daepyo, "")       '병원대표자
                        ' Signature and seal entries are always written with empty values.
                        Call CLADataConv("txDocSign", "", "")       '의사서명
                        Call CLADataConv("tx병원직인", "", "")       '병원직인

                        ' Layout-specific fields follow. The version mapping above only produces
                        ' these two cases.
                        Select Case clR.Version
                            Case "19950102"
                                Call CLADataConv("tx한자성명", Trim(.Item("ad_hsuname") & ""), "")
                                Call CLADataConv("cb치아", Trim(.Item("ad_toothresult") & ""), "")       '치아
                                Call CLADataConv("cb간질환", Trim(.Item("ad_liverresult") & ""), "")       '간질환
                                Call CLADataConv("cb순환기질환", Trim(.Item("ad_cycleresult") & ""), "")       '순환기
                                Call CLADataConv("cb비뇨기질환", Trim(.Item("ad_binyoresult") & ""), "")       '비뇨기계
                                Call CLADataConv("cb혈청검사", Trim(.Item("ad_bloodresult") & ""), "")       '혈청검사
                                Call CLADataConv("dt검사일1", Trim(.Item("ad_gumymd") & ""), "")       '검사일1
                                ' ad_result 1, 2 or 3 sets exactly one of the co합격여부 entries 000,
                                ' 001 and 002 to 1 and the other two to 0. Any other value writes
                                ' none of them.
                                If Trim(.Item("ad_result") & "") = "1" Then
                                    Call CLADataConv("co합격여부", "1", "000")
                                    Call CLADataConv("co합격여부", "0", "001")
                                    Call CLADataConv("co합격여부", "0", "002")
                                ElseIf Trim(.Item("ad_result") & "") = "2" Then
                                    Call CLADataConv("co합격여부", "0", "000")
                                    Call CLADataConv("co합격여부", "1", "001")
                                    Call CLADataConv("co합격여부", "0", "002")
                                ElseIf Trim(.Item("ad_result") & "") = "3" Then
                                    Call CLADataConv("co합격여부", "0", "000")
                                    Call CLADataConv("co합격여부", "0", "001")
                                    Call CLADataConv("co합격여부", "1", "002")
                                End If

                            Case "20211105"
                                ' The institution, title and number entries for both slots are
                                ' written empty, since adopt supplies no values for them here.
                                Call CLADataConv("tx시험실시기관1", "", "")       '시험실시기관1
                                Call CLADataConv("tx응시직명1", "", "")       '응시직명1
                                Call CLADataConv("tx응시번호1", "", "")       '응시번호1
                                Call CLADataConv("tx시험실시기관2", "", "")       '시험실시기관2
                                Call CLADataConv("tx응시직명2", "", "")       '응시직명2
                                Call CLADataConv("tx응시번호2", "", "")       '응시번호2
                                Call CLADataConv("dt검사일", Trim(.Item("ad_gumymd") & ""), "")       '검사일
                                Call CLADataConv("cb종양질환", Trim(.Item("ad_tumorresult") & ""), "")        '종양질환
                                Call CLADataConv("cb심혈관질환", Trim(.Item("ad_vesselresult") & ""), "")        '심혈관질환
                                Call CLADataConv("cb신장/비뇨기계질환", Trim(.Item("ad_binyoresult") & ""), "")        '신장비뇨기계질환
                                ' ad_cycleresult feeds 내분비질환 here, while the older layout sends it
                                ' to 순환기질환.
                                Call CLADataConv("cb내분비질환", Trim(.Item("ad_cycleresult") & ""), "")        '내분비질환
                                Call CLADataConv("cb혈액질환", Trim(.Item("ad_bloodresult") & ""), "")        '혈액질환
                                Call CLADataConv("cb근골격계질환", Trim(.Item("ad_physicalresult") & ""), "")        '근골격계질환
                                ' This layout has two options: ad_result 1 marks 000 and 3 marks
                                ' 001. A value of 2 or anything else writes no co합격여부 entry.
                                Select Case Trim(.Item("ad_result") & "")
                                    Case "1"
                                        Call CLADataConv("co합격여부", "1", "000")
                                        Call CLADataConv("co합격여부", "0", "001")
                                    Case "3"
                                        Call CLADataConv("co합격여부", "0", "000")
                                        Call CLADataConv("co합격여부", "1", "001")
                                End Select
                                Call CLADataConv("ck교정시력", Trim(.Item("ad_eyerevision") & ""), "")       '교정시력
                                Call CLADataConv("ck교정청력", Trim(.Item("ad_earrevision") & ""), "")       '교정청력

                        End Select
                    Catch ex As Exception
                        ' A failure while writing one row is logged with the form name, chart and
                        ' number, and the loop continues with the next row.
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try

                End If

            End With
        Next

        ' Runs once after all rows, with the same '15' used in the jinlist filter.
        Call JindanListConv("15")


        RdsRec = Nothing
        latRec = Nothing
        Return True

    End Function

#End Region

End Class
