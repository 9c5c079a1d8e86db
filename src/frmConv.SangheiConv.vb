' Converts the injury diagnosis certificates stored in the sanghei table into generic
' certificate-list records for form "0103". The process runs in four stages. It first selects the
' matching jinlist rows, optionally limited to a date range. For each row it loads the joined
' sanghei and wj detail, fills the shared clR record with patient, hospital and doctor data, and
' writes each form field through CLADataConv. Rows already present in the certificate list
' according to CertificateListExist are skipped. JindanListConv runs once after the loop.
Imports cspModCommon.modCommon
Imports DevComponents.DotNetBar
Imports MySql.Data.MySqlClient
Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function SangheiConv() As String
        Dim stSql As String = ""
        Dim dt As DataTable = Nothing
        Dim Count As Integer = 0
        Dim symd As String = ""
        Dim eymd As String = ""
        Dim jsSql As String = ""
        Dim jsdt As DataTable = Nothing
        ' The picker text loses its hyphens so it can be compared as a string with jl_ymd. For
        ' example, "2021-11-05" becomes "20211105".
        If chkTerm.CheckState = CheckState.Checked Then
            symd = Replace(StartDate.Text, "-", "")
            eymd = Replace(EndDate.Text, "-", "")
        End If
        Try
            stSql = " SELECT * FROM jinlist"
            stSql = stSql + " WHERE jl_gubun = '03' "
            stSql = stSql + " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                stSql = stSql + " AND jl_ymd between '" + MySqlHelper.EscapeString(symd) + "' AND '" + MySqlHelper.EscapeString(eymd) + "' "
            End If
            ' Rows are processed from the highest jl_num down, so the progress bar walks numbers
            ' in descending order.
            stSql = stSql + " ORDER BY jl_num DESC "
            dt = My_SELECT(myCon, stSql, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.SangheiConv()", stSql, True)
        End Try
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            dt = Nothing
            Return False
        End If
        ' clR is reset once before the loop, not per row. Every field the loop uses is reassigned
        ' for each row.
        CertificateListRecordClear(clR)
        clR.Form = "0103"
        clR.Version = "20211105"
        clR.Formname = "상해진단서"
        ' Without a sanghei table nothing is downloaded or converted, and the function returns
        ' False.
        If TableExist(myCon, "", WSREC.DBDir, "sanghei", False) = False Then
            Return False
        Else
            ' Field attributes are fetched only when the form download itself reports success.
            If FormDownLoad(clR.Form, clR.Version) = True Then
                FormAttrDownLoad(clR.Form, clR.Version)
            End If
            Dim dr As DataRow
            Dim dtCount As Integer = dt.Rows.Count
            For Each dr In dt.Rows
                ' DoEvents lets the label and progress bar repaint during a long loop.
                Application.DoEvents()
                Count += 1
                Bar.Text = ("상해진단서" & " ( ") & Count & (" / ") & dtCount & (" ) ") & Trim(dr("jl_num") & "") & (" ") & Trim(dr("jl_chart") & "") & (" ") & Trim(dr("jl_suname") & "")
                ' The progress is a percentage of rows handled. For example, the 3rd of 12 rows
                ' gives 3 / 12 * 100 = 25.
                Bar.Value = ((Count) /
                             (dtCount) * 100)
                clR.Saup = Trim(dr("jl_saup") & "")
                clR.Num = Trim(dr("jl_num") & "")
                clR.Chart = Trim(dr("jl_chart") & "")
                clR.Suname = Trim(dr("jl_suname") & "")
                clR.Balhang = Trim(dr("jl_ymd") & "")
                clR.Jinchal = Trim(dr("jl_jinchal") & "")
                clR.Meonheo = Trim(dr("jl_meonheo") & "")
                clR.Username = Trim(dr("jl_inuser") & "")
                Try
                    jsSql = " SELECT *, " & Decryptsql("sanghei_sujumin", "Jumin") & " FROM sanghei"
                    jsSql = jsSql + " INNER JOIN wj ON sanghei_chartnum = wj_chart "
                    jsSql = jsSql + " WHERE sanghei_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                    jsdt = My_SELECT(myCon, jsSql, WSREC.DBDir)
                Catch ex As Exception
                    ErrLog("csp제증명Conv", "Frm제증명Conv.SangheiConv()", jsSql, True)
                    ' If the detail query fails, this jinlist row is logged and skipped without
                    ' any certificate being written.
                    Continue For
                End Try
                ' Only the first joined row is used. A jinlist entry with no sanghei/wj match
                ' produces nothing.
                If jsdt.Rows.Count <> 0 Then
                    Dim drs As DataRow
                    drs = jsdt.Rows(0)
                    clR.Yuhyung = Trim(drs("sanghei_yuhyung") & "")
                    clR.Jumin = DecryptValue(Trim(drs("jumin") & ""), WSREC.Setup237)
                    clR.Birth = Trim(drs("wj_birthday") & "")
                    ' Birth must be an eight-digit yyyyMMdd value. For example, "19900101" formats
                    ' to "1990-01-01" and is kept, while anything that does not form a date is
                    ' blanked.
                    If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then clR.Birth = ""
                    ' Age is the first three characters of the NaiGaesan result, computed from
                    ' today and the decrypted Jumin, passed through Val.
                    clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                    ' The seventh character of Jumin decides the sex label. An odd digit such as
                    ' "3" gives "남". Any other value, including an empty string, gives "여".
                    Dim juminup As String = Mid(clR.Jumin, 7, 1)
                    If juminup = "1" Or juminup = "3" Or juminup = "5" Or juminup = "7" Or juminup = "9" Then
                        clR.Sex = "남"
                    Else
                        clR.Sex = "여"
                    End If
                    clR.Tel = Trim(drs("sanghei_sutel") & "")
                    clR.Post = Trim(drs("sanghei_supost") & "")
                    clR.Juso = Trim(drs("sanghei_subunji") & "")
                    clR.Ymd = Trim(drs("sanghei_ymd") & "")
                    clR.DoctorName = Trim(drs("sanghei_doctorname") & "")

                    ' Hospital details are looked up for every row by the row's own clR.Saup, so
                    ' records from different Saup values get their own hospital data.
                    clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                    clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                    clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                    clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                    clR.HosPost = HosInfoSeek(clR.Saup, "011")
                    clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                    clR.HosTel = HosInfoSeek(clR.Saup, "008")
                    clR.HosFax = HosInfoSeek(clR.Saup, "009")
                    ' clR.Kwamok and clR.Jongbl are read after this call, by the subject-name
                    ' lookup and the doctor checkboxes further down.
                    Call DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                    ' The lookup key is "16" followed by Kwamok. For example, Kwamok "01" is
                    ' looked up as "1601".
                    clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)
                    ' Conversion happens only when CertificateListExist returns False for this
                    ' Saup, form and number with the Reconv and Addconv flags. The same
                    ' claR.clAuto value then goes to CLDataConv.
                    If Not CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then
                        Try
                            CLDataConv(claR.clAuto)
                            Call CLADataConv("lb차트번호", clR.Chart, "")
                            Call CLADataConv("tx유형", clR.Yuhyung, "")
                            ' The number is shown as four digits, a hyphen and six digits. For
                            ' example, "2021000123" becomes "2021-000123" and "123" becomes
                            ' "0000-000123".
                            Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                            Call CLADataConv("tx수진자명", clR.Suname, "")
                            Call CLADataConv("lb주민번호", clR.Jumin, "")
                            Call CLADataConv("tt환자의주소2", "환자의 주소", "")
                            Call CLADataConv("tx우편번호", clR.Post, "")
                            Call CLADataConv("tx주소AREA", clR.Juso, "")
                            Call CLADataConv("tx전화번호", clR.Tel, "")
                            ' The two options of co상병 are addressed by the third argument "000"
                            ' and "001", and exactly one is set to "1". A sanghei_check value
                            ' other than "0" or "1" leaves both unwritten.
                            If Trim(drs("sanghei_check") & "") = "0" Then
                                Call CLADataConv("co상병", "1", "000")
                                Call CLADataConv("co상병", "0", "001")
                            ElseIf Trim(drs("sanghei_check") & "") = "1" Then
                                Call CLADataConv("co상병", "0", "000")
                                Call CLADataConv("co상병", "1", "001")
                            End If
                            Call CLADataConv("ta상병명칭", Trim(drs("sanghei_byongname") & ""), "")
                            ' All ten code columns are joined with CRLF, including empty ones. The
                            ' field therefore always holds nine line breaks and keeps each code on
                            ' its own numbered line.
                            Call CLADataConv("ta상병코드", Trim(drs("sanghei_skcode1") & "") + vbCrLf + Trim(drs("sanghei_skcode2") & "") + vbCrLf + Trim(drs("sanghei_skcode3") & "") + vbCrLf + Trim(drs("sanghei_skcode4") & "") + vbCrLf + Trim(drs("sanghei_skcode5") & "") + vbCrLf + Trim(drs("sanghei_skcode6") & "") + vbCrLf + Trim(drs("sanghei_skcode7") & "") + vbCrLf + Trim(drs("sanghei_skcode8") & "") + vbCrLf + Trim(drs("sanghei_skcode9") & "") + vbCrLf + Trim(drs("sanghei_skcode10") & ""), "")
                            Call CLADataConv("dt발병일", Trim(drs("sanghei_sangheiymd") & ""), "")
                            Call CLADataConv("dt진단일", Trim(drs("sanghei_ymd") & ""), "")
                            Call CLADataConv("tx상해의원인", Trim(drs("sanghei_cause") & ""), "")
                            Call CLADataConv("ta상해부위와정도", Trim(drs("sanghei_symptom") & ""), "")
                            Call CLADataConv("tx입원의필요여부", Trim(drs("sanghei_so3") & ""), "")
                            Call CLADataConv("tx외과적수술여부", Trim(drs("sanghei_so2") & ""), "")
                            Call CLADataConv("tx합병증의발생가능여부", Trim(drs("sanghei_chiryo2") & ""), "")
                            Call CLADataConv("tx통상활동의가능여부", Trim(drs("sanghei_so4") & ""), "")
                            Call CLADataConv("tx식사의가능여부", Trim(drs("sanghei_so5") & ""), "")
                            Call CLADataConv("tx상해에대한소견", Trim(drs("sanghei_so1") & ""), "")
                            ' This follows the same two-option pattern as co상병, keyed by the text
                            ' "수상일" or "진단일". Any other value writes neither option.
                            If Trim(drs("sanghei_gigancheck") & "") = "수상일" Then
                                Call CLADataConv("co치료기간", "1", "000")
                                Call CLADataConv("co치료기간", "0", "001")
                            ElseIf Trim(drs("sanghei_gigancheck") & "") = "진단일" Then
                                Call CLADataConv("co치료기간", "0", "000")
                                Call CLADataConv("co치료기간", "1", "001")
                            End If
                            Call CLADataConv("dt치료기간", Trim(drs("sanghei_gigan") & ""), "")
                            Dim gigan As String = Trim(drs("sanghei_gigan") & "")
                            ' The day count is inclusive and starts from whichever date the check
                            ' names. For example, 20210101 to 20210114 gives DateDiff 13, plus 1
                            ' equals 14. If either date is not valid, an empty string is written.
                            ' If the check value is unrecognised, tx치료기간 is not written at all.
                            If Trim(drs("sanghei_gigancheck") & "") = "수상일" Then
                                Dim sangheiymd As String = Trim(drs("sanghei_sangheiymd") & "")
                                If Is_Date(sangheiymd) = True And Is_Date(gigan) = True Then
                                    Call CLADataConv("tx치료기간", DateDiff("d", Format(Val(sangheiymd), "0000-00-00"), Format(Val(gigan), "0000-00-00")) + 1, "")
                                Else
                                    Call CLADataConv("tx치료기간", "", "")
                                End If
                            ElseIf Trim(drs("sanghei_gigancheck") & "") = "진단일" Then
                                Dim ymd As String = Trim(drs("sanghei_ymd") & "")
                                If Is_Date(ymd) = True And Is_Date(gigan) = True Then
                                    Call CLADataConv("tx치료기간", DateDiff("d", Format(Val(drs("sanghei_ymd") & ""), "0000-00-00"), Format(Val(gigan), "0000-00-00")) + 1, "")
                                Else
                                    Call CLADataConv("tx치료기간", "", "")
                                End If
                            End If
                            Call CLADataConv("ta치료소견", Trim(drs("sanghei_chiryo1") & ""), "")
                            Call CLADataConv("dt입원일", Trim(drs("sanghei_ibymd") & ""), "")
                            Call CLADataConv("dt퇴원일", Trim(drs("sanghei_teymd") & ""), "")
                            Call CLADataConv("ta비고", Trim(drs("sanghei_bigo") & ""), "")
                            Call CLADataConv("dt발행일", Trim(drs("sanghei_balhang") & ""), "")
                            Call CLADataConv("lb병원명칭", clR.HosName, "")
                            Call CLADataConv("ta병원주소", clR.HosJuso, "")
                            ' Only one doctor-type checkbox is set, chosen by Jongbl "1", "2" or
                            ' "3". Any other value leaves all three unwritten.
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
                            ' The license number and doctor name come from the sanghei row, not
                            ' from the jinlist values held in clR.
                            Call CLADataConv("tx의사면허번호", Trim(drs("sanghei_meonheo") & ""), "")
                            Call CLADataConv("tx의사성명", Trim(drs("sanghei_doctorname") & ""), "")
                            ' The signature and hospital-seal fields are always written empty.
                            Call CLADataConv("txDocSign", "", "")
                            Call CLADataConv("tx병원직인", "", "")
                        Catch ex As Exception
                            ' The log entry joins form name, chart and number so the failing
                            ' record can be found. The loop then continues with the next row.
                            ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                        End Try
                    End If
                End If
            Next
            ' This runs only after at least one row was selected and the loop has finished. It is
            ' passed the same "03" code used to filter jl_gubun above.
            JindanListConv("03")
            dt = Nothing
            jsdt = Nothing
            Return True
        End If
    End Function

End Class
