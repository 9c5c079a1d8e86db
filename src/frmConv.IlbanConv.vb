' Converts general medical certificate records into the certificate list. Non-cancelled type '01'
' rows are read from jinlist, optionally limited to a date range. For each row the method looks up
' its ilban and wj detail, fills the shared clR record, and writes the record and its named field
' values through CLDataConv and CLADataConv, unless CertificateListExist reports an existing
' entry. Form "0101" and its attributes are downloaded once before the loop, and JindanListConv
' runs for "01" and "02" afterwards.
Imports cspModCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ' 일반진단서 발급내역 변환
    Private Function IlbanConv() As Boolean

        Dim lb_Query As String = ""
        Dim lb_Dt As DataTable = Nothing
        Dim lb_Dt1 As DataTable = Nothing
        Dim lb_Query1 As String = ""
        Dim lb_Cnt As Integer
        Dim lb_SeekCnt As Integer = 0
        Dim ls_symd As String = ""
        Dim ls_eymd As String = ""
        Dim ls_Sujin As String

        ' Dashes are stripped so the typed dates match jl_ymd, which the BETWEEN compares as text;
        ' both ends of the range are inclusive.
        If chkTerm.CheckState = CheckState.Checked Then
            ls_symd = Replace(StartDate.Text, "-", "")
            ls_eymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            lb_Query = " SELECT * FROM jinlist"
            lb_Query &= " WHERE jl_gubun = '01'  " '제증명 진단서
            lb_Query &= " AND jl_dc <> '1' " '최소된자료는

            '변환기간적용
            If chkTerm.CheckState = CheckState.Checked Then
                lb_Query &= " AND jl_ymd between '" & ls_symd & "' AND '" & ls_eymd & "' "
            End If

            ' Rows are processed from the highest jl_num down.
            lb_Query &= " ORDER BY jl_num DESC "

            lb_Dt = My_SELECT(myCon, lb_Query, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.IlbanConv()", lb_Query, True)
        End Try
        ' If the query threw, the catch only logs it and lb_Dt stays Nothing, so this check ends
        ' the conversion with False.
        If lb_Dt Is Nothing OrElse lb_Dt.Rows.Count = 0 Then
            Return False
        End If

        ' Without an ilban table no detail lookups are possible, so the method gives up before
        ' downloading any form.
        If Not TableExist(myCon, "", WSREC.DBDir, "ilban", False) Then
            Return False
        End If

        '양식정보 다운로드
        CertificateListRecordClear(clR)
        ' clR is shared state: it is cleared first, then Form, Version and Formname stay fixed
        ' while each loop pass overwrites the per-record fields.
        With clR
            .Form = "0101"
            .Version = "20211105"
            .Formname = "일반진단서"
        End With
        ' Form attributes are downloaded only when the form download itself returns True.
        If FormDownLoad(clR.Form, clR.Version) = True Then
            '서식variable를 다운로드
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        lb_Cnt = lb_Dt.Rows.Count

        For Each dtRow As DataRow In lb_Dt.Rows
            Application.DoEvents()
            lb_SeekCnt += 1
            Bar.Text = "일반진단서 ( " & lb_SeekCnt & " / " & lb_Cnt & " ) " & Trim(dtRow("jl_num") & "") & " " & Trim(dtRow("jl_chart") & "") & " " & Trim(dtRow("jl_suname") & "")
            ' Percentage of rows seen, e.g. row 3 of 12 gives 25. lb_Cnt cannot be zero here
            ' because empty results returned earlier.
            Bar.Value = (lb_SeekCnt / lb_Cnt) * 100                         'Bar에 값표시

            clR.Saup = Trim(dtRow("jl_saup") & "")
            clR.Num = Trim(dtRow("jl_num") & "")
            clR.Chart = Trim(dtRow("jl_chart") & "")
            clR.Suname = Trim(dtRow("jl_suname") & "")
            clR.Balhang = Trim(dtRow("jl_ymd") & "")
            clR.Jinchal = Trim(dtRow("jl_jinchal") & "")
            clR.Meonheo = Trim(dtRow("jl_meonheo") & "")
            clR.Username = Trim(dtRow("jl_inuser") & "")

            Try
                ' The extra Decryptsql column is read back as "jumin" below. clR.Num is placed
                ' directly into the SQL text.
                lb_Query1 = " SELECT *, " & Decryptsql("ilban_sujumin", "Jumin") & " FROM ilban"
                lb_Query1 &= " INNER JOIN wj ON ilban_chartnum = wj_chart "
                lb_Query1 &= " WHERE ilban_num = '" & clR.Num & "' "

                lb_Dt1 = My_SELECT(myCon, lb_Query1, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.IlbanConv()", lb_Query1, True)
                ' A failed detail query skips only this record and moves to the next jinlist row.
                Continue For
            End Try

            ' The INNER JOIN drops an ilban row whose chart has no wj row, so such records are
            ' skipped. When several rows match, only the first is used.
            If lb_Dt1.Rows.Count = 0 Then Continue For

            With lb_Dt1.Rows(0)

                clR.Yuhyung = Trim(.Item("ilban_yuhyung") & "")             '큰유형
                clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(.Item("wj_birthday") & "")           '생년월일

                ' The birthday is kept only if its digits, shaped as 0000-00-00, form a valid
                ' date. Non-numeric text gives Val 0, so "0000-00-00" fails and the birthday is
                ' blanked.
                If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then clR.Birth = ""

                ' Val reads the leading digits of the first three characters of the NaiGaesan
                ' result, which is computed from today and the decrypted Jumin.
                clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))

                ' Takes the seventh character of Jumin. An odd digit gives 남; anything else,
                ' including an empty or short value, gives 여.
                ls_Sujin = Mid(clR.Jumin, 7, 1)
                If Trim(ls_Sujin) = "1" Or Trim(ls_Sujin) = "3" Or Trim(ls_Sujin) = "5" Or Trim(ls_Sujin) = "7" Or Trim(ls_Sujin) = "9" Then
                    clR.Sex = "남"
                Else
                    clR.Sex = "여"
                End If

                clR.Tel = Trim(.Item("ilban_sutel") & "")
                clR.Post = Trim(.Item("ilban_supost") & "")
                clR.Juso = Trim(.Item("ilban_subunji") & "")

                clR.Ymd = Trim(.Item("ilban_ymd") & "")      '진단일
                clR.DoctorName = Trim(.Item("ilban_doctorname") & "")  '의사이름
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")             '병원요양기호
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")

                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")             '사업자이름
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")                  '대표자 ***
                clR.HosPost = HosInfoSeek(clR.Saup, "011")                 '사업자우편번호
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")                 '사업자주소
                clR.HosTel = HosInfoSeek(clR.Saup, "008")                  '사업자전화
                clR.HosFax = HosInfoSeek(clR.Saup, "009")                  '사업자모사전송

                ' clR.Kwamok and clR.Jongbl are read below but not assigned elsewhere in this
                ' method, so their values come from this call or from what clR already holds.
                Call DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)

                ' The lookup key is "16" followed by the subject code.
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)      '의사과목명

            End With

            ' Data is written only when this returns False. Reconv and Addconv are passed through,
            ' along with claR.clAuto.
            If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                Try
                    ' The record itself is written before its field values.
                    Call CLDataConv(claR.clAuto)                                                       'CertificatList Record
                    Call CLADataConv("lb차트번호", clR.Chart, "")                                             '차트번호라벨
                    Call CLADataConv("tx유형", clR.Yuhyung, "")                                               '유형
                    ' The serial number is padded to ten digits with a dash after four, e.g.
                    ' 1234567 becomes "0001-234567".
                    Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")                     '연번호
                    Call CLADataConv("tx수진자명", clR.Suname, "")                                            '수진자명
                    Call CLADataConv("lb주민번호", clR.Jumin, "")                                          '주민번호
                    Call CLADataConv("tt환자의주소2", "환자의 주소", "")
                    Call CLADataConv("tx우편번호", clR.Post, "")                                              '우편번호
                    Call CLADataConv("tx주소AREA", clR.Juso, "")                                              '수진자주소
                    Call CLADataConv("tx전화번호", clR.Tel, "")                                               '전화번호

                    ' jl_kunmu "0" or "1" sets items 000 and 001 to opposite values. Any other
                    ' value writes neither item.
                    If Trim(dtRow("jl_kunmu") & "") = "0" Then
                        Call CLADataConv("co상병", "1", "000")                                                '근무중일때
                        Call CLADataConv("co상병", "0", "001")                                                '합병증일때
                    ElseIf Trim(dtRow("jl_kunmu") & "") = "1" Then
                        Call CLADataConv("co상병", "0", "000")
                        Call CLADataConv("co상병", "1", "001")
                    End If

                    Call CLADataConv("ta상병명칭", Trim(dtRow("jl_byongname") & ""), "")                      '상병명칭
                    ' Ten disease codes are joined with line breaks. Empty codes still leave their
                    ' blank lines, so the layout stays ten lines.
                    Call CLADataConv("ta상병코드", Trim(dtRow("jl_skcode1") & "") + vbCrLf + Trim(dtRow("jl_skcode2") & "") + vbCrLf + Trim(dtRow("jl_skcode3") & "") + vbCrLf + Trim(dtRow("jl_skcode4") & "") + vbCrLf + Trim(dtRow("jl_skcode5") & "") + vbCrLf + Trim(dtRow("jl_skcode6") & "") + vbCrLf + Trim(dtRow("jl_skcode7") & "") + vbCrLf + Trim(dtRow("jl_skcode8") & "") + vbCrLf + Trim(dtRow("jl_skcode9") & "") + vbCrLf + Trim(dtRow("jl_skcode10") & ""), "")              '코드번호
                    Call CLADataConv("dt발병일", Trim(dtRow("jl_balymd") & ""), "")             '발병일
                    Call CLADataConv("dt진단일", Trim(dtRow("jl_ymd") & ""), "")                  '진단일
                    Call CLADataConv("ta치료소견", Trim(dtRow("jl_chiryo") & ""), "")                         '치료소견
                    Call CLADataConv("dt입원일", Trim(dtRow("jl_ibymd") & ""), "")             '입원일
                    Call CLADataConv("dt퇴원일", Trim(dtRow("jl_teymd") & ""), "")             '퇴원일

                    If Trim(dtRow("jl_yong") & "") <> "" Then
                        ' The purpose name is looked up with key "42" plus the code. An empty code
                        ' writes an empty value instead of a lookup.
                        Call CLADataConv("cb용도", ktMyungSeek("42" & Trim(dtRow("jl_yong") & "")), "")                         '용도
                    Else
                        Call CLADataConv("cb용도", "", "")
                    End If

                    Call CLADataConv("tx비고", Trim(dtRow("jl_bigo") & ""), "")                               '비고
                    Call CLADataConv("dt발행일", Trim(dtRow("jl_balhang") & ""), "")             '발행일
                    Call CLADataConv("lb병원명칭", clR.HosName, "")                 '병원이름
                    Call CLADataConv("ta병원주소", clR.HosJuso, "")                 '병원주소

                    ' Jongbl "1", "2" or "3" checks exactly one of the three boxes. Other values
                    ' leave all three unwritten.
                    If clR.Jongbl = "1" Then                               '의료종별 1 의사
                        Call CLADataConv("ck의사", "1", "")                               '의사
                        Call CLADataConv("ck치과의사", "0", "")
                        Call CLADataConv("ck한의사", "0", "")
                    ElseIf clR.Jongbl = "2" Then                           '의료종별 2 치과의사
                        Call CLADataConv("ck의사", "0", "")                               '의사
                        Call CLADataConv("ck치과의사", "1", "")
                        Call CLADataConv("ck한의사", "0", "")
                    ElseIf clR.Jongbl = "3" Then                           '의료종별 3 한의사
                        Call CLADataConv("ck의사", "0", "")                               '의사
                        Call CLADataConv("ck치과의사", "0", "")
                        Call CLADataConv("ck한의사", "1", "")
                    End If

                    Call CLADataConv("tx의사면허번호", clR.Meonheo, "")               '의사면허번호
                    Call CLADataConv("tx의사성명", clR.DoctorName, "")                 '의사이름

                    ' The signature path and the seal fields are written empty.
                    Call CLADataConv("txDocSign", "", "")             '의사사인경로 ***

                    ' The mapping here runs opposite to co상병: jl_chugacheck "0" sets item 001, and
                    ' "1" sets item 000.
                    If Trim(dtRow("jl_chugacheck") & "") = "0" Then
                        Call CLADataConv("coilbanadd", "0", "000")
                        Call CLADataConv("coilbanadd", "1", "001")
                    ElseIf Trim(dtRow("jl_chugacheck") & "") = "1" Then
                        Call CLADataConv("coilbanadd", "1", "000")
                        Call CLADataConv("coilbanadd", "0", "001")
                    End If

                    Call CLADataConv("tx병원직인", "", "")

                Catch ex As Exception
                    ' Any failure while writing fields is logged with the record's form name,
                    ' chart and number, and the loop continues with the next row.
                    ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num & vbCrLf & $" 오류 내용: {ex}", True)
                End Try

            End If

        Next

        ' Both list conversions run after the loop, even if every row was skipped.
        JindanListConv("01")
        JindanListConv("02")

        lb_Dt = Nothing

        ' Returns True once the loop ends, even if individual records were skipped or failed.
        Return True

    End Function

End Class
