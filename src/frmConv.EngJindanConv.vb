' Converts English diagnosis certificate records into certificate list entries. Header rows come
' from jinlist with category 19, excluding jl_dc '1', optionally limited to a date range, newest
' number first. For each header, one detail row is read from engjindan joined to wj. The resident
' number is decrypted, age and sex are derived, hospital and doctor data are looked up, and dates
' are reformatted to MMddyyyy. The shared clR record then feeds CLDataConv and a series of
' CLADataConv field writes, and JindanListConv("19") runs once after the loop.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevComponents
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Imports cspModCommon.modCommon
Imports elreNor.modConv

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False only when no jinlist rows are found or the engjindan table is absent;
    ''' otherwise True, even if single records were skipped or failed.
    ''' </summary>
    Private Function EngJindanConv() As Boolean
        Dim mySql1 As String = ""
        Dim dt1 As DataTable = Nothing
        Dim Cnt1 As Integer, iNum As Integer = 0
        Dim sSymd As String = "", sEymd As String = ""
        Dim dt2 As DataTable = Nothing
        Dim WRec As String = ""
        Dim WD As Date
        Dim WBaldate As String = ""
        Dim WJrdate As String = ""
        Dim WBirth As String = ""
        Dim WBaldate2 As String = ""
        Dim sTmp As String

        ' Dashes are stripped so the range compares as 8-digit text, e.g. 2021-11-05 becomes
        ' 20211105, which assumes jl_ymd holds the same yyyyMMdd form.
        If chkTerm.CheckState = CheckState.Checked Then
            sSymd = Replace(StartDate.Text, "-", "")
            sEymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            mySql1 = " SELECT * FROM jinlist"
            mySql1 += " WHERE jl_gubun = '19' "        '구분 영문진단서 19
            mySql1 += " AND jl_dc <> '1' "             '적용 전체(1) 제외
            If chkTerm.CheckState = CheckState.Checked Then
                ' BETWEEN includes both the start and the end day.
                mySql1 += " AND jl_ymd between '" & sSymd & "' AND '" & sEymd & "' "
            End If
            mySql1 += " ORDER BY jl_num DESC "

            ' If this throws, the error is logged and dt1 stays Nothing, so the check below
            ' returns False.
            dt1 = My_SELECT(myCon, mySql1, WSREC.DBDir)

        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.EngJindanConv()", mySql1, True)
        End Try

        If dt1 Is Nothing OrElse dt1.Rows.Count = 0 Then
            dt1 = Nothing
            Return False
        End If

        ' The form identity is set once and shared by every record written in the loop.
        CertificateListRecordClear(clR)
        With clR
            .Form = "0102"            '프린트 서식의 폼 이름
            .Version = "20211105"            '서식 버전
            .Formname = "영문진단서"
        End With

        ' Checked before any form download, so a missing table ends the conversion without
        ' touching the form.
        If TableExist(myCon, "", WSREC.DBDir, "engjindan", False) = False Then
            Return False
        End If

        ' Attributes are fetched only when FormDownLoad returns True.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        Cnt1 = dt1.Rows.Count

        Dim r1, r2 As DataRow

        For Each r1 In dt1.Rows
            ' Pumps the message queue so the progress bar repaints during the long loop.
            Application.DoEvents()

            iNum += 1
            Bar.Text = "영문진단서 ( " & iNum & " / " & Cnt1 & " ) " & (Trim(r1("jl_num") & "")) & " " & (Trim(r1("jl_chart") & "")) & " " & (Trim(r1("jl_suname") & ""))
            ' Percent done, e.g. record 3 of 12 gives 25; 1 of 3 gives 33.33, which CLng rounds to
            ' 33.
            Bar.Value = CLng((iNum / Cnt1) * 100)

            clR.Saup = Trim(r1("jl_saup") & "")
            clR.Num = Trim(r1("jl_num") & "")
            clR.Chart = Trim(r1("jl_chart") & "")
            clR.Suname = Trim(r1("jl_suname") & "")
            clR.Balhang = Trim(r1("jl_ymd") & "")
            clR.Jinchal = Trim(r1("jl_jinchal") & "")
            clR.Meonheo = Trim(r1("jl_meonheo") & "")
            clR.Username = Trim(r1("jl_inuser") & "")

            Try
                ' The decrypted expression is read back below as the jumin column, alongside every
                ' engjindan and wj column.
                WRec = " SELECT *, " & Decryptsql("eng_sujumin", "Jumin") & " FROM engjindan"
                WRec += " INNER JOIN wj ON eng_chartnum = wj_chart "
                WRec += " WHERE eng_num = '" & clR.Num & "' "

                dt2 = My_SELECT(myCon, WRec, WSREC.DBDir)

            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.EngJindanConv()", WRec, True)
                ' A failed detail query skips only this record.
                Continue For
            End Try

            ' A header with no matching detail row produces no certificate.
            If dt2.Rows.Count = 0 Then
                Continue For
            End If

            r2 = dt2.Rows(0)

            clR.Yuhyung = Trim(r2("eng_yuhyung") & "")
            ' The value from the SQL-side decryption passes through DecryptValue with the Setup237
            ' setting before use.
            clR.Jumin = DecryptValue(Trim(r2("jumin") & ""), WSREC.Setup237)
            clR.Birth = Trim(r2("wj_birthday") & "")
            ' Val and the mask turn 19800101 into 1980-01-01 for the date test; anything that is
            ' not a valid date leaves Birth empty.
            If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then
                clR.Birth = ""
            End If
            ' Only the first three characters of the NaiGaesan result are kept and converted with
            ' Val, so non-numeric text yields 0.
            clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
            sTmp = Strings.Mid(clR.Jumin, 7, 1)
            ' The seventh resident-number digit decides sex: odd digits give M, and everything
            ' else, including an empty value, gives F.
            If sTmp = "1" OrElse sTmp = "3" OrElse sTmp = "5" OrElse sTmp = "7" OrElse sTmp = "9" Then
                clR.Sex = "M"
            Else
                clR.Sex = "F"
            End If
            clR.Tel = Trim(r2("eng_sutel") & "")
            clR.Post = Trim(r2("eng_supost") & "")
            clR.Juso = Trim(r2("eng_subunji") & "")

            '진단일
            clR.Ymd = Trim(r2("eng_ymd") & "")
            '의사 영문 성명
            clR.DoctorName = Trim(r2("eng_doctorname") & "")

            '병원번호
            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
            clR.SaupNo = HosInfoSeek(clR.Saup, "007") '사업자번호
            clR.HosName = HosInfoSeek(clR.Saup, "047")
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")
            clR.HosPost = HosInfoSeek(clR.Saup, "011")
            clR.HosJuso = HosInfoSeek(clR.Saup, "048")
            clR.HosTel = HosInfoSeek(clR.Saup, "008")
            clR.HosFax = HosInfoSeek(clR.Saup, "009")

            DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
            ' clR.Kwamok, as it stands after DocInfoSeek, is prefixed with 16 for the department
            ' name lookup.
            clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

            ' Cleared per record so a previous record's dates cannot leak into this one.
            WBaldate = ""
            WJrdate = ""
            WBirth = ""
            WBaldate2 = ""
            If Trim(clR.Balhang) <> "" Then
                If Is_Date(clR.Balhang) = True Then
                    ' Reorders the date for the English form, e.g. 20211105 becomes 11052021.
                    WD = Date.ParseExact(clR.Balhang, "yyyyMMdd", System.Globalization.CultureInfo.CurrentCulture)
                    WBaldate = WD.ToString("MMddyyyy")
                Else
                    WBaldate = ""
                End If
            End If
            If Trim(clR.Ymd) <> "" Then
                If Is_Date(clR.Ymd) = True Then
                    WD = Date.ParseExact(clR.Ymd, "yyyyMMdd", System.Globalization.CultureInfo.CurrentCulture)
                    WJrdate = WD.ToString("MMddyyyy")
                Else
                    WJrdate = ""
                End If
            End If
            If clR.Birth <> "" Then
                If Is_Date(clR.Birth) = True Then
                    WD = Date.ParseExact(clR.Birth, "yyyyMMdd", System.Globalization.CultureInfo.CurrentCulture)
                    WBirth = WD.ToString("MMddyyyy")
                Else
                    WBirth = ""
                End If
            End If
            If Trim(r2("eng_balymd") & "") <> "" Then
                ' The untrimmed value is tested but the trimmed value is parsed.
                If Is_Date(r2("eng_balymd") & "") = True Then
                    WD = Date.ParseExact(Trim(r2("eng_balymd") & ""), "yyyyMMdd", System.Globalization.CultureInfo.CurrentCulture)
                    WBaldate2 = WD.ToString("MMddyyyy")
                Else
                    WBaldate2 = ""
                End If
            End If

            ' Field data is written only when CertificateListExist returns False; the Reconv and
            ' Addconv flags and claR.clAuto are handed to that check.
            If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                Try
                    ' The list entry is written first with claR.clAuto, then each form field in
                    ' turn.
                    CLDataConv(claR.clAuto)
                    CLADataConv("dt영문발행일", WBaldate, "")
                    CLADataConv("dt영문진단일", WJrdate, "")
                    CLADataConv("tx받는사람", "", "")
                    CLADataConv("tx수진자명", clR.Suname, "")
                    CLADataConv("dt영문생년월일", WBirth, "")
                    ' The number is padded into the label mask, e.g. 123 becomes 0000-000123.
                    CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                    CLADataConv("lb차트번호", clR.Chart, "")
                    CLADataConv("lb성별", clR.Sex, "")
                    CLADataConv("ttHomeAddress2", "Home Address :", "")
                    CLADataConv("tx우편번호", clR.Post, "")
                    CLADataConv("tx주소AREA", clR.Juso, "")
                    CLADataConv("dt영문발병일", WBaldate2, "")
                    ' eng_check selects one of two options: 0 marks option 000 and clears 001, and
                    ' 1 does the reverse; any other value writes neither.
                    If Trim(r2("eng_check") & "") = "0" Then
                        CLADataConv("co상병", "1", "000")
                        CLADataConv("co상병", "0", "001")
                    ElseIf Trim(r2("eng_check") & "") = "1" Then
                        CLADataConv("co상병", "0", "000")
                        CLADataConv("co상병", "1", "001")
                    End If
                    CLADataConv("ta상병명칭", Trim(r2("eng_byongname") & ""), "")
                    ' Ten codes are joined by CRLF, so empty codes still leave blank lines in the
                    ' area.
                    CLADataConv("ta상병코드", Trim(r2("eng_skcode1") & "") & vbCrLf &
                                    Trim(r2("eng_skcode2") & "") & vbCrLf &
                                    Trim(r2("eng_skcode3") & "") & vbCrLf &
                                    Trim(r2("eng_skcode4") & "") & vbCrLf &
                                    Trim(r2("eng_skcode5") & "") & vbCrLf &
                                    Trim(r2("eng_skcode6") & "") & vbCrLf &
                                    Trim(r2("eng_skcode7") & "") & vbCrLf &
                                    Trim(r2("eng_skcode8") & "") & vbCrLf &
                                    Trim(r2("eng_skcode9") & "") & vbCrLf &
                                    Trim(r2("eng_skcode10") & ""), "")
                    CLADataConv("ta치료소견", Trim(r2("eng_chiryo") & ""), "")
                    ' Same two-option pattern as above, driven by eng_don.
                    If Trim(r2("eng_don") & "") = "0" Then
                        CLADataConv("co치료기간", "1", "000")
                        CLADataConv("co치료기간", "0", "001")
                    ElseIf Trim(r2("eng_don") & "") = "1" Then
                        CLADataConv("co치료기간", "0", "000")
                        CLADataConv("co치료기간", "1", "001")
                    End If
                    CLADataConv("ta치료기간", Trim(r2("eng_duration") & ""), "")
                    CLADataConv("tx의사면허번호", clR.Meonheo, "")
                    CLADataConv("tx의사성명Eng", clR.DoctorName, "")
                    CLADataConv("lb병원명칭", clR.HosName, "")
                    CLADataConv("ta병원주소", clR.HosJuso, "")
                    ' The signature and seal fields are written empty.
                    CLADataConv("txDocSignEng", "", "")
                    CLADataConv("tx병원직인", "", "")
                Catch ex As Exception
                    ' A failed field write is logged with form name, chart and number, and the
                    ' loop moves on.
                    ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                End Try
            End If
        Next

        ' Runs once after all records, with the same category 19 used in the header query.
        Call JindanListConv("19")

        dt1 = Nothing
        dt2 = Nothing

        Return True

    End Function

End Class
