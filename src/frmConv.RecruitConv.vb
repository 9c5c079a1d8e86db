' Converts every active general hiring exam in jinlist, optionally limited to the date range on
' the form, into the 0903 certificate form. RecruitConv reads the list through ClinicRows and
' prepares the form once. For each entry it loads the matching adopt row joined with wj, fills the
' shared clR record, and writes the certificate through CLDataConv and CLADataConv only when
' CertificateListExist reports none. JindanListConv runs once at the end. The function relies on
' form state such as myCon, chkTerm, Bar, clR and claR.
Imports MySql.Data.MySqlClient
Imports cspModCommon.modCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "일반 채용신체검사서"

    ''' <summary>
    ''' Converts each general hiring exam (일반채용신검, jinlist gubun 16) into the 0903 certificate
    ''' form. The exam rows are adopt rows, joined by ad_yearnum as in AdoptConv; only the fields
    ''' that AdoptConv writes for every version are carried over. Returns False when the list is
    ''' empty or the adopt table is absent, and True otherwise.
    ''' </summary>
    Private Function RecruitConv() As Boolean
        ' The SQL strings are declared outside the Try blocks so the Catch can pass the text of
        ' the failing query to ErrLog.
        Dim strSql As String = ""
        Dim RdsRec As DataTable = Nothing
        Dim latSql As String = ""
        Dim latRec As DataTable = Nothing

        Dim gCnt As Integer
        Dim RecordCnt As Integer = 0
        Dim StrTmp As String = ""

        Dim symd As String = ""
        Dim eymd As String = ""

        ' When the term box is unchecked, symd and eymd stay empty; they are still bound below,
        ' but the query then has no @p0 or @p1 to use them.
        If chkTerm.CheckState = CheckState.Checked Then
            symd = Replace(StartDate.Text, "-", "")
            eymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            strSql = " SELECT * FROM jinlist"
            strSql += " WHERE jl_gubun = '16' "
            strSql += " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                strSql += " AND jl_ymd between @p0 AND @p1 "
            End If
            strSql += " ORDER BY jl_num DESC "

            ' ClinicRows binds the values by position, symd to @p0 and eymd to @p1. If it throws,
            ' RdsRec stays Nothing, and the check below treats that the same as an empty list.
            RdsRec = ClinicRows(strSql, symd, eymd)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.RecruitConv()", strSql, True)
        End Try

        If RdsRec Is Nothing OrElse RdsRec.Rows.Count = 0 Then
            RdsRec = Nothing
            Return False
        End If

        ' The table check comes before clR is cleared and the form is downloaded, so a missing
        ' adopt table returns False without any form setup.
        If TableExist(myCon, "", WSREC.DBDir, "adopt", False) = False Then Return False

        ' clR is cleared once, not per row, so any field the loop does not assign keeps its value
        ' from the previous row.
        CertificateListRecordClear(clR)
        clR.Form = "0903"
        clR.Version = "20211105"
        clR.Formname = "일반채용신검"

        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        gCnt = RdsRec.Rows.Count

        For Each rx As DataRow In RdsRec.Rows
            Application.DoEvents()
            RecordCnt += 1

            Bar.Text = "일반채용신검 ( " & RecordCnt & " / " & gCnt & " ) " & Trim(rx.Item("jl_num") & "") & " " & Trim(rx.Item("jl_chart") & "") & " " &
                            Trim(rx.Item("jl_suname") & "")
            ' The Double result is rounded to an Integer: row 3 of 8 gives 37.5, which becomes 38,
            ' and the last row gives 100.
            Bar.Value = RecordCnt / gCnt * 100

            clR.Saup = Trim(rx.Item("jl_saup") & "")
            ' Num is the key for both the adopt lookup and the existing-certificate check.
            clR.Num = Trim(rx.Item("jl_num") & "")
            clR.Chart = Trim(rx.Item("jl_chart") & "")
            clR.Suname = Trim(rx.Item("jl_suname") & "")
            clR.Balhang = Trim(rx.Item("jl_ymd") & "")
            clR.Jinchal = Trim(rx.Item("jl_jinchal") & "")
            clR.Meonheo = Trim(rx.Item("jl_meonheo") & "")
            clR.Username = Trim(rx.Item("jl_inuser") & "")

            Try
                latSql = " SELECT *, " & Decryptsql("ad_jumin", "Jumin") & "  FROM adopt"
                latSql += " INNER JOIN wj ON ad_chart = wj_chart "
                latSql += " WHERE ad_yearnum = @p0 "

                ' clR.Num is bound to @p0 and matched against ad_yearnum. A failed query is logged
                ' and only this entry is skipped.
                latRec = ClinicRows(latSql, clR.Num)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.RecruitConv()", latSql, True)
                Continue For
            End Try

            ' Records with no adopt row are skipped. Only the first matching row is used.
            If latRec.Rows.Count = 0 Then Continue For
            With latRec.Rows(0)
                clR.Yuhyung = Trim(.Item("ad_yuhyung") & "")
                ' "jumin" is the alias given to Decryptsql. DataRow lookup falls back to a
                ' case-insensitive match, so "Jumin" is found.
                clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(.Item("wj_birthday") & "")
                ' A value such as 19850312 formats as 1985-03-12 and is kept. A blank birthday
                ' becomes 0, formats as 0000-00-00, fails IsDate and is cleared.
                If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then clR.Birth = ""

                ' Val keeps only the leading number of the first three characters of the NaiGaesan
                ' result.
                clR.Age = Val(Strings.Left(NaiGaesan(DateTime.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                StrTmp = Mid(clR.Jumin, 7, 1)
                ' An odd seventh character gives 남; anything else gives 여.
                If StrTmp = "1" OrElse StrTmp = "3" OrElse StrTmp = "5" OrElse StrTmp = "7" OrElse StrTmp = "9" Then
                    clR.Sex = "남"
                Else
                    clR.Sex = "여"
                End If

                ' The contact fields come from the wj patient row.
                clR.Tel = Trim(.Item("wj_tel") & "")
                clR.Post = Trim(.Item("wj_post") & "")
                clR.Juso = Trim(.Item("wj_juso") & "")

                clR.DoctorName = Trim(.Item("ad_doctorname") & "")
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                ' The representative is taken from the adopt row rather than from HosInfoSeek.
                clR.Daepyo = Trim(.Item("ad_daepyo") & "")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                Call DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' An entry that is already listed writes nothing, but it still advances the
                ' counter and the progress bar.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                    Try
                        ' The list record is written before any of its field values.
                        Call CLDataConv(claR.clAuto)
                        Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")       '연번호
                        Call CLADataConv("tx수진자명", clR.Suname, "")       '수진자명
                        Call CLADataConv("lb주민번호", clR.Jumin, "")       '주민번호
                        Call CLADataConv("tx키", Trim(.Item("ad_height") & ""), "")       '키
                        Call CLADataConv("tx체중", Trim(.Item("ad_weight") & ""), "")       '체중
                        Call CLADataConv("tx최고혈압", Trim(.Item("ad_maxpressure") & ""), "")       '최고혈압
                        Call CLADataConv("tx최저혈압", Trim(.Item("ad_minpressure") & ""), "")       '최저혈압
                        Call CLADataConv("tx교정시력좌", Trim(.Item("ad_leye") & ""), "")       '교정시력
                        Call CLADataConv("tx교정시력우", Trim(.Item("ad_reye") & ""), "")       '교정시력
                        Call CLADataConv("tx청력좌", Trim(.Item("ad_lear") & ""), "")       '청력좌
                        Call CLADataConv("tx청력우", Trim(.Item("ad_rear") & ""), "")       '청력우
                        Call CLADataConv("cb흉부X선검사", Trim(.Item("ad_xrayresult") & ""), "")        '흉부검사
                        Call CLADataConv("ta기타", Trim(.Item("ad_kita") & ""), "")       '기타
                        Call CLADataConv("tx의사성명", clR.DoctorName, "")       '의사성명
                        Call CLADataConv("dt발행일", clR.Balhang, "")       '발행일
                        Call CLADataConv("lb병원명칭", clR.HosName, "")       '병원명칭
                        Call CLADataConv("lb병원대표자", clR.Daepyo, "")       '병원대표자
                        ' The signature and seal fields are written empty.
                        Call CLADataConv("txDocSign", "", "")       '의사서명
                        Call CLADataConv("tx병원직인", "", "")       '병원직인
                    Catch ex As Exception
                        ' A write error is logged with the form name, chart and number run
                        ' together, and the loop moves on to the next entry.
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try
                End If
            End With
        Next

        ' Runs once after every record, with the same '16' used in the jl_gubun filter.
        Call JindanListConv("16")

        ' True is returned once the list was non-empty, even if every entry was skipped.
        RdsRec = Nothing
        latRec = Nothing
        Return True

    End Function

#End Region

End Class
