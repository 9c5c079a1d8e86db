' Converts surgery-confirmation records into certificate-list entries. It first reads jinlist rows
' with gubun '08' that are not flagged jl_dc = '1', optionally limited to the chosen date range.
' For each row it loads the matching susul record joined to wj and fills the shared clR record
' from the row, the patient and the hospital lookups. When CertificateListExist reports no
' existing entry, it writes each form field through CLADataConv. JindanListConv("08") runs once at
' the end, and the function returns False only when there is nothing to convert or the susul table
' is absent.
Imports MySql.Data.MySqlClient
Imports cspModCommon.modCommon
Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function SusulConv() As Boolean

        Dim SQL As String = ""
        Dim SuInfRs As DataTable = Nothing
        Dim SuWjSql As String = ""
        Dim rsWj As DataTable = Nothing
        Dim RowCnt As Integer
        Dim RowNum As Integer = 0
        Dim STYY As String = ""
        Dim ETYY As String = ""
        Dim sujong As String = ""
        Dim jilbyngym As String = ""

        ' Hyphens are stripped so the dates match jl_ymd in digit-only form inside the BETWEEN
        ' below; unless chkTerm is checked, both stay empty and unused.
        If chkTerm.CheckState = CheckState.Checked Then
            STYY = Replace(StartDate.Text, "-", "")
            ETYY = Replace(EndDate.Text, "-", "")
        End If

        Try
            SQL = " SELECT * FROM jinlist"
            SQL = SQL & " WHERE jl_gubun = '08' "
            SQL = SQL & " AND jl_dc <> '1' "

            ' The range filter is added only when the same checkbox is set, so an unchecked box
            ' converts every matching row.
            If chkTerm.CheckState = CheckState.Checked Then
                SQL = SQL & " AND jl_ymd between '" & MySqlHelper.EscapeString(STYY) & "' AND '" & MySqlHelper.EscapeString(ETYY) & "' "
            End If

            ' Rows are processed from the highest jl_num downward.
            SQL = SQL & " ORDER BY jl_num DESC "
            SuInfRs = My_SELECT(myCon, SQL, WSREC.DBDir)
        Catch ex As Exception
            ' A failed query leaves SuInfRs as Nothing, and the check below then ends the function
            ' with False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.SusulConv()", SQL, True)
        End Try

        If SuInfRs Is Nothing OrElse SuInfRs.Rows.Count = 0 Then
            SuInfRs = Nothing
            SusulConv = False
            Exit Function
        End If

        ' clR is cleared once and reused for every row, so each field a row needs must be
        ' reassigned inside the loop.
        CertificateListRecordClear(clR)
        clR.Form = "0304"
        clR.Version = "20211105"
        clR.Formname = "수술확인서"

        ' Returns before any form download or row work when the susul table is missing.
        If TableExist(myCon, "", WSREC.DBDir, "susul", False) = False Then
            Return False
        End If

        ' Field attributes are fetched only when the form download itself returns True.
        If FormDownLoad(clR.Form, clR.Version) Then FormAttrDownLoad(clR.Form, clR.Version)

        RowCnt = SuInfRs.Rows.Count

        For Each rw As DataRow In SuInfRs.Rows
            ' DoEvents lets the progress text and bar repaint while this long loop runs on the UI
            ' thread.
            Application.DoEvents()
            RowNum += 1
            Bar.Text = "수술확인서 ( " & RowNum & " / " & RowCnt & " ) " & Trim(rw("jl_num") & "") & " " & Trim(rw("jl_chart") & "") & " " & Trim(rw("jl_suname") & "")
            ' CInt rounds to the nearest whole number; for example, row 2 of 3 gives 66.67, which
            ' becomes 67, and the last row always gives 100.
            Bar.Value = CInt(RowNum / RowCnt * 100)
            clR.Saup = Trim(rw("jl_saup") & "")
            clR.Num = Trim(rw("jl_num") & "")
            clR.Chart = Trim(rw("jl_chart") & "")
            clR.Suname = Trim(rw("jl_suname") & "")
            clR.Balhang = Trim(rw("jl_ymd") & "")
            clR.Jinchal = Trim(rw("jl_jinchal") & "")
            clR.Meonheo = Trim(rw("jl_meonheo") & "")
            clR.Username = Trim(rw("jl_inuser") & "")

            Try
                ' The Decryptsql expression supplies the column read back below as "jumin", which
                ' DecryptValue then decodes with WSREC.Setup237.
                SuWjSql = " SELECT *, " & Decryptsql("susul_sujumin", "Jumin") & "  FROM susul"
                SuWjSql = SuWjSql & " INNER JOIN wj ON susul_chartnum = wj_chart "
                SuWjSql = SuWjSql & " WHERE susul_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                rsWj = My_SELECT(myCon, SuWjSql, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.SusulConv()", SuWjSql, True)
                ' A row whose detail query throws is logged and skipped, so no entry is written
                ' for it.
                Continue For
            End Try

            ' Rows with no joined susul/wj record are skipped silently.
            If rsWj.Rows.Count <> 0 Then
                With rsWj.Rows(0)
                    clR.Yuhyung = Trim(.Item("susul_yuhyung") & "")
                    clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                    clR.Birth = Trim(.Item("wj_birthday") & "")

                    ' Val keeps only the leading digits before formatting; a valid eight-digit
                    ' value becomes a dashed date that IsDate accepts, while text such as "abc"
                    ' becomes 0, formats as "0000-00-00", fails the check and is cleared.
                    If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                        clR.Birth = ""
                    End If
                    ' Only the first three characters of the NaiGaesan result are parsed, and Val
                    ' stops at the first non-digit.
                    clR.Age = Val(Strings.Left(NaiGaesan(Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                    ' The seventh character of the decrypted number decides sex: odd digits give
                    ' "남", and any other value, including an empty one, gives "여".
                    sujong = Mid$(clR.Jumin, 7, 1)
                    If sujong = "1" OrElse sujong = "3" OrElse sujong = "5" OrElse sujong = "7" OrElse sujong = "9" Then
                        clR.Sex = "남"
                    Else
                        clR.Sex = "여"
                    End If
                    clR.Tel = Trim(.Item("susul_sutel") & "")
                    clR.Post = Trim(.Item("susul_supost") & "")
                    clR.Juso = Trim(.Item("susul_subunji") & "")
                    clR.Ymd = Trim(.Item("susul_ymd") & "")
                    clR.DoctorName = Trim(.Item("susul_doctorname") & "")
                    ' Hospital details are looked up for each row by the row's saup code, so
                    ' different saup codes can yield different hospital data in one run.
                    clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                    clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                    clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                    clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                    clR.HosPost = HosInfoSeek(clR.Saup, "011")
                    clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                    clR.HosTel = HosInfoSeek(clR.Saup, "008")
                    clR.HosFax = HosInfoSeek(clR.Saup, "009")

                    ' Any gubun other than "0", including an empty one, gives "중임"; the value is
                    ' written to cb입원확인여부.
                    If Trim(.Item("susul_gubun") & "") = "0" Then
                        jilbyngym = "하였음"
                    Else
                        jilbyngym = "중임"
                    End If

                    ' sujong now holds the form title rather than the sex digit, and this is the
                    ' value written to txtitle.
                    If Trim(.Item("susul_etc1") & "") = "1" Then
                        sujong = "시  술  확  인  서"
                    Else
                        sujong = "수  술  확  인  서"
                    End If
                    DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                    clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)
                    ' A False result means no entry exists yet for this saup, form and number, so
                    ' the fields are written; otherwise the row is skipped.
                    If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then

                        Try

                            CLDataConv(claR.clAuto)
                            CLADataConv("lb차트번호", clR.Chart, "")
                            ' The number is zero-padded around a literal hyphen; for example,
                            ' 2021000123 becomes "2021-000123" and 123 becomes "0000-000123".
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
                            ' The two co상병 options are set as a mutually exclusive pair; a check
                            ' value other than "0" or "1" leaves both unwritten.
                            If Trim(.Item("susul_check") & "") = "0" Then
                                CLADataConv("co상병", "1", "000")
                                CLADataConv("co상병", "0", "001")
                            ElseIf Trim(.Item("susul_check") & "") = "1" Then
                                CLADataConv("co상병", "0", "000")
                                CLADataConv("co상병", "1", "001")
                            End If
                            CLADataConv("ta상병명칭", Trim(.Item("susul_byongname") & ""), "")
                            ' All ten code columns are joined with CRLF even when empty, so a
                            ' record with only the first code still carries nine trailing line
                            ' breaks.
                            CLADataConv("ta상병코드", Trim(.Item("susul_skcode1") & "") & vbCrLf & Trim(.Item("susul_skcode2") & "") & vbCrLf & Trim(.Item("susul_skcode3") & "") & vbCrLf & Trim(.Item("susul_skcode4") & "") & vbCrLf & Trim(.Item("susul_skcode5") & "") & vbCrLf & Trim(.Item("susul_skcode6") & "") & vbCrLf & Trim(.Item("susul_skcode7") & "") & vbCrLf & Trim(.Item("susul_skcode8") & "") & vbCrLf & Trim(.Item("susul_skcode9") & "") & vbCrLf & Trim(.Item("susul_skcode10") & ""), "")
                            ' The caption for the date field depends on WSREC.Setup205 being
                            ' exactly "Y".
                            If WSREC.Setup205 = "Y" Then
                                CLADataConv("tx수술일자진단일", "수 술 일 자", "")
                            Else
                                CLADataConv("tx수술일자진단일", "진 단 일", "")
                            End If
                            CLADataConv("dt수술일", Trim(.Item("susul_ymd") & ""), "")
                            CLADataConv("tx수술코드", Trim(.Item("susul_opcode") & ""), "")
                            CLADataConv("tx수술명칭", Trim(.Item("susul_opname") & ""), "")
                            CLADataConv("ta치료소견", Trim(.Item("susul_chiryo") & ""), "")
                            CLADataConv("dt입원일", Trim(.Item("susul_fromib") & ""), "")
                            CLADataConv("dt퇴원일", Trim(.Item("susul_toib") & ""), "")
                            CLADataConv("dt통원시작일", Trim(.Item("susul_fromtong") & ""), "")
                            CLADataConv("dt통원종료일", Trim(.Item("susul_totong") & ""), "")
                            CLADataConv("tx통원일수", "", "")
                            CLADataConv("tx비고", Trim(.Item("susul_bigo") & ""), "")
                            If Trim(.Item("susul_yongdo") & "") <> "" Then
                                ' The first two characters of susul_yongdo are appended to "42" to
                                ' form the lookup key; an empty value writes an empty cb용도 instead
                                ' of doing a lookup.
                                CLADataConv("cb용도", ktMyungSeek("42" & Strings.Left(Trim(.Item("susul_yongdo") & ""), 2)), "")
                            Else
                                CLADataConv("cb용도", "", "")
                            End If
                            CLADataConv("dt발행일", clR.Balhang, "")
                            CLADataConv("lb병원명칭", clR.HosName, "")
                            CLADataConv("ta병원주소", clR.HosJuso, "")
                            CLADataConv("lb병원전화번호", clR.HosTel, "")
                            CLADataConv("lb병원팩스번호", clR.HosFax, "")
                            CLADataConv("tx의사면허번호", clR.Meonheo, "")
                            CLADataConv("tx의사성명", clR.DoctorName, "")
                            CLADataConv("txDocSign", "", "")
                            CLADataConv("tx병원직인", "", "")
                            CLADataConv("cb입원확인여부", jilbyngym, "")
                            CLADataConv("txtitle", sujong, "")

                        Catch ex As Exception
                            ' A failure while writing fields is logged with the form name, chart
                            ' number and certificate number run together, and the loop then moves
                            ' on.
                            ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                        End Try
                    Else
                        Continue For
                    End If

                End With
            End If
        Next

        ' Runs once after all rows, using the same "08" code that filtered jinlist.
        JindanListConv("08")

        SuInfRs = Nothing
        rsWj = Nothing

        ' True is returned even when every row was skipped or already existed.
        SusulConv = True

    End Function

End Class
