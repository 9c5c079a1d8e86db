' Converts referral-letter records into certificate-list entries. It first selects the matching
' jinlist rows, newest number first, optionally limited to a date range. For each row it loads the
' detail from request joined with wj and fills the shared clR record with patient, hospital and
' doctor data. If CertificateListExist reports no entry, it writes a header through CLDataConv and
' one value per form field through CLADataConv. JindanListConv("09") runs after the loop. The
' function returns False when no rows are found or the request table is absent.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports MySql.Data.MySqlClient

Imports System.ComponentModel
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports cspModels
Imports cspModCommon


Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    '제증명 의뢰서 변환
    Private Function RequestConv() As Boolean
        Dim qry As String = ""
        Dim dt As DataTable = Nothing

        Dim qry0 As String = ""
        Dim dt0 As DataTable = Nothing

        Dim k As Integer = 0
        Dim Sex As String = ""
        Dim symd As String = ""
        Dim eymd As String = ""

        '' 체크일경우 조회구간 설정
        If chkTerm.CheckState = CheckState.Checked Then
            ' The picker text has its dashes removed so that it compares as a digit-only string
            ' against jl_ymd. symd and eymd stay empty unless the term box is checked.
            symd = Replace(StartDate.Text, "-", "")
            eymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            '' 본원 
            qry = " SELECT * FROM jinlist"
            qry = qry & " WHERE jl_gubun = '09' " '* 의뢰서
            qry = qry & " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                ' Single quotes are doubled before being placed inside SQL literals, so a quote in
                ' the value cannot end the string early.
                qry = qry & " AND jl_ymd between '" + Replace(symd, "'", "''") + "' AND '" + Replace(eymd, "'", "''") + "' "
            End If
            qry = qry & " ORDER BY jl_num DESC "
            dt = modCommon.My_SELECT(modCommon.myCon, qry, WSREC.DBDir)
        Catch ex As Exception
            ' After a query failure the error is logged and dt stays Nothing, so the check below
            ' makes the function return False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.RequestConv()", qry, True)
        End Try

        '' 자료유무 체크
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            dt = Nothing
            Return False
        End If


        '' 변환정보
        CertificateListRecordClear(clR)
        clR.Form = "0501"
        clR.Version = "20211105"
        clR.Formname = "진료의뢰서"

        ' clR is already filled at this point, but nothing is converted unless the request table
        ' exists in the database.
        If modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "request", False) = False Then
            Return False
        End If

        ' Attribute definitions are downloaded only when FormDownLoad reports success for the same
        ' form and version.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        Dim cgRows As Integer = dt.Rows.Count
        For Each Row As DataRow In dt.Rows
            ' DoEvents lets the progress bar and label repaint during the loop.
            Application.DoEvents()

            k += 1

            Bar.Text = "진료의뢰서 " + "( " + k.ToString + " / " + cgRows.ToString + " ) " + Trim(Row.Item("jl_num") & "") + " " + Trim(Row.Item("jl_chart") & "") + Trim(Row.Item("jl_suname") & "")
            ' Gives a percentage of rows processed, for example row 3 of 12 gives 25.
            Bar.Value = CLng((k / cgRows) * 100)

            clR.Saup = Trim(Row.Item("jl_saup") & "")
            clR.Num = Trim(Row.Item("jl_num") & "")
            clR.Chart = Trim(Row.Item("jl_chart") & "")
            clR.Suname = Trim(Row.Item("jl_suname") & "")
            clR.Balhang = Trim(Row.Item("jl_ymd") & "")
            clR.Jinchal = Trim(Row.Item("jl_jinchal") & "")
            clR.Meonheo = Trim(Row.Item("jl_meonheo") & "")
            clR.Username = Trim(Row.Item("jl_inuser") & "")

            ' Selects every column plus the decrypted resident number, aliased Jumin, which is
            ' read back below as .Item("jumin").
            qry0 = " SELECT *, " + modCommon.Decryptsql("request_sujumin", "Jumin") + "  FROM request"
            qry0 = qry0 & " INNER JOIN wj ON request_chartnum = wj_chart "
            qry0 = qry0 & " WHERE request_num = '" + Replace(clR.Num, "'", "''") + "' "
            Try
                dt0 = modCommon.My_SELECT(modCommon.myCon, qry0, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.RequestConv()", qry0, True)
                ' If the detail query fails, only this row is skipped and the loop goes on.
                Continue For
            End Try

            ' A row with no matching request record is skipped without logging.
            If dt0.Rows.Count = 0 Then
            Else
                With dt0.Rows(0)

                    clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                    clR.Birth = Trim(.Item("wj_birthday") & "")
                    ' The birthday is turned into a number and masked. For example, 19801301
                    ' becomes 1980-13-01, which IsDate rejects, so the birth field is cleared.
                    If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                        clR.Birth = ""
                    End If
                    ' Val reads only the leading number in the first three characters of the
                    ' NaiGaesan result and drops any text that follows it.
                    clR.Age = Val(Strings.Left(modCommon.NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))

                    ' The seventh character of the resident number decides sex. Odd digits give 남;
                    ' anything else gives 여, including an empty value when the number is shorter
                    ' than seven characters.
                    Sex = Mid(clR.Jumin, 7, 1)
                    If Sex = "1" Or Sex = "3" Or Sex = "5" Or Sex = "7" Or Sex = "9" Then
                        clR.Sex = "남"
                    Else
                        clR.Sex = "여"
                    End If


                    clR.Tel = Trim(.Item("request_sutel") & "")
                    clR.Post = Trim(.Item("request_supost") & "")
                    clR.Juso = Trim(.Item("request_subunji") & "")


                    clR.DoctorName = Trim(.Item("request_doctorname") & "")

                    clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                    clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                    clR.HosName = HosInfoSeek(clR.Saup, "003") + " " + HosInfoSeek(clR.Saup, "004")
                    clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                    clR.HosPost = HosInfoSeek(clR.Saup, "011")
                    clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                    clR.HosTel = HosInfoSeek(clR.Saup, "008")
                    clR.HosFax = HosInfoSeek(clR.Saup, "009")
                    ' DocInfoSeek receives Kwamok, License and Jongbl, and Kwamok is read on the
                    ' next line to look up the department name.
                    DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)

                    clR.KwamokName = ktMyungSeek("16" + clR.Kwamok)


                    '' 등록
                    If CertificateListExist(clR.Saup,
                                             clR.Form,
                                             clR.Num,
                                             Me.Reconv,
                                             claR.clAuto,
                                             Me.Addconv
                                             ) = False Then

                        Try
                            ' Writes the list header before any field values, using the
                            ' claR.clAuto that was passed to the existence check.
                            CLDataConv(claR.clAuto)

                            '' 1page
                            CLADataConv("lb차트번호", clR.Chart, "")
                            ' The serial is zero-padded into two groups, so 123 becomes
                            ' 0000-000123.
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

                            CLADataConv("dt진료기간", Trim(.Item("request_fromymd") & ""), "")
                            CLADataConv("dt진료기간1", Trim(.Item("request_toymd") & ""), "")
                            Dim tSymd As String = Trim(.Item("request_fromymd") & "")
                            Dim tEymd As String = Trim(.Item("request_toymd") & "")
                            ' The day count is inclusive: day 1 to day 5 of the same month gives
                            ' DateDiff 4, plus 1, which is 5. If either date is invalid, the field
                            ' is blanked.
                            If Is_Date(tSymd) And Is_Date(tEymd) Then
                                CLADataConv("tx진료기간", DateDiff("d", Format(Val(tSymd), "0000-00-00"), Format(Val(tEymd), "0000-00-00")) + 1, "")
                            Else
                                CLADataConv("tx진료기간", "", "")
                            End If

                            CLADataConv("tx의사과목", Trim(.Item("request_kwamok") & ""), "")

                            ' The two options of co상병 are set as a mutually exclusive pair. A
                            ' check value other than 0 or 1 writes neither option.
                            If Trim(.Item("request_check") & "") = "0" Then
                                CLADataConv("co상병", "1", "000")
                                CLADataConv("co상병", "0", "001")
                            ElseIf Trim(.Item("request_check") & "") = "1" Then
                                CLADataConv("co상병", "0", "000")
                                CLADataConv("co상병", "1", "001")
                            End If
                            CLADataConv("ta상병명칭", Trim(.Item("request_byongname") & ""), "")
                            ' The ten code columns are joined with line breaks. Empty codes still
                            ' add their line break, so blank lines can appear.
                            CLADataConv("ta상병코드", Trim(.Item("request_code1") & "") & vbNewLine &
                                                    Trim(.Item("request_code2") & "") & vbNewLine &
                                                    Trim(.Item("request_code3") & "") & vbNewLine &
                                                    Trim(.Item("request_code4") & "") & vbNewLine &
                                                    Trim(.Item("request_code5") & "") & vbNewLine &
                                                    Trim(.Item("request_code6") & "") & vbNewLine &
                                                    Trim(.Item("request_code7") & "") & vbNewLine &
                                                    Trim(.Item("request_code8") & "") & vbNewLine &
                                                    Trim(.Item("request_code9") & "") & vbNewLine &
                                                    Trim(.Item("request_code10") & ""), "")

                            CLADataConv("ta의사소견", Trim(.Item("request_views") & ""), "")

                            CLADataConv("dt발행일", clR.Balhang, "")


                            CLADataConv("lb병원명칭", clR.HosName, "")

                            CLADataConv("ta병원주소", clR.HosJuso, "")

                            CLADataConv("lb병원전화번호", clR.HosTel, "")
                            CLADataConv("lb병원팩스번호", clR.HosFax, "")

                            CLADataConv("tx의사면허번호", clR.Meonheo, "")
                            CLADataConv("tx의사성명", clR.DoctorName, "")
                            ' The signature and seal fields are written empty.
                            CLADataConv("txDocSign", "", "")
                            CLADataConv("tx병원직인", "", "")


                        Catch ex As Exception
                            ' A failure while writing fields is logged with the form name, chart
                            ' and number, and the loop moves on to the next row.
                            ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname + clR.Chart + clR.Num, True)
                        End Try

                    End If
                End With
            End If
        Next

        ' Runs once after all rows, using the same 09 type code as the jinlist filter. It runs
        ' even when some rows were skipped.
        JindanListConv("09")

        dt = Nothing
        dt0 = Nothing

        Return True

    End Function

End Class
