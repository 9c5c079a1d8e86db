' Converts legacy certificate data stored in MySQL into the certificate tables, showing progress
' on the form's Bar. JinConv reads every row of the jin table into the shared sR record and,
' depending on jn_gubun, calls CSDataConv once for each target form and attribute; CSDataConv
' writes sR into certificateso. yyrequestConv takes jinlist rows of gubun '30', joins each one to
' yyrequest and wj, and fills the shared clR record. For each number that CertificateListExist
' does not report, it writes a header through CLDataConv and one attribute per field through
' CLADataConv, then finishes with JindanListConv("30").
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Imports cspModels
Imports cspModCommon.modCommon

Partial Public Class frmConv

    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Does nothing when the jin table is absent; if the select throws, dt stays Nothing and the
    ''' empty check below ends the sub.
    ''' </summary>
    Private Sub JinConv()

        Dim iCnt As Integer = 0

        Dim sSql As String = ""
        Dim dt As DataTable = Nothing

        If TableExist(myCon, "", WSREC.DBDir, "jin", False) = True Then
            Try
                sSql = " SELECT * FROM jin"

                dt = My_SELECT(myCon, sSql, WSREC.DBDir)

            Catch ex As Exception
                ' The failure is logged with the SQL text and execution falls through to the
                ' Nothing/empty check rather than leaving here.
                ErrLog("csp제증명Conv", "Frm제증명Conv.JinConv()", sSql, True)
            End Try

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                dt = Nothing
                Exit Sub
            End If

            ' Always at least 1 here, because empty results exit above, so the percentage division
            ' below cannot divide by zero.
            Dim iMaxCnt As Integer = dt.Rows.Count

            For Each row As DataRow In dt.Rows

                ' DoEvents lets the form repaint Bar and handle input between rows, so other UI
                ' events can run while the conversion is in progress.
                System.Windows.Forms.Application.DoEvents()

                iCnt += 1
                Bar.Text = "진단서코드등록 ( " & iCnt & " / " & iMaxCnt & " ) " & row("jn_code") & " "
                ' Progress percentage; for example, row 3 of 12 gives (3 / 12) * 100 = 25.
                Bar.Value = (iCnt / iMaxCnt) * 100

                ' sR is shared state that CSDataConv reads, so all its fields must be set before
                ' any CSDataConv call for this row; SoName is deliberately left blank.
                sR.SoCode = Trim(row("jn_code") & "")
                sR.SoGubun = Trim(row("jn_gubun") & "")
                sR.SoName = ""
                sR.SoMyung = Trim(row("jn_myung") & "")

                ' The gubun decides which forms and attribute fields receive this code, and one
                ' code can be copied into many forms. Values with no Case here, such as "7", write
                ' nothing.
                Select Case sR.SoGubun

                    Case "1"
                        Call CSDataConv("0101", "일반진단서", "ta치료소견", "치료소견")
                        Call CSDataConv("0102", "영문진단서", "ta치료소견", "치료소견")

                    Case "2"
                        Call CSDataConv("0301", "입원확인서", "ta치료소견", "치료소견")

                    Case "3"
                        Call CSDataConv("0302", "진료확인서", "ta치료소견", "치료소견")
                        Call CSDataConv("0303", "통원확인서", "ta치료소견", "치료소견")

                    Case "4"
                        Call CSDataConv("0101", "일반진단서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0102", "영문진단서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0103", "상해진단서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0201", "진료소견서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0202", "방사선소견서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0206", "첩약소견서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0301", "입원확인서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0302", "진료확인서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0303", "통원확인서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0304", "수술확인서", "ta상병명칭", "상병명칭")
                        Call CSDataConv("0501", "진료의뢰서", "ta상병명칭", "상병명칭")
                        ' Unlike the other lines in this case, form 0901 takes the code under a
                        ' different attribute, ta병명과거력.
                        Call CSDataConv("0901", "의료급여일수연장승인신청서", "ta병명과거력", "병명과거력")

                    Case "5"
                        Call CSDataConv("0901", "의료급여일수연장승인신청서", "ta연장사유", "연장사유")

                    Case "6"
                        ' The same attribute name can have different attribute codes per form, for
                        ' example tx비고 for 0101 but ta비고 for 0103.
                        Call CSDataConv("0101", "일반진단서", "tx비고", "비고")
                        Call CSDataConv("0103", "상해진단서", "ta비고", "비고")
                        Call CSDataConv("0107", "건강진단서", "tx비고", "비고")
                        Call CSDataConv("0301", "입원확인서", "tx비고", "비고")
                        Call CSDataConv("0302", "진료확인서", "tx비고", "비고")
                        Call CSDataConv("0303", "통원확인서", "tx비고", "비고")
                        Call CSDataConv("0304", "수술확인서", "tx비고", "비고")

                    Case "11"
                        Call CSDataConv("0304", "수술확인서", "ta치료소견", "치료소견")

                    Case "12"
                        Call CSDataConv("0107", "건강진단서", "ta치료의견", "치료의견")

                    Case "13"
                        Call CSDataConv("0502", "의료급여의뢰서", "ta치료소견", "치료소견")

                    Case "17"
                        Call CSDataConv("0108", "장애진단서", "ta의사소견", "의사소견")

                End Select

            Next

            dt = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Returns False when no jinlist rows match or the yyrequest table is missing. Otherwise it
    ''' returns True, even if individual rows were skipped or failed and were logged.
    ''' </summary>
    Private Function yyrequestConv() As Boolean

        Dim sSql As String = ""

        Dim dt As DataTable = Nothing
        Dim dt01 As DataTable = Nothing

        Dim sSql01 As String = ""

        Dim iMaxCnt As Integer = 0
        Dim iCnt As Integer = 0

        Dim Sex As String = ""

        Dim ssYMD As String = ""
        Dim seYMD As String = ""

        Dim sTemp As String = ""

        If chkTerm.CheckState = CheckState.Checked Then
            ' Dashes are stripped so that the range compares against jl_ymd as plain digit
            ' strings.
            ssYMD = Replace(StartDate.Text, "-", "")
            seYMD = Replace(EndDate.Text, "-", "")
        End If

        sSql = " SELECT * FROM jinlist"
        sSql = sSql & " WHERE jl_gubun = '30' "
        sSql = sSql & " AND jl_dc <> '1'"

        If chkTerm.CheckState = CheckState.Checked Then
            ' BETWEEN includes both end dates.
            sSql = sSql & " AND jl_ymd between '" & MySqlHelper.EscapeString(ssYMD & "") & "' AND '" & MySqlHelper.EscapeString(seYMD & "") & "' "
        End If

        ' Rows are processed newest number first.
        sSql = sSql & " ORDER BY jl_num DESC "

        dt = My_SELECT(myCon, sSql, WSREC.DBDir)

        If dt.Rows.Count = 0 Then
            dt.Dispose()
            Return False
        End If

        ' clR is cleared only once, before the loop. Form, Version and Formname are the same for
        ' every row, and the remaining fields are overwritten row by row.
        CertificateListRecordClear(clR)
        clR.Form = "0503"
        clR.Version = "20210119"
        clR.Formname = "요양급여의뢰서"

        If TableExists(WSREC.DBDir, "yyrequest") = False Then
            Return False
        End If

        ' Attribute definitions are downloaded only when FormDownLoad reports True for this form
        ' and version.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        iMaxCnt = dt.Rows.Count

        For Each row As DataRow In dt.Rows

            System.Windows.Forms.Application.DoEvents()

            iCnt += 1
            Bar.Text = "요양급여의뢰서 ( " & iCnt & " / " & iMaxCnt & " ) " & Trim(row("jl_num") & "") & " " & Trim(row("jl_chart") & "") & " " & Trim(row("jl_suname") & "")
            Bar.Value = (iCnt / iMaxCnt) * 100

            clR.Saup = Trim(row("jl_saup") & "")
            clR.Num = Trim(row("jl_num") & "")
            clR.Balhang = Trim(row("jl_ymd") & "")
            clR.Jinchal = Trim(row("jl_jinchal") & "")  '진찰
            clR.Meonheo = Trim(row("jl_meonheo") & "")
            clR.Username = Trim(row("jl_inuser") & "")

            ' Selects the raw columns plus decrypted SQL expressions aliased jumin and pibojumin,
            ' so both forms of each number are available below.
            sSql01 = " SELECT *, " & Decryptsql("yr_jumin", "jumin") & ", " & _
                Decryptsql("yr_pibojumin", "pibojumin") & " FROM yyrequest"
            sSql01 = sSql01 & " INNER JOIN wj ON yr_chart = wj_chart "
            sSql01 = sSql01 & " WHERE yr_num = '" & MySqlHelper.EscapeString(clR.Num & "") & "' "

            dt01 = My_SELECT(myCon, sSql01, WSREC.DBDir)

            ' A number with no yyrequest row, or with no matching wj row because of the inner
            ' join, is skipped; the counter and Bar still advance.
            If dt01.Rows.Count = 0 Then
                Continue For
            End If

            ' Only the first joined row is used.
            With dt01.Rows(0)
                clR.Chart = Trim(.Item("yr_chart") & "")
                clR.Suname = Trim(.Item("yr_suname") & "")
                clR.piboName = Trim(.Item("yr_piboname") & "")
                clR.Yuhyung = Trim(.Item("yr_yuhyung") & "")

                sTemp = Trim(.Item("yr_jumin") & "")
                ' A 13-digit numeric value is taken as already plain; anything else falls back to
                ' the decrypted alias, passed through DecryptValue with Setup237.
                If IsNumeric(sTemp) And sTemp.Length = 13 Then
                    clR.Jumin = sTemp
                Else
                    clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                End If

                sTemp = Trim(.Item("yr_pibojumin") & "")
                If IsNumeric(sTemp) And sTemp.Length = 13 Then
                    clR.piboJumin = sTemp
                Else
                    clR.piboJumin = DecryptValue(Trim(.Item("pibojumin") & ""), WSREC.Setup237)
                End If

                clR.Jungno = Trim(.Item("yr_jungno") & "")
                clR.Post = Trim(.Item("yr_post") & "")
                clR.Juso = Trim(.Item("yr_juso") & "")
                clR.Tel = Trim(.Item("yr_tel") & "")
                clR.Symd = Trim(.Item("yr_symd") & "")
                clR.Eymd = Trim(.Item("yr_eymd") & "")
                clR.skCode = Trim(.Item("yr_skcode") & "")
                clR.skName = Trim(.Item("yr_skname") & "")
                clR.Opinion = Trim(.Item("yr_opinion") & "")
                clR.HosKiho = Trim(.Item("yr_hoskiho") & "")
                clR.HosName = Trim(.Item("yr_hosname") & "")
                clR.HosJuso = Trim(.Item("yr_hosjuso") & "")
                clR.Daepyo = Trim(.Item("yr_hosdaepyo") & "")
                clR.DoctorName = Trim(.Item("yr_doctorName") & "")   '의사성명
                clR.Weibgu = Trim(.Item("yr_weibgu") & "")           '외래구분

                clR.Birth = Trim(.Item("wj_birthday") & "")

                ' The birthday is reformatted as 0000-00-00 and cleared if that is not a valid
                ' date; for example, "99999999" becomes "9999-99-99" and is blanked.
                If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then
                    clR.Birth = ""
                End If

                ' Age uses today as the reference date and keeps only the first three characters
                ' of the NaiGaesan result before Val.
                clR.Age = Val(Strings.Left(NaiGaesan(Now.ToString("yyyyMMdd"), clR.Jumin), 3))

                ' The seventh character of the number picks the sex. Odd digits give 남, and
                ' everything else gives 여, including an empty or short number.
                Sex = Mid(clR.Jumin, 7, 1)

                If Sex = "1" Or Sex = "3" Or Sex = "5" Or Sex = "7" Or Sex = "9" Then
                    clR.Sex = "남"
                Else
                    clR.Sex = "여"
                End If

                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")

                ' clR.Kwamok is read right after this call; the name lookup key is "16" followed
                ' by that value.
                DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                With claR

                    ' Conversion happens only when CertificateListExist returns False; the Reconv
                    ' and Addconv flags are passed into that check together with claR.clAuto.
                    If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, .clAuto, Addconv) = False Then
                        Try
                            ' The header is written through CLDataConv before any attribute, using
                            ' claR.clAuto.
                            CLDataConv(claR.clAuto)

                            CLADataConv("lb차트번호", clR.Chart, "")
                            CLADataConv("tx유형", clR.Yuhyung, "")
                            ' The number is shown split by the format; for example,
                            ' Val("1234567890") becomes "1234-567890".
                            CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                            CLADataConv("tx건강보험증번호", clR.Jungno, "")
                            CLADataConv("tx가입자또는세대주", clR.piboName, "")
                            CLADataConv("tx세대주주민번호", clR.piboJumin, "")
                            CLADataConv("tx수진자명", clR.Suname, "")
                            CLADataConv("lb주민번호", clR.Jumin, "")
                            CLADataConv("tt주소10", "주     소", "")
                            ' The postal code is wrapped in parentheses only when present; an
                            ' empty Post yields just the address.
                            CLADataConv("tx주소AREA", If(clR.Post = "", "", "(" & clR.Post & ")") & clR.Juso, "")
                            CLADataConv("tx전화번호", clR.Tel, "")
                            CLADataConv("ta상병명칭", clR.skName, "")
                            ' Tab-separated sickness codes become one code per line.
                            CLADataConv("ta상병코드", Join(Split(clR.skCode, vbTab), vbCrLf), "")
                            CLADataConv("dt진료기간", clR.Symd, "")
                            CLADataConv("dt진료기간1", clR.Eymd, "")
                            CLADataConv("tx진료기간", "", "")

                            ' Only Weibgu "1" or "2" writes a 진료구분 attribute; any other value
                            ' leaves it out.
                            Select Case clR.Weibgu
                                Case "1"
                                    CLADataConv("co진료구분", "1", "000")
                                Case "2"
                                    CLADataConv("co진료구분", "1", "001")
                            End Select

                            CLADataConv("ta의사소견", clR.Opinion, "")
                            CLADataConv("dt발행일", clR.Balhang, "")
                            CLADataConv("lb병원명칭", clR.HosName, "")
                            CLADataConv("lb병원요양기호", clR.Yoyangkiho, "")
                            CLADataConv("ta병원주소", clR.HosJuso, "")
                            CLADataConv("lb병원대표자", clR.Daepyo, "")
                            CLADataConv("tx의사성명", clR.DoctorName, "")
                            CLADataConv("txDocSign", "", "")

                        Catch ex As Exception
                            ' A failure is logged with form name, chart and number concatenated,
                            ' and the loop moves on to the next row.
                            ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                        End Try
                    End If


                End With

            End With
        Next

        ' Runs after the loop regardless of how many rows were converted.
        Call JindanListConv("30")

        dt = Nothing


        Return True

    End Function

    ''' <summary>
    ''' Writes the current sR values as one certificateso row for the given form and attribute. Only
    ''' DBEtc "3" and "4" build a statement.
    ''' </summary>
    Private Sub CSDataConv(ByVal Form As String, ByVal FormName As String, ByVal AttrCode As String, ByVal AttrName As String)

        Dim sSql01 As String = ""

        Dim sDupStr As String = ""

        Try

            Select Case WSREC.DBEtc
                Case "3"

                    ' REPLACE INTO removes any existing row with the same key and inserts the new
                    ' one.
                    sSql01 = " REPLACE INTO certificateso"
                    sSql01 = sSql01 & " ( cs_form , cs_formname , cs_attrcode , cs_attrname , cs_code , cs_name , cs_so , "
                    sSql01 = sSql01 & " cs_etc1 , cs_etc2 , cs_etc3 , cs_etc4 , cs_etc5 ) "
                    sSql01 = sSql01 & " VALUES ( "
                    sSql01 = sSql01 & " '" & Form & "' , '" & FormName & "' , '" & AttrCode & "' , '" & AttrName & "' , '" & MySqlHelper.EscapeString(sR.SoCode & "") & "' , '" & MySqlHelper.EscapeString(sR.SoName & "") & "' , '" & MySqlHelper.EscapeString(sR.SoMyung & "") & "' , "
                    sSql01 = sSql01 & " '' , '' , '' , '' , '' ) "

                Case "4"

                    ' The ON DUPLICATE KEY UPDATE clause text for certificateso comes from
                    ' DuplicateStringSeek rather than being written here.
                    sDupStr = DuplicateStringSeek(myCon, WSREC.DBDir, "certificateso")

                    sSql01 = " INSERT INTO certificateso "
                    sSql01 = sSql01 & " ( cs_form , cs_formname , cs_attrcode , cs_attrname , cs_code , cs_name , cs_so , "
                    sSql01 = sSql01 & " cs_etc1 , cs_etc2 , cs_etc3 , cs_etc4 , cs_etc5 ) "
                    sSql01 = sSql01 & " VALUES ( "
                    sSql01 = sSql01 & " '" & Form & "' , '" & FormName & "' , '" & AttrCode & "' , '" & AttrName & "' , '" & MySqlHelper.EscapeString(sR.SoCode & "") & "' , '" & MySqlHelper.EscapeString(sR.SoName & "") & "' , '" & MySqlHelper.EscapeString(sR.SoMyung & "") & "' , "
                    sSql01 = sSql01 & " '' , '' , '' , '' , '' ) "
                    sSql01 = sSql01 & " ON DUPLICATE KEY UPDATE "
                    sSql01 = sSql01 & sDupStr
            End Select

            My_EXECUTE(myCon, sSql01, WSREC.DBDir)

        Catch ex As Exception
            ' Errors are logged with the statement text and not rethrown, so JinConv continues
            ' with the next target.
            ErrLog("csp제증명Conv", "Frm제증명Conv.CSDataConv()", sSql01, True)
        End Try

    End Sub

End Class
