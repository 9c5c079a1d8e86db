' Converts stored certificate records of one kind into the certificate list and its attribute
' storage, one record per jinlist row. GnroJindanConv selects the jinlist rows, optionally limited
' to the date range on the form. For each row it loads the matching gnrojindan row joined with wj,
' fills the shared clR record with patient, hospital and doctor values, and writes each field
' through CLDataConv and CLADataConv. Two form layouts exist and are chosen per record by
' gnro_form, so both are downloaded before the loop. Progress is shown on Bar, and after the loop
' JindanListConv runs with the same group code used to select the rows.
Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function GnroJindanConv() As Boolean
        Dim SQL As String = ""
        Dim DtTemp1 As DataTable = Nothing
        Dim SQL1 As String = ""
        Dim DtTemp As DataTable = Nothing
        Dim tCnt As Integer
        Dim jCnt As Integer = 0
        Dim sYmd As String = ""
        Dim eYmd As String = ""

        ' When the term box is checked, the dashes are stripped so a yyyy-MM-dd text becomes
        ' yyyyMMdd, the form compared against jl_ymd below. Unchecked leaves both empty and the
        ' query gets no date filter.
        If chkTerm.CheckState = CheckState.Checked Then
            sYmd = Replace(StartDate.Text, "-", "")
            eYmd = Replace(EndDate.Text, "-", "")
        End If

        Try
            ' Only rows with jl_gubun '23' and a jl_dc other than '1' are converted. The BETWEEN
            ' is inclusive at both ends and compares the values as text.
            SQL = " SELECT * FROM jinlist"
            SQL = SQL & " WHERE jl_gubun = '23' "
            SQL = SQL & " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                SQL = SQL & " AND jl_ymd between '" & MySqlHelper.EscapeString(sYmd) & "' AND '" & MySqlHelper.EscapeString(eYmd) & "' "
            End If
            SQL = SQL & " ORDER BY jl_num DESC "
            DtTemp = My_SELECT(myCon, SQL, WSREC.DBDir)
        Catch ex As Exception
            ' On a query failure the error is logged and DtTemp stays Nothing, so the check below
            ' returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.GnroJindanConv()", SQL, True)
        End Try

        ' False means nothing was converted: there were no rows, the query failed, or (below) the
        ' gnrojindan table is missing.
        If DtTemp Is Nothing OrElse DtTemp.Rows.Count = 0 Then
            DtTemp = Nothing
            Return False
        End If

        ' clR is cleared once here, not per row. Inside the loop each row overwrites the fields it
        ' assigns, while Form and Formname stay fixed for the whole run.
        CertificateListRecordClear(clR)
        clR.Form = "0109"
        clR.Formname = "근로능력평가진단서"

        ' This check runs after clR is set but before any form download, so a missing gnrojindan
        ' table ends the run with False and nothing downloaded.
        If Not TableExist(myCon, "", WSREC.DBDir, "gnrojindan", False) Then
            Return False
        End If

        Dim verList As New List(Of String) From {"19950102", "20211105"}
        ' Both layouts are fetched up front because the version is only known per record.
        ' Attributes for a version are fetched only when its form download returns True.
        verList.ForEach(Sub(ver) If FormDownLoad(clR.Form, ver) Then FormAttrDownLoad(clR.Form, ver))

        tCnt = DtTemp.Rows.Count
        For Each DtRow As DataRow In DtTemp.Rows
            ' DoEvents lets the form repaint Bar and the status text during a long run.
            Application.DoEvents()
            jCnt += 1

            Bar.Text = "근로능력평가진단서 ( " & jCnt & " / " & tCnt & " ) " & Trim(DtRow("jl_num") & "") & " " & Trim(DtRow("jl_chart") & "") & " " & Trim(DtRow("jl_suname") & "")
            ' Percent done, rounded by CInt: row 3 of 8 gives 37.5, which rounds to 38, and the
            ' last row gives 100.
            Bar.Value = CInt(jCnt / tCnt * 100)

            clR.Saup = Trim(DtRow("jl_saup") & "")
            clR.Num = Trim(DtRow("jl_num") & "")
            clR.Chart = Trim(DtRow("jl_chart") & "")
            clR.Suname = Trim(DtRow("jl_suname") & "")
            clR.Balhang = Trim(DtRow("jl_ymd") & "")
            clR.Jinchal = Trim(DtRow("jl_jinchal") & "")
            clR.Meonheo = Trim(DtRow("jl_meonheo") & "")
            clR.Username = Trim(DtRow("jl_inuser") & "")

            Try
                ' Decryptsql adds a column aliased Jumin for the resident number, and the join
                ' with wj supplies wj_birthday as a fallback birth date. Only the first matching
                ' row is used.
                SQL1 = " SELECT *, " & Decryptsql("gnro_sujumin", "Jumin") & " FROM gnrojindan"
                SQL1 = SQL1 & " INNER JOIN wj ON gnro_chartnum = wj_chart "
                SQL1 = SQL1 & " WHERE gnro_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                DtTemp1 = My_SELECT(myCon, SQL1, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.GnroJindanConv()", SQL1, True)
                ' A failed detail query skips this jinlist row without writing anything.
                Continue For
            End Try

            If DtTemp1.Rows.Count = 0 Then Continue For

            With DtTemp1.Rows(0)
                Dim gnrovers = Trim(DtTemp1.Rows(0)("gnro_form") & "")
                ' A gnro_form of '2' selects the newer layout. Any other value, empty included,
                ' selects the older one, and this choice drives the Select Case near the end.
                clR.Version = If(gnrovers = "2", "20211105", "19950102")
                clR.Yuhyung = Trim(DtTemp1.Rows(0)("gnro_yuhyung") & "")
                clR.Jumin = DecryptValue(Trim(DtTemp1.Rows(0)("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(DtTemp1.Rows(0)("gnro_born") & "")

                ' gnro_born is checked by formatting its number as 0000-00-00: 19800515 becomes
                ' 1980-05-15, a valid date. An empty value gives 0 and 0000-00-00, which fails, so
                ' the wj birthday is used instead.
                If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                    clR.Birth = Trim(DtTemp1.Rows(0)("wj_birthday") & "")
                End If

                ' Age is the first three characters of what NaiGaesan returns for today and the
                ' Jumin value, read with Val, so a result with leading non-digits gives 0.
                clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))

                Dim gubun = Mid(clR.Jumin, 7, 1)
                ' The seventh character of the decrypted Jumin decides the value. Odd digits give
                ' 남, and anything else gives 여, including the empty result from a Jumin shorter
                ' than seven characters.
                clR.Sex = If(gubun = "1" OrElse gubun = "3" OrElse gubun = "5" OrElse gubun = "7" OrElse gubun = "9", "남", "여")

                clR.Tel = Trim(DtTemp1.Rows(0)("gnro_tel") & "")
                clR.Juso = Trim(DtTemp1.Rows(0)("gnro_juso") & "")
                clR.DoctorName = Trim(DtTemp1.Rows(0)("gnro_doctorname") & "")
                ' Hospital fields come from HosInfoSeek with the row's jl_saup and fixed item
                ' codes. HosName joins two of those values with a space.
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                ' The subject name is looked up with the prefix 16 in front of the Kwamok value
                ' passed to DocInfoSeek just above, so it must come after that call.
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' The record is written only when the existence check returns False. Reconv and
                ' Addconv are passed through to that check, and claR.clAuto is then handed to
                ' CLDataConv.
                If Not CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then
                    Try
                        ' The list entry is written first, then each attribute through
                        ' CLADataConv. An exception anywhere in this block is logged with the form
                        ' name, chart and number, and the rest of this record's fields are not
                        ' written.
                        CLDataConv(claR.clAuto)
                        ' Num is padded to ten digits with a dash after the first four: 12345
                        ' becomes 0000-012345.
                        CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                        CLADataConv("tx수진자명", clR.Suname, "") 'tx수진자명
                        CLADataConv("dt생년월일", clR.Birth, "") 'dt생년월일
                        CLADataConv("lb성별", clR.Sex, "") 'lb성별
                        CLADataConv("tx전화번호", clR.Tel, "") 'tx전화번호
                        CLADataConv("ta상병코드1", Trim(DtTemp1.Rows(0)("gnro_kcdno1") & ""), "") 'ta상병코드1
                        CLADataConv("ta상병코드2", Trim(DtTemp1.Rows(0)("gnro_kcdno2") & ""), "") 'ta상병코드2
                        CLADataConv("dt발생일", Trim(DtTemp1.Rows(0)("gnro_bar1") & ""), "") 'dt발생일
                        CLADataConv("dt진단일1", Trim(DtTemp1.Rows(0)("gnro_jinr1") & ""), "") 'dt진단일1
                        CLADataConv("dt발생일1", Trim(DtTemp1.Rows(0)("gnro_bar2") & ""), "") 'dt발생일1
                        CLADataConv("dt진단일2", Trim(DtTemp1.Rows(0)("gnro_jinr2") & ""), "") 'dt진단일2
                        CLADataConv("dt진료기간4", Trim(DtTemp1.Rows(0)("gnro_jin1") & ""), "") 'dt진료기간4
                        CLADataConv("dt진료기간5", Trim(DtTemp1.Rows(0)("gnro_jin2") & ""), "") 'dt진료기간5
                        CLADataConv("dt진료기간6", Trim(DtTemp1.Rows(0)("gnro_ryo1") & ""), "") 'dt진료기간6
                        CLADataConv("dt진료기간7", Trim(DtTemp1.Rows(0)("gnro_ryo2") & ""), "") 'dt진료기간7
                        CLADataConv("ta주요증상", Trim(DtTemp1.Rows(0)("gnro_symptoms") & ""), "") 'ta주요증상
                        CLADataConv("ta주요증상1", Trim(DtTemp1.Rows(0)("gnro_symptoms2") & ""), "") 'ta주요증상1
                        CLADataConv("ta치료투약내용", Trim(DtTemp1.Rows(0)("gnro_chironeyoung") & ""), "") 'ta치료투약내용
                        CLADataConv("ta치료투약내용1", Trim(DtTemp1.Rows(0)("gnro_chironeyoung2") & ""), "") 'ta치료투약내용1
                        CLADataConv("ta기타특이사항", Trim(DtTemp1.Rows(0)("gnro_particulars") & ""), "") 'ta기타특이사항
                        CLADataConv("ta기타특이사항1", Trim(DtTemp1.Rows(0)("gnro_particulars2") & ""), "") 'ta기타특이사항1

                        ' Each plan choice is stored as three items, 000, 001 and 002, with
                        ' exactly one set to 1; for example, gnro_gey 1 marks item 001. A value
                        ' other than 0, 1 or 2 writes none of the three.
                        If Trim(DtTemp1.Rows(0)("gnro_gey") & "") = "0" Then
                            CLADataConv("co향후치료계획", "1", "000") 'co향후치료계획
                            CLADataConv("co향후치료계획", "0", "001") 'co향후치료계획
                            CLADataConv("co향후치료계획", "0", "002") 'co향후치료계획
                        ElseIf Trim(DtTemp1.Rows(0)("gnro_gey") & "") = "1" Then
                            CLADataConv("co향후치료계획", "0", "000") 'co향후치료계획
                            CLADataConv("co향후치료계획", "1", "001") 'co향후치료계획
                            CLADataConv("co향후치료계획", "0", "002") 'co향후치료계획
                        ElseIf Trim(DtTemp1.Rows(0)("gnro_gey") & "") = "2" Then
                            CLADataConv("co향후치료계획", "0", "000") 'co향후치료계획
                            CLADataConv("co향후치료계획", "0", "001") 'co향후치료계획
                            CLADataConv("co향후치료계획", "1", "002") 'co향후치료계획
                        End If

                        CLADataConv("tx기타향후치료계획", Trim(DtTemp1.Rows(0)("gnro_chiryogh") & ""), "") 'tx기타향후치료계획

                        ' The second plan group follows the same rule, driven by gnro_gey2.
                        If Trim(DtTemp1.Rows(0)("gnro_gey2") & "") = "0" Then
                            CLADataConv("co향후치료계획1", "1", "000") 'co향후치료계획1
                            CLADataConv("co향후치료계획1", "0", "001") 'co향후치료계획1
                            CLADataConv("co향후치료계획1", "0", "002") 'co향후치료계획1
                        ElseIf Trim(DtTemp1.Rows(0)("gnro_gey2") & "") = "1" Then
                            CLADataConv("co향후치료계획1", "0", "000") 'co향후치료계획1
                            CLADataConv("co향후치료계획1", "1", "001") 'co향후치료계획1
                            CLADataConv("co향후치료계획1", "0", "002") 'co향후치료계획1
                        ElseIf Trim(DtTemp1.Rows(0)("gnro_gey2") & "") = "2" Then
                            CLADataConv("co향후치료계획1", "0", "000") 'co향후치료계획1
                            CLADataConv("co향후치료계획1", "0", "001") 'co향후치료계획1
                            CLADataConv("co향후치료계획1", "1", "002") 'co향후치료계획1
                        End If

                        CLADataConv("tx기타향후치료계획1", Trim(DtTemp1.Rows(0)("gnro_chiryogh2") & ""), "") 'tx기타향후치료계획1
                        CLADataConv("lb병원명칭1", clR.HosName, "") '병원명칭
                        CLADataConv("ta병원주소", clR.HosJuso, "") '병원주소
                        CLADataConv("tx의사면허번호", clR.Meonheo, "") '의사면허번호
                        CLADataConv("lb의사전문의번호", clR.License, "") '의사전문의번호
                        CLADataConv("tx의사과목", clR.KwamokName, "") '의사과목
                        CLADataConv("lb병원전화번호", clR.HosTel, "") '병원전화번호
                        CLADataConv("tx의사성명", clR.DoctorName, "") '의사성명
                        CLADataConv("dt발행일", clR.Balhang, "") '발행일
                        CLADataConv("lb병원명칭", clR.HosName, "") '병원명칭

                        ' The newer layout puts the address on tx주소AREA, takes the sdisease
                        ' columns as disease names and writes blank signature and seal fields. The
                        ' older layout uses the neyong columns and adds the fixation checks and
                        ' re-diagnosis fields.
                        Select Case clR.Version
                            Case "20211105"
                                CLADataConv("tx주소AREA", clR.Juso, "")
                                CLADataConv("tt주소10", "주     소", "")
                                CLADataConv("cb질환유형2", Trim(DtTemp1.Rows(0)("gnro_jilhwan1") & ""), "") 'cb질환유형2
                                CLADataConv("cb질환유형3", Trim(DtTemp1.Rows(0)("gnro_jilhwan2") & ""), "") 'cb질환유형3
                                CLADataConv("ta상병명칭1", Trim(DtTemp1.Rows(0)("gnro_sdisease1") & ""), "") 'ta상병명칭1
                                CLADataConv("ta상병명칭2", Trim(DtTemp1.Rows(0)("gnro_sdisease2") & ""), "") 'ta상병명칭2
                                CLADataConv("txDocSign", "", "") '의사서명
                                CLADataConv("tx병원직인", "", "") '병원직인
                            Case Else
                                CLADataConv("tx주소", clR.Juso, "") 'tx주소
                                CLADataConv("tt주소4", "주     소", "") 'tt주소4
                                CLADataConv("cb질환유형4", Trim(DtTemp1.Rows(0)("gnro_jilhwan1") & ""), "") 'cb질환유형4
                                CLADataConv("cb질환유형5", Trim(DtTemp1.Rows(0)("gnro_jilhwan2") & ""), "") 'cb질환유형5
                                CLADataConv("ta상병명칭1", Trim(DtTemp1.Rows(0)("gnro_neyong1") & ""), "") 'ta상병명칭1
                                CLADataConv("ta상병명칭2", Trim(DtTemp1.Rows(0)("gnro_neyong2") & ""), "") 'ta상병명칭2

                                ' The mapping here is the reverse of the plan groups: gnro_vcheck1
                                ' 0 marks item 001 and 1 marks item 000. Other values write
                                ' neither item.
                                If Trim(DtTemp1.Rows(0)("gnro_vcheck1") & "") = "0" Then
                                    CLADataConv("co질환고착여부1", "0", "000") 'co질환고착여부1
                                    CLADataConv("co질환고착여부1", "1", "001") 'co질환고착여부1
                                ElseIf Trim(DtTemp1.Rows(0)("gnro_vcheck1") & "") = "1" Then
                                    CLADataConv("co질환고착여부1", "1", "000") 'co질환고착여부1
                                    CLADataConv("co질환고착여부1", "0", "001") 'co질환고착여부1
                                End If

                                ' Same reversed mapping, driven by gnro_vcheck2.
                                If Trim(DtTemp1.Rows(0)("gnro_vcheck2") & "") = "0" Then
                                    CLADataConv("co질환고착여부2", "0", "000") 'co질환고착여부2
                                    CLADataConv("co질환고착여부2", "1", "001") 'co질환고착여부2
                                ElseIf Trim(DtTemp1.Rows(0)("gnro_vcheck2") & "") = "1" Then
                                    CLADataConv("co질환고착여부2", "1", "000") 'co질환고착여부2
                                    CLADataConv("co질환고착여부2", "0", "001") 'co질환고착여부2
                                End If

                                CLADataConv("dt재진단시기", Trim(DtTemp1.Rows(0)("gnro_siki") & ""), "") 'dt재진단시기
                                CLADataConv("ta재진단필요사유", Trim(DtTemp1.Rows(0)("gnro_feelsayou") & ""), "") 'ta재진단필요사유
                                CLADataConv("ta치료투약내용", Trim(DtTemp1.Rows(0)("gnro_chironeyoung") & ""), "") 'ta치료투약내용
                                CLADataConv("ta질환명1", Trim(DtTemp1.Rows(0)("gnro_valuation1") & ""), "") 'ta질환명1
                                CLADataConv("ta질환명2", Trim(DtTemp1.Rows(0)("gnro_valuation2") & ""), "") 'ta질환명2
                        End Select
                    Catch ex As Exception
                        ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                    End Try
                End If
            End With
        Next

        '제증명리스트 연자동번호 변환
        JindanListConv("23")

        DtTemp = Nothing
        DtTemp1 = Nothing
        ' True is returned once the loop finishes, even when some records were skipped or only
        ' logged as failed.
        Return True
    End Function

End Class
