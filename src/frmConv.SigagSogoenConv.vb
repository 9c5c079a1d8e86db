' Converts the visual-impairment opinion certificates (시각장애소견서) recorded in the clinic database
' into certificate form records. A list query on jinlist selects the records, optionally limited
' to the chosen date range. For each record, a detail query on sigagsogen joined to the patient
' table fills the shared clR record and adds hospital and doctor information. The form fields are
' then written through CLADataConv. After the loop, JindanListConv runs for the same category
' code.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient
Imports cspModels
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "1.1 변환함수 (일괄변환, 개별변환) "
    ''' <summary>
    ''' Returns False when no list rows are found or the sigagsogen table is missing, and True once
    ''' the loop finishes, even if every record was skipped; because the return type is String,
    ''' these arrive as "True" or "False".
    ''' </summary>
    Private Function SigagSogoenConv() As String

        Dim mySQL As String = "" : Dim myList As DataTable = Nothing
        Dim sqlDetail As String = "" : Dim myTmp As DataTable = Nothing
        Dim maxCount As Integer : Dim nowCount As Integer = 0
        Dim sDate As String = "" : Dim eDate As String = ""

        ' Hyphens are stripped so a picker value such as "2021-11-05" becomes "20211105"; the
        ' BETWEEN filter then compares jl_ymd text in that form and includes both end dates.
        If chkTerm.CheckState = CheckState.Checked Then
            sDate = Replace(StartDate.Text, "-", "")
            eDate = Replace(EndDate.Text, "-", "")
        End If

        Try
            mySQL = " SELECT * FROM jinlist"
            mySQL &= " WHERE jl_gubun = '24' "
            mySQL &= " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                ' EscapeString is applied to each date before it is placed inside the quoted
                ' literals.
                mySQL &= " AND jl_ymd between '" & MySqlHelper.EscapeString(sDate) & "' AND '" & MySqlHelper.EscapeString(eDate) & "' "
            End If
            ' Records are processed from the highest jl_num down, so the progress text starts with
            ' the newest number.
            mySQL &= " ORDER BY jl_num DESC "
            myList = My_SELECT(myCon, mySQL, WSREC.DBDir)
        Catch ex As Exception
            ' On a query error the failure is logged and myList stays Nothing, so the check below
            ' returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.SigagSogoenConv()", mySQL, True)
        End Try

        If myList Is Nothing OrElse myList.Rows.Count = 0 Then
            myList = Nothing
            Return False
        End If

        ' clR is cleared once and then overwritten field by field for each record, so any field
        ' not set in the loop keeps its cleared value.
        CertificateListRecordClear(clR)
        clR.Form = "0208" : clR.Version = "20211105" : clR.Formname = "시각장애소견서"

        ' Returns before any form download if the detail table does not exist in WSREC.DBDir.
        If TableExist(myCon, "", WSREC.DBDir, "sigagsogen", False) = False Then
            Return False
        End If

        '양식 다운로드 시작
        If FormDownLoad(clR.Form, clR.Version) Then
            ' The form attributes are fetched only when FormDownLoad reports True for this form
            ' code and version.
            FormAttrDownLoad(clR.Form, clR.Version)
        End If
        '양식 다운로드 끝 

        maxCount = myList.Rows.Count

        For Each row As DataRow In myList.Rows
            ' Lets the form repaint and update the progress bar during a long conversion.
            Application.DoEvents()
            nowCount += 1 : Bar.Text = "시각장애소견서 ( " & nowCount & " / " & maxCount & " ) " &
                            Trim(row("jl_num") & "") & " " & Trim(row("jl_chart") & "") & " " & Trim(row("jl_suname") & "")

            ' maxCount is at least 1 here because empty lists returned earlier; with 3 records the
            ' value goes 33, 67, 100, since the Double is rounded on assignment.
            Bar.Value = nowCount / maxCount * 100

            clR.Saup = Trim(row("jl_saup") & "")
            clR.Num = Trim(row("jl_num") & "")
            clR.Chart = Trim(row("jl_chart") & "")
            clR.Suname = Trim(row("jl_suname") & "")
            clR.Balhang = Trim(row("jl_ymd") & "")
            clR.Jinchal = Trim(row("jl_jinchal") & "")
            clR.Meonheo = Trim(row("jl_meonheo") & "")
            clR.Username = Trim(row("jl_inuser") & "")

            Try
                ' The decrypted patient number is selected beside the raw columns under the name
                ' Jumin, which the row1("jumin") lookup below finds because DataRow column names
                ' are matched without regard to case.
                sqlDetail = " SELECT *, " & Decryptsql("sigag_jumin", "Jumin") & "  FROM sigagsogen"
                sqlDetail &= " INNER JOIN wj ON sigag_chartnum = wj_chart "
                sqlDetail &= " WHERE sigag_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                myTmp = My_SELECT(myCon, sqlDetail, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.SigagSogoenConv()", sqlDetail, True)
                ' A failed detail query is logged and only this record is skipped.
                Continue For
            End Try

            Dim row1 As DataRow

            ' Records with no matching sigagsogen and wj row are skipped without a log entry.
            If myTmp.Rows.Count = 0 Then
                Continue For
            End If

            ' Only the first joined row is used, even if the chart number matches several wj rows.
            row1 = myTmp.Rows(0)

            clR.Yuhyung = Trim(row1("sigag_yuhyung") & "")

            clR.Jumin = DecryptValue(Trim(row1("jumin") & ""), WSREC.Setup237)  '주민등록번호
            clR.Birth = Trim(row1("wj_birthday") & "")
            ' Val strips separators and Format inserts hyphens, so "19800102" becomes "1980-01-02"
            ' and is kept, while "19801332" becomes "1980-13-32", fails IsDate, and is blanked.
            If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                clR.Birth = ""
            End If
            ' Val reads the leading digits of at most the first three characters of the NaiGaesan
            ' result, so a non-numeric result gives 0.
            clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
            ' The seventh character of the decrypted number decides the sex: odd digits give 남,
            ' and any other character, or an empty number, gives 여.
            Select Case Mid(clR.Jumin, 7, 1)
                Case "1", "3", "5", "7", "9"
                    clR.Sex = "남"
                Case Else       '"2","4","6"
                    clR.Sex = "여"
            End Select
            clR.Tel = Trim(row1("sigag_tel") & "")
            clR.Juso = Trim(row1("sigag_juso") & "")
            clR.DoctorName = Trim(row1("sigag_doctorname") & "")    '의사명
            ' Each hospital detail is looked up by its code for the record's Saup, and the name
            ' joins codes 003 and 004 with a space.
            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")       '요양기관번호
            clR.SaupNo = HosInfoSeek(clR.Saup, "007")           '사업자번호
            clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")  '병원명
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")           '대표자명
            clR.HosPost = HosInfoSeek(clR.Saup, "011")          '우편번호
            clR.HosJuso = HosInfoSeek(clR.Saup, "012")          '주소
            clR.HosTel = HosInfoSeek(clR.Saup, "008")           '병원전화
            clR.HosFax = HosInfoSeek(clR.Saup, "009")           'FAX번호
            ' This must run before the KwamokName lookup below, which reads the Kwamok value it fills.
            DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)    '의사정보
            ' The subject code is prefixed with "16" before the name lookup.
            clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)     '과목 

            ' Records already in the certificate list are skipped; the claR.clAuto passed here is
            ' the value that CLDataConv receives next.
            If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then
                Continue For
            End If

            Try
                CLDataConv(claR.clAuto)
                ' The number is formatted as digits, so "123" becomes "0000-000123" and
                ' "2021000123" becomes "2021-000123".
                CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"))            '청구번호
                CLADataConv("tx수진자명", clR.Suname)                       '성명
                CLADataConv("lb주민번호", clR.Jumin)                '주민등록번호
                CLADataConv("tt주소13", "주   소")                          '주소
                CLADataConv("tx우편번호", clR.Post)                         '우편번호
                CLADataConv("tx주소AREA", clR.Juso)                         '자택주소 1
                CLADataConv("tx전화번호", clR.Tel)                          '전화번호


                ' sigag_dan10 carries two flags: its first character is the acuity check and its
                ' last character is the field check, so "10" gives "1" and "0", while a single
                ' character such as "1" sets both.
                CLADataConv("ck시력장애", Strings.Left(Trim(row1("sigag_dan10") & ""), 1))
                CLADataConv("ck시야장애", Strings.Right(Trim(row1("sigag_dan10") & ""), 1))
                '기타장애종류
                CLADataConv("tx기타장애종류", Trim(row1("sigag_feelsayou") & ""))
                '외안부및안와우
                CLADataConv("tx외안부및안와우", Trim(row1("sigag_eye1") & ""))
                '외안부및안와좌
                CLADataConv("tx외안부및안와좌", Trim(row1("sigag_eye2") & ""))
                '전안부우
                CLADataConv("tx전안부우", Trim(row1("sigag_eye3") & ""))
                '전안부좌
                CLADataConv("tx전안부좌", Trim(row1("sigag_eye4") & ""))
                '동공우
                CLADataConv("tx동공우", Trim(row1("sigag_eye5") & ""))
                '동공좌
                CLADataConv("tx동공좌", Trim(row1("sigag_eye6") & ""))
                '유리체우
                CLADataConv("tx유리체우", Trim(row1("sigag_eye7") & ""))
                '유리체좌
                CLADataConv("tx유리체좌", Trim(row1("sigag_eye8") & ""))
                '시신경우
                CLADataConv("tx시신경우", Trim(row1("sigag_eye9") & ""))
                '시신경좌
                CLADataConv("tx시신경좌", Trim(row1("sigag_eye10") & ""))

                '안저 
                If Trim(row1("sigag_dan1") & "") = "0" Then
                    ' Each two-option group gets a pair of writes: "0" in the source column marks
                    ' option 000 and clears 001, "1" does the reverse, and any other value writes
                    ' neither option.
                    CLADataConv("co안저", "1", "000")
                    CLADataConv("co안저", "0", "001")
                ElseIf Trim(row1("sigag_dan1") & "") = "1" Then
                    CLADataConv("co안저", "0", "000")
                    CLADataConv("co안저", "1", "001")
                End If
                '망막촬영
                If Trim(row1("sigag_dan2") & "") = "0" Then
                    CLADataConv("co망막촬영", "1", "000")
                    CLADataConv("co망막촬영", "0", "001")
                ElseIf Trim(row1("sigag_dan2") & "") = "1" Then
                    CLADataConv("co망막촬영", "0", "000")
                    CLADataConv("co망막촬영", "1", "001")
                End If
                '형광조영촬영
                If Trim(row1("sigag_dan3") & "") = "0" Then
                    CLADataConv("co형광", "1", "000")
                    CLADataConv("co형광", "0", "001")
                ElseIf Trim(row1("sigag_dan3") & "") = "1" Then
                    CLADataConv("co형광", "0", "000")
                    CLADataConv("co형광", "1", "001")
                End If
                '망막전위도
                If Trim(row1("sigag_dan4") & "") = "0" Then
                    CLADataConv("co망막전위도", "1", "000")
                    CLADataConv("co망막전위도", "0", "001")
                ElseIf Trim(row1("sigag_dan4") & "") = "1" Then
                    CLADataConv("co망막전위도", "0", "000")
                    CLADataConv("co망막전위도", "1", "001")
                End If
                '빛간섭촬영
                If Trim(row1("sigag_dan5") & "") = "0" Then
                    CLADataConv("co빛간섭촬영", "1", "000")
                    CLADataConv("co빛간섭촬영", "0", "001")
                ElseIf Trim(row1("sigag_dan5") & "") = "1" Then
                    CLADataConv("co빛간섭촬영", "0", "000")
                    CLADataConv("co빛간섭촬영", "1", "001")
                End If
                '시유문양촬영
                If Trim(row1("sigag_dan6") & "") = "0" Then
                    CLADataConv("co시유문양", "1", "000")
                    CLADataConv("co시유문양", "0", "001")
                ElseIf Trim(row1("sigag_dan6") & "") = "1" Then
                    CLADataConv("co시유문양", "0", "000")
                    CLADataConv("co시유문양", "1", "001")
                End If

                '시유섬광촬영
                If Trim(row1("sigag_dan7") & "") = "0" Then
                    CLADataConv("co시유섬광", "1", "000")
                    CLADataConv("co시유섬광", "0", "001")
                ElseIf Trim(row1("sigag_dan7") & "") = "1" Then
                    CLADataConv("co시유섬광", "0", "000")
                    CLADataConv("co시유섬광", "1", "001")
                End If

                ' Free-text fields are passed as trimmed column text, with NULL columns becoming
                ' empty strings through the & "" concatenation.
                CLADataConv("tx검사항목", Trim(row1("sigag_feelsayou1") & ""))
                '나안시력우
                CLADataConv("tx나안시력우", Trim(row1("sigag_righteye") & ""))
                '나안시력좌
                CLADataConv("tx나안시력좌", Trim(row1("sigag_lefteye") & ""))
                '교정시력우
                CLADataConv("tx교정시력우", Trim(row1("sigag_righteye1") & ""))
                '교정시력좌
                CLADataConv("tx교정시력좌", Trim(row1("sigag_lefteye1") & ""))
                '굴절교정sph우
                CLADataConv("tx굴절교정sph우", Trim(row1("sigag_sph") & ""))
                '굴절교정sph좌
                CLADataConv("tx굴절교정sph좌", Trim(row1("sigag_sph1") & ""))
                '굴절교정cyl우
                CLADataConv("tx굴절교정cyl우", Trim(row1("sigag_cyl") & ""))
                '굴절교정cyl좌
                CLADataConv("tx굴절교정cyl좌", Trim(row1("sigag_cyl1") & ""))

                '검사방법
                If Trim(row1("sigag_dan8") & "") = "0" Then
                    ' The examination method and machine type use the same 0 or 1 option pairing
                    ' as the imaging items above.
                    CLADataConv("co검사방법", "1", "000")
                    CLADataConv("co검사방법", "0", "001")
                ElseIf Trim(row1("sigag_dan8") & "") = "1" Then
                    CLADataConv("co검사방법", "0", "000")
                    CLADataConv("co검사방법", "1", "001")
                End If
                '검사기계종류
                If Trim(row1("sigag_dan9") & "") = "0" Then
                    CLADataConv("co검사기계종류", "1", "000")
                    CLADataConv("co검사기계종류", "0", "001")
                ElseIf Trim(row1("sigag_dan9") & "") = "1" Then
                    CLADataConv("co검사기계종류", "0", "000")
                    CLADataConv("co검사기계종류", "1", "001")
                End If

                '시야소견우
                CLADataConv("tx시야소견우", Trim(row1("sigag_righteye2") & ""))
                '시야소견좌
                CLADataConv("tx시야소견좌", Trim(row1("sigag_lefteye2") & ""))
                '의사소견 
                CLADataConv("ta의사소견", Trim(row1("sigag_feelsayou2") & ""))

                '의사정보 
                CLADataConv("dt발행일", clR.Balhang)                      '발행일자
                ' The hospital and doctor fields come from the clR values filled before the
                ' existence check.
                CLADataConv("lb병원명칭", clR.HosName)                 '병원명
                CLADataConv("ta병원주소", clR.HosJuso)                    '병원주소
                CLADataConv("lb병원전화번호", clR.HosTel)              '병원전화번호
                CLADataConv("tx의사과목", clR.KwamokName)               '의사과목
                CLADataConv("tx의사면허번호", clR.Meonheo)               '의사면허번호
                CLADataConv("tx의사성명", clR.DoctorName)             '의사성명
                ' The signature and seal fields are written as empty strings.
                CLADataConv("txDocSign", "")               '서명
                CLADataConv("tx병원직인", "")               '병원직인

            Catch ex As Exception
                ' The log entry joins the form name, chart and number; the rest of this record's
                ' fields are not written, and the loop continues with the next record.
                ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)   '변환오류 로그
                Continue For
            End Try
        Next

        '진료기록부 변환
        JindanListConv("24")

        ' Both tables are released before returning True.
        myList = Nothing
        myTmp = Nothing
        Return True

    End Function
#End Region
End Class
