Imports cspModCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm


    ''' <summary>
    ''' Converts rapid antigen records (jinlist code '31') into certificates for form 0928. It
    ''' returns False when no record matches or covidcertificate is missing, and True otherwise.
    ''' </summary>
    Private Function Covid19sinsokConv() As Boolean
        Dim sSql As String = ""
        Dim Dt As DataTable = Nothing
        Dim sSelect As String = ""
        Dim Dt1 As DataTable = Nothing
        Dim DtCnt As Integer
        Dim TmpCount As Integer = 0
        Dim sSymd As String = ""
        Dim sEymd As String = ""

        ' The range applies only when chkTerm is checked. Hyphens are removed, so "2022-08-09"
        ' becomes "20220809" and is compared as text against jl_ymd.
        If chkTerm.CheckState = CheckState.Checked Then
            sSymd = Replace(StartDate.Text, "-", "")
            sEymd = Replace(EndDate.Text, "-", "")
        End If
        Try
            sSql = " SELECT * FROM jinlist"
            ' The same '31' code is reused for the cc_type filter and for the final JindanListConv
            ' call.
            sSql = sSql + " WHERE jl_gubun = '31' "
            sSql = sSql + " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                sSql = sSql + " AND jl_ymd between '" & sSymd & "' AND '" & sEymd & "' "
            End If
            sSql = sSql + " ORDER BY jl_num DESC "
            Dt = modCommon.My_SELECT(modCommon.myCon, sSql, WSREC.DBDir)
        Catch ex As Exception
            ' A failed query is logged and Dt stays Nothing, which the check below turns into
            ' False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.Covid19sinsokConv()", sSql, True)
        End Try
        If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then
            Dt = Nothing
            Return False
        Else
            ' The table check runs only after jinlist has rows, so an empty result returns False
            ' without touching covidcertificate.
            If Not TableExist(myCon, "", WSREC.DBDir, "covidcertificate", False) Then
                Return False
            End If

            ' clR is form-level state that CLADataConv reads to find attribute positions. The form
            ' code and version must therefore be set before the loop begins.
            CertificateListRecordClear(clR)
            With clR
                .Form = "0928"
                .Version = "20220809"
                .Formname = "신속항원검사 확인서"
            End With

            ' Attribute definitions are downloaded only when FormDownLoad returns True.
            If FormDownLoad(clR.Form, clR.Version) Then
                FormAttrDownLoad(clR.Form, clR.Version)
            End If

            DtCnt = Dt.Rows.Count
            For Each Row As DataRow In Dt.Rows
                ' DoEvents lets the form repaint the bar during the long loop.
                Application.DoEvents()
                TmpCount += 1
                Bar.Text = "신속항원검사 확인서" + " ( " + CStr(TmpCount) + " / " + CStr(DtCnt) + " ) " + Trim(Row.Item("jl_num") & "") + " " + Trim(Row.Item("jl_chart") & "") + " " + Trim(Row.Item("jl_suname") & "")
                ' DtCnt is at least 1 here. CInt rounds halves to even, so row 1 of 8 gives 12.5
                ' and shows 12, while row 3 of 8 gives 37.5 and shows 38.
                Bar.Value = CInt(TmpCount / DtCnt * 100)

                ' These clR fields are overwritten for every row, and the per-patient fields below
                ' are set only once a matching covid record exists.
                clR.Saup = Trim(Row.Item("jl_saup") & "")
                clR.Num = Trim(Row.Item("jl_num") & "")
                clR.Chart = Trim(Row.Item("jl_chart") & "")
                clR.Suname = Trim(Row.Item("jl_suname") & "")
                clR.Balhang = Trim(Row.Item("jl_ymd") & "")
                clR.Jinchal = Trim(Row.Item("jl_jinchal") & "")
                clR.Meonheo = Trim(Row.Item("jl_meonheo") & "")
                clR.Username = Trim(Row.Item("jl_inuser") & "")

                ' Joins the covid record to wj by chart number and adds the decrypted wj_jumin as
                ' the column Jumin. The cc_type filter keeps only rapid antigen records for this
                ' number.
                sSelect = " SELECT *, " & Decryptsql("wj_jumin", "Jumin") & "  FROM covidcertificate"
                sSelect = sSelect + " INNER JOIN wj ON cc_chart = wj_chart "
                sSelect = sSelect + " WHERE cc_num = '" & clR.Num & "' AND cc_type = '31' "
                Dt1 = modCommon.My_SELECT(myCon, sSelect, WSREC.DBDir)
                ' A number with no covid record is skipped without logging, but the progress bar
                ' still counts it.
                If Dt1.Rows.Count = 0 Then Continue For

                With Dt1.Rows(0)
                    clR.Yuhyung = Trim(.Item("cc_yuhyung") & "")
                    clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                    clR.Birth = Trim(.Item("wj_birthday") & "")
                    ' "19800101" becomes "1980-01-01" and is kept. A hyphenated value stops Val at
                    ' the first hyphen: "1980-01-01" gives 1980, which formats as "0000-19-80", so
                    ' Birth is cleared.
                    If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                        clR.Birth = ""
                    End If
                    ' Sex comes from cc_sex, not from Jumin. Any value other than M or F leaves it
                    ' blank.
                    Select Case Trim(.Item("cc_sex") & "")
                        Case "M"
                            clR.Sex = "남"
                        Case "F"
                            clR.Sex = "여"
                        Case Else
                            clR.Sex = ""
                    End Select
                    clR.Tel = Trim(.Item("wj_tel") & "")
                    clR.Post = Trim(.Item("wj_post") & "")
                    clR.Juso = Trim(.Item("wj_juso") & "")
                    clR.DoctorName = Trim(.Item("cc_doctorname") & "")

                    clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                    clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                    ' The hospital name joins items 003 and 004 with a space, looked up for this
                    ' row's Saup.
                    clR.HosName = HosInfoSeek(clR.Saup, "003") + " " + HosInfoSeek(clR.Saup, "004")
                    clR.HosPost = HosInfoSeek(clR.Saup, "011")
                    clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                    clR.HosTel = HosInfoSeek(clR.Saup, "008")
                    clR.HosFax = HosInfoSeek(clR.Saup, "009")

                    DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                    ' The subject name is looked up from "16" plus the Kwamok value left after the
                    ' DocInfoSeek call.
                    clR.KwamokName = ktMyungSeek("16" + clR.Kwamok)

                    ' Attributes are written only when CertificateListExist returns False.
                    ' claR.clAuto is passed to it and then to CLDataConv, and every CLADataConv
                    ' row below is keyed on that value.
                    If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                        Try
                            CLDataConv(claR.clAuto)
                            ' A number such as "123" is written as "0000-000123".
                            CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                            CLADataConv("tx수진자명", clR.Suname, "")
                            CLADataConv("lb성별", clR.Sex, "")
                            CLADataConv("dt생년월일", clR.Birth, "")
                            ' The test date comes from the covid record, while the issue date is
                            ' jl_ymd from jinlist.
                            CLADataConv("dt검사일", Trim(.Item("cc_testymd") & ""), "")
                            CLADataConv("dt발행일", clR.Balhang, "")
                            CLADataConv("lb병원전화번호", clR.HosTel, "")
                            CLADataConv("ta병원주소", clR.HosJuso, "")
                            CLADataConv("tx의사성명", clR.DoctorName, "")
                            CLADataConv("tx의사면허번호", clR.Meonheo, "")
                            ' Empty values still create rows whenever the form defines the
                            ' attribute.
                            CLADataConv("txDocSign", "", "")
                            CLADataConv("lb병원요양기호", clR.Yoyangkiho, "")
                            CLADataConv("lb병원명칭", clR.HosName, "")
                            CLADataConv("dt등록일시", Trim(.Item("cc_resultdate") & ""), "")
                            CLADataConv("cb검체종류", Trim(.Item("cc_testsample") & ""), "")
                            CLADataConv("cb검사결과", Trim(.Item("cc_testresult") & ""), "")
                            CLADataConv("cb검사방법", Trim(.Item("cc_testtype") & ""), "")
                            CLADataConv("tx신속항원검사문구", "  ※ 유 효 기 간 : 검사 결과 음성 확인부터 24시간이 경과한 날의 자정까지", "")

                            CLADataConv("tx병원직인", "", "")

                        Catch ex As Exception
                            ' CLADataConv logs its own failures, so this handler covers the rest
                            ' of the block. Attributes already written stay in place.
                            ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname + clR.Chart + clR.Num, True)
                            Continue For
                        End Try
                    End If
                End With
            Next
            ' This runs once after all rows, with the jinlist code used above.
            Call JindanListConv("31")

            Dt = Nothing
            Dt1 = Nothing

            ' True is returned even when every row was skipped.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Follows the same flow as Covid19sinsokConv for PCR records. It uses jinlist and cc_type code
    ''' '33' and form 0932 version 20220808, and differs in the test-method attribute code and the
    ''' notice text.
    ''' </summary>
    Private Function Covid19PCRConv() As Boolean
        Dim sSql As String = ""
        Dim Dt As DataTable = Nothing
        Dim sSelect As String = ""
        Dim Dt1 As DataTable = Nothing
        Dim DtCnt As Integer
        Dim TmpCount As Integer = 0
        Dim sSymd As String = ""
        Dim sEymd As String = ""

        If chkTerm.CheckState = CheckState.Checked Then
            sSymd = Replace(StartDate.Text, "-", "")
            sEymd = Replace(EndDate.Text, "-", "")
        End If
        Try
            sSql = " SELECT * FROM jinlist"
            sSql = sSql + " WHERE jl_gubun = '33' "
            sSql = sSql + " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                ' The date strings have their hyphens removed and are compared as text against
                ' jl_ymd.
                sSql = sSql + " AND jl_ymd between '" & sSymd & "' AND '" & sEymd & "' "
            End If
            sSql = sSql + " ORDER BY jl_num DESC "
            Dt = modCommon.My_SELECT(modCommon.myCon, sSql, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.Covid19PCRConv()", sSql, True)
        End Try
        If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then
            Dt = Nothing
            Return False
        Else
            ' The table check runs only after jinlist returned rows.
            If Not TableExist(myCon, "", WSREC.DBDir, "covidcertificate", False) Then
                Return False
            End If

            CertificateListRecordClear(clR)
            With clR
                ' The form code and version must be set before the loop, because CLADataConv looks
                ' up every attribute by them.
                .Form = "0932"
                .Version = "20220808"
                .Formname = "PCR검사확인서"
            End With

            If FormDownLoad(clR.Form, clR.Version) Then
                FormAttrDownLoad(clR.Form, clR.Version)
            End If

            DtCnt = Dt.Rows.Count
            For Each Row As DataRow In Dt.Rows
                Application.DoEvents()
                TmpCount += 1
                Bar.Text = "PCR검사확인서" + " ( " + CStr(TmpCount) + " / " + CStr(DtCnt) + " ) " + Trim(Row.Item("jl_num") & "") + " " + Trim(Row.Item("jl_chart") & "") + " " + Trim(Row.Item("jl_suname") & "")
                ' For example, row 1 of 8 gives 12.5, which CInt rounds to 12.
                Bar.Value = CInt(TmpCount / DtCnt * 100)

                clR.Saup = Trim(Row.Item("jl_saup") & "")
                clR.Num = Trim(Row.Item("jl_num") & "")
                clR.Chart = Trim(Row.Item("jl_chart") & "")
                clR.Suname = Trim(Row.Item("jl_suname") & "")
                clR.Balhang = Trim(Row.Item("jl_ymd") & "")
                clR.Jinchal = Trim(Row.Item("jl_jinchal") & "")
                clR.Meonheo = Trim(Row.Item("jl_meonheo") & "")
                clR.Username = Trim(Row.Item("jl_inuser") & "")

                sSelect = " SELECT *, " & Decryptsql("wj_jumin", "Jumin") & "  FROM covidcertificate"
                sSelect = sSelect + " INNER JOIN wj ON cc_chart = wj_chart "
                ' cc_type '33' keeps only PCR records for this number.
                sSelect = sSelect + " WHERE cc_num = '" & clR.Num & "' AND cc_type = '33' "
                Dt1 = modCommon.My_SELECT(myCon, sSelect, WSREC.DBDir)
                ' A number without a covid record is skipped but still counted in the progress.
                If Dt1.Rows.Count = 0 Then Continue For

                With Dt1.Rows(0)
                    clR.Yuhyung = Trim(.Item("cc_yuhyung") & "")
                    clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                    clR.Birth = Trim(.Item("wj_birthday") & "")
                    ' A hyphenated birthday such as "1980-01-01" gives Val 1980, formats as
                    ' "0000-19-80", fails IsDate and is cleared.
                    If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                        clR.Birth = ""
                    End If
                    ' Any cc_sex other than M or F leaves Sex blank.
                    Select Case Trim(.Item("cc_sex") & "")
                        Case "M"
                            clR.Sex = "남"
                        Case "F"
                            clR.Sex = "여"
                        Case Else
                            clR.Sex = ""
                    End Select
                    clR.Tel = Trim(.Item("wj_tel") & "")
                    clR.Post = Trim(.Item("wj_post") & "")
                    clR.Juso = Trim(.Item("wj_juso") & "")
                    clR.DoctorName = Trim(.Item("cc_doctorname") & "")

                    clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                    clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                    clR.HosName = HosInfoSeek(clR.Saup, "003") + " " + HosInfoSeek(clR.Saup, "004")
                    clR.HosPost = HosInfoSeek(clR.Saup, "011")
                    clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                    clR.HosTel = HosInfoSeek(clR.Saup, "008")
                    clR.HosFax = HosInfoSeek(clR.Saup, "009")

                    DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                    clR.KwamokName = ktMyungSeek("16" + clR.Kwamok)

                    ' claR.clAuto links the CLDataConv call and every attribute row below to one
                    ' certificate.
                    If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                        Try
                            CLDataConv(claR.clAuto)
                            CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                            CLADataConv("tx수진자명", clR.Suname, "")
                            CLADataConv("lb성별", clR.Sex, "")
                            CLADataConv("dt생년월일", clR.Birth, "")
                            CLADataConv("dt검사일", Trim(.Item("cc_testymd") & ""), "")
                            CLADataConv("dt발행일", clR.Balhang, "")
                            CLADataConv("lb병원전화번호", clR.HosTel, "")
                            CLADataConv("ta병원주소", clR.HosJuso, "")
                            CLADataConv("tx의사성명", clR.DoctorName, "")
                            CLADataConv("tx의사면허번호", clR.Meonheo, "")
                            CLADataConv("txDocSign", "", "")
                            CLADataConv("lb병원요양기호", clR.Yoyangkiho, "")
                            CLADataConv("lb병원명칭", clR.HosName, "")
                            CLADataConv("dt등록일시", Trim(.Item("cc_resultdate") & ""), "")
                            CLADataConv("cb검체종류", Trim(.Item("cc_testsample") & ""), "")
                            CLADataConv("cb검사결과", Trim(.Item("cc_testresult") & ""), "")
                            ' The PCR form uses its own attribute codes here. A code the form
                            ' version lacks is skipped by CLADataConv without an error.
                            CLADataConv("cbpcr검사방법", Trim(.Item("cc_testtype") & ""), "")
                            ' This fixed notice is written as given into the form's notice field.
                            CLADataConv("txpcr검사확인서문구", "  ※ 유 효 기 간 : 검사 결과 등록일시로부터 48시간이 경과한 날의 자정까지", "")

                            CLADataConv("tx병원직인", "", "")

                        Catch ex As Exception
                            ' Attributes written before the failure stay, and the loop continues
                            ' with the next row.
                            ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname + clR.Chart + clR.Num, True)
                            Continue For
                        End Try
                    End If
                End With
            Next
            ' This runs once after all rows, with the same '33' code.
            Call JindanListConv("33")

            Dt = Nothing
            Dt1 = Nothing

            ' True is returned even when every row was skipped.
            Return True
        End If
    End Function
End Class
