' Converts certificate records from jinlist, filtered by jl_gubun '07' and optionally by a date
' range, into certificate-list entries for form "0302". For each header row it loads one matching
' jnwhakin row joined to wj, fills the shared clR record with patient, hospital and doctor
' details, and writes each form field through CLADataConv. Records already reported by
' CertificateListExist are skipped. After the loop, JindanListConv("07") runs. The function
' returns False when no header rows load or the jnwhakin table is missing, and True otherwise.
Imports cspModCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function JinWhakinConv() As Boolean
        Dim SQL As String = ""
        Dim jlRecord As DataRow
        Dim jlTable As DataTable = Nothing

        Dim SQL02 As String = ""
        Dim JinWhakinTable As DataTable = Nothing

        Dim i As Integer

        Dim iR As Integer = 0

        Dim DayS As String = ""
        Dim DayE As String = ""

        Dim 입원여부 As String = ""
        ' Dashes are stripped so the dates match the dashless jl_ymd values in the BETWEEN filter,
        ' which compares them as strings. With chkTerm unchecked, DayS and DayE stay empty and no
        ' date filter is added.
        If chkTerm.CheckState = CheckState.Checked Then
            DayS = Replace(StartDate.Text, "-", "")
            DayE = Replace(EndDate.Text, "-", "")
        End If

        Try
            SQL = " SELECT * FROM jinlist"
            SQL = SQL & " WHERE jl_gubun = '07' "
            SQL = SQL & " AND jl_dc <> '1' "

            If chkTerm.CheckState = CheckState.Checked Then
                SQL = SQL & " AND jl_ymd between '" & DayS & "' AND '" & DayE & "' "
            End If

            SQL = SQL & " ORDER BY jl_num DESC "

            jlTable = My_SELECT(myCon, SQL, WSREC.DBDir)

        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.JinWhakinConv()", SQL, True)
        End Try

        If jlTable Is Nothing OrElse jlTable.Rows.Count = 0 Then
            jlTable = Nothing
            Return False
        End If

        ' clR is cleared only once, before the loop. Each field therefore keeps the previous
        ' record's value until this iteration overwrites it.
        CertificateListRecordClear(clR)
        clR.Form = "0302"
        clR.Version = "20211105"
        clR.Formname = "진료확인서"


        '테이블 존재 점검.
        If Not TableExist(myCon, "", WSREC.DBDir, "jnwhakin", False) Then
            JinWhakinConv = False
            Exit Function
        End If

        ' The form attributes are downloaded only when FormDownLoad returns True.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        i = jlTable.Rows.Count

        For Each jlRecord In jlTable.Rows

            Application.DoEvents()
            iR = iR + 1
            Bar.Text = "진료확인서 ( " & iR & " / " & i & " ) " & Trim(jlRecord("jl_num") & "") & " " & Trim(jlRecord("jl_chart") & "") & " " & Trim(jlRecord("jl_suname") & "")
            ' CLng rounds the percentage to the nearest even value on a tie. For example, record 1
            ' of 8 gives 12.5, which becomes 12.
            Bar.Value = CLng(iR / i * 100)

            clR.Saup = Trim(jlRecord("jl_saup") & "")
            clR.Num = Trim(jlRecord("jl_num") & "")
            clR.Chart = Trim(jlRecord("jl_chart") & "")
            clR.Suname = Trim(jlRecord("jl_suname") & "")
            clR.Balhang = Trim(jlRecord("jl_ymd") & "")
            clR.Jinchal = Trim(jlRecord("jl_jinchal") & "")
            clR.Meonheo = Trim(jlRecord("jl_meonheo") & "")
            clR.Username = Trim(jlRecord("jl_inuser") & "")

            Try
                ' The decrypted column is requested under the name Jumin, which is read back as
                ' "jumin" below. Only the first matching row is used.
                SQL02 = " SELECT *, " & Decryptsql("jnwhakin_sujumin", "Jumin") & "  FROM jnwhakin"
                SQL02 = SQL02 & " INNER JOIN wj ON jnwhakin_chartnum = wj_chart "
                SQL02 = SQL02 & " WHERE jnwhakin_gubun1 = '0' "
                SQL02 = SQL02 & " AND jnwhakin_num = '" & clR.Num & "' "

                JinWhakinTable = My_SELECT(myCon, SQL02, WSREC.DBDir)

            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.JinWhakinConv()", SQL02, True)
                ' When the detail query fails, the error is logged and this header record is
                ' skipped.
                Continue For
            End Try

            If JinWhakinTable.Rows.Count = 0 Then
                Continue For

            Else

                Dim jnwhakinRecord As DataRow
                jnwhakinRecord = JinWhakinTable.Rows(0)

                clR.Yuhyung = Trim(jnwhakinRecord("jnwhakin_yuhyung") & "")

                clR.Jumin = DecryptValue(Trim(jnwhakinRecord("jumin") & ""), WSREC.Setup237)

                clR.Birth = Trim(jnwhakinRecord("wj_birthday") & "")
                ' For example, "19800115" formats as "1980-01-15" and is kept. A value like
                ' "19801340" fails IsDate and is blanked.
                If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                    clR.Birth = ""
                End If

                ' Val reads only the leading digits of the first three characters of NaiGaesan's
                ' result. Any trailing non-digit text is ignored.
                clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))

                ' An odd seventh character of Jumin gives "남". Any other character, including an
                ' empty or short Jumin, gives "여".
                Select Case Mid(clR.Jumin, 7, 1)
                    Case "1", "3", "5", "7", "9"
                        clR.Sex = "남"
                    Case Else
                        clR.Sex = "여"
                End Select

                clR.Tel = Trim(jnwhakinRecord("jnwhakin_sutel") & "")
                clR.Post = Trim(jnwhakinRecord("jnwhakin_supost") & "")
                clR.Juso = Trim(jnwhakinRecord("jnwhakin_subunji") & "")
                clR.Ymd = Trim(jnwhakinRecord("jnwhakin_ymd") & "")
                clR.DoctorName = Trim(jnwhakinRecord("jnwhakin_doctorname") & "")

                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                ' jnwhakin_gubun "0" selects "하였음" and any other value selects "중임". The choice is
                ' written to cb입원확인여부 at the end of the field list.
                If Trim(jnwhakinRecord("jnwhakin_gubun") & "") = "0" Then
                    입원여부 = "하였음"
                Else
                    입원여부 = "중임"
                End If

                DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' An existing entry for this Saup, Form and Num means nothing is written for this
                ' record.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = True Then

                Else

                    Try

                        CLDataConv(claR.clAuto)

                        CLADataConv("lb차트번호", clR.Chart, "")
                        ' The form pads the number to ten digits and inserts a hyphen. For
                        ' example, 1234567 becomes "0001-234567".
                        CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                        CLADataConv("lb주민번호", clR.Jumin, "")
                        CLADataConv("tx수진자명", clR.Suname, "")
                        CLADataConv("lb성별", clR.Sex, "")
                        CLADataConv("dt생년월일", clR.Birth, "")
                        CLADataConv("tx나이", clR.Age, "")
                        CLADataConv("tt환자의주소2", "환자의 주소", "")
                        CLADataConv("tx우편번호", clR.Post, "")
                        CLADataConv("tx주소AREA", clR.Juso, "")
                        CLADataConv("tx전화번호", clR.Tel, "")

                        ' The two co상병 options are set as a pair, so only one of them carries "1".
                        ' A jnwhakin_check value other than "0" or "1" writes neither option.
                        If Trim(jnwhakinRecord("jnwhakin_check") & "") = "0" Then
                            CLADataConv("co상병", "1", "000")
                            CLADataConv("co상병", "0", "001")
                        ElseIf Trim(jnwhakinRecord("jnwhakin_check") & "") = "1" Then
                            CLADataConv("co상병", "0", "000")
                            CLADataConv("co상병", "1", "001")
                        End If


                        CLADataConv("ta상병명칭", Trim(jnwhakinRecord("jnwhakin_byongname") & ""), "")

                        ' All ten codes are joined with CRLF, so empty codes still leave blank
                        ' lines in the field.
                        CLADataConv("ta상병코드", Trim(jnwhakinRecord("jnwhakin_skcode1") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode2") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode3") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode4") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode5") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode6") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode7") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode8") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode9") & "") & vbCrLf & Trim(jnwhakinRecord("jnwhakin_skcode10") & ""), "")


                        Dim 진단년 As String = ""
                        Dim 진단월 As String = ""
                        Dim 진단일 As String = ""
                        Dim Ymd As String = Trim(jnwhakinRecord("jnwhakin_ymd") & "")

                        ' Only an eight-character value is split, as four, two and two characters.
                        ' Any other length leaves all three parts empty.
                        If Ymd.Length = 8 Then
                            진단년 = Strings.Left(Ymd, 4)
                            진단월 = Mid(Ymd, 5, 2)
                            진단일 = Mid(Ymd, 7, 2)
                        End If

                        CLADataConv("tx진단년", 진단년, "")
                        CLADataConv("tx진단월", 진단월, "")
                        CLADataConv("tx진단일", 진단일, "")

                        CLADataConv("ta치료소견", Trim(jnwhakinRecord("jnwhakin_chiryo") & ""), "")

                        CLADataConv("dt입원일", Trim(jnwhakinRecord("jnwhakin_fromib") & ""), "")

                        CLADataConv("dt퇴원일", Trim(jnwhakinRecord("jnwhakin_toib") & ""), "")

                        CLADataConv("dt통원시작일", Trim(jnwhakinRecord("jnwhakin_fromtong") & ""), "")

                        CLADataConv("dt통원종료일", Trim(jnwhakinRecord("jnwhakin_totong") & ""), "")

                        ' tx통원일수, txDocSign and tx병원직인 are written as empty values.
                        CLADataConv("tx통원일수", "", "")

                        CLADataConv("tx비고", Trim(jnwhakinRecord("jnwhakin_bigo") & ""), "")

                        CLADataConv("dt발행일", clR.Balhang, "")

                        CLADataConv("lb병원명칭", clR.HosName, "")
                        CLADataConv("ta병원주소", clR.HosJuso, "")
                        CLADataConv("lb병원전화번호", clR.HosTel, "")
                        CLADataConv("lb병원팩스번호", clR.HosFax, "")

                        CLADataConv("tx의사면허번호", clR.Meonheo, "")

                        CLADataConv("tx의사성명", clR.DoctorName, "")

                        CLADataConv("txDocSign", "", "")

                        CLADataConv("tx병원직인", "", "")

                        CLADataConv("cb입원확인여부", 입원여부, "")

                    Catch ex As Exception
                        ' A failure while writing fields is logged with the form name, chart and
                        ' number. The loop then continues with the next record.
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try
                End If
            End If
        Next


        JindanListConv("07")


        jlTable = Nothing
        JinWhakinTable = Nothing

        ' True is returned even when every record was skipped or already existed.
        Return True

    End Function

End Class
