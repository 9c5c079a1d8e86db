' Converts list entries with jl_gubun '22' into certificate records for form "0402". It picks the
' entries, newest number first, optionally limited to a date range. Each entry is joined to its
' engborn and wj rows. The shared clR record is filled from list, patient and hospital data.
' Entries that CertificateListExist reports are skipped. The others get a header through
' CLDataConv and one CLADataConv call per form field. JindanListConv("22") runs last, after every
' entry.
Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits Global.DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False when no list rows match or the engborn table is absent; otherwise returns True
    ''' once the loop ends, even if single rows failed and were logged.
    ''' </summary>
    Private Function EngBornConv() As Boolean
        Dim sSql As String = ""
        Dim dt1 As DataTable = Nothing
        Dim sSql1 As String = ""
        Dim dt2 As DataTable = Nothing
        Dim EngBornCount As Integer
        Dim BarCount = 0
        Dim TermSymd As String = ""
        Dim TermEymd As String = ""

        ' Hyphens are stripped, so a YYYY-MM-DD text becomes YYYYMMDD, the text form that the
        ' BETWEEN filter compares jl_ymd against.
        If chkTerm.CheckState = CheckState.Checked Then
            TermSymd = Replace(StartDate.Text, "-", "")
            TermEymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            sSql = " SELECT * FROM jinlist"
            sSql = sSql & " WHERE jl_gubun = '22' "
            sSql = sSql & " AND jl_dc <> '1' "

            If chkTerm.CheckState = CheckState.Checked Then
                sSql = sSql & " AND jl_ymd between '" & TermSymd & "' AND '" & TermEymd & "' "
            End If

            sSql = sSql & " ORDER BY jl_num DESC "
            dt1 = My_SELECT(myCon, sSql, WSREC.DBDir)
        Catch ex As Exception
            ' A failed query leaves dt1 as Nothing, so the check below returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.EngBornConv()", sSql, True)
        End Try

        If dt1 Is Nothing OrElse dt1.Rows.Count = 0 Then
            dt1 = Nothing
            Return False
        End If

        ' clR is cleared once before the loop, not per row; each row overwrites only the fields it
        ' assigns.
        CertificateListRecordClear(clR)
        clR.Form = "0402"
        clR.Version = "20211105"
        clR.Formname = "영문출생증명서"

        ' This check comes after the form identity is set and before any download, so a missing
        ' engborn table ends the run with nothing converted.
        If Not TableExist(myCon, "", WSREC.DBDir, "engborn", False) Then
            Return False
        End If

        ' Form attributes are fetched only when the form download reports success.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        EngBornCount = dt1.Rows.Count

        For Each dr1 As DataRow In dt1.Rows
            ' DoEvents lets the progress bar repaint and the form stay responsive during a long
            ' loop.
            Application.DoEvents()
            BarCount = BarCount + 1
            Bar.Text = "영문출생증명서 ( " & BarCount & " / " & EngBornCount & " ) " & Trim(dr1("jl_num") & "") & " " & Trim(dr1("jl_chart") & "") & " " & Trim(dr1("jl_suname") & "")
            ' Math.Round rounds halves to even, so row 1 of 8 gives 12.5, which shows as 12.
            Bar.Value = Math.Round((BarCount / EngBornCount) * 100)

            clR.Saup = Trim(dr1("jl_saup") & "")
            clR.Num = Trim(dr1("jl_num") & "")
            clR.Chart = Trim(dr1("jl_chart") & "")
            clR.Suname = Trim(dr1("jl_suname") & "")
            clR.Balhang = Trim(dr1("jl_ymd") & "")
            clR.Jinchal = Trim(dr1("jl_jinchal") & "")
            clR.Meonheo = Trim(dr1("jl_meonheo") & "")

            Try
                ' The second Decryptsql argument names the extra column read below as
                ' dr2("jumin"); DataRow lookups ignore case.
                sSql1 = " SELECT *, " & Decryptsql("wj_jumin", "Jumin") & "  FROM engborn"
                sSql1 = sSql1 & " INNER JOIN wj ON eborn_chartnum = wj_chart "
                sSql1 = sSql1 & " WHERE eborn_num = '" & clR.Num & "' "
                dt2 = My_SELECT(myCon, sSql1, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.EngBornConv()", sSql1, True)
                ' A failed lookup skips only this entry; the loop goes on.
                Continue For
            End Try

            ' Only the first joined row is used; an entry with no engborn row is passed over
            ' without a log.
            If dt2.Rows.Count <> 0 Then
                Dim dr2 As DataRow = dt2.Rows(0)

                clR.Yuhyung = Trim(dr2("eborn_yuhyung") & "")

                clR.Jumin = DecryptValue(Trim(dr2("jumin") & ""), WSREC.Setup237)
                clR.Birth = Trim(dr2("eborn_motherborn") & "")
                ' The mother's birth value is kept only if its numeric value, formatted as
                ' 0000-00-00, is a date, e.g. eight digits YYYYMMDD; an empty value gives
                ' 0000-00-00, so wj_birthday is used.
                If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                    clR.Birth = Trim(dr2("wj_birthday") & "")
                End If
                ' Val reads only the numeric start of NaiGaesan's first three characters.
                clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                ' Odd digits in the seventh character of the decrypted Jumin give "M"; anything
                ' else, including an empty value, gives "F".
                Dim Sex As String = Mid(clR.Jumin, 7, 1)
                Select Case Sex
                    Case "1", "3", "5", "7", "9"
                        clR.Sex = "M"
                    Case Else
                        clR.Sex = "F"
                End Select
                clR.Tel = Trim(dr2("eborn_tel") & "")
                clR.Post = Trim(dr2("eborn_motherpost") & "")
                clR.Juso = Trim(dr2("eborn_motherjuso") & "")
                clR.Ymd = Trim(dr2("eborn_ymd") & "")
                clR.DoctorName = Trim(dr2("eborn_doctorname") & "")

                ' All hospital fields come from HosInfoSeek codes for this row's saup; the name
                ' joins codes 003 and 004 with a space.
                clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                clR.HosPost = HosInfoSeek(clR.Saup, "011")
                clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                clR.HosTel = HosInfoSeek(clR.Saup, "008")
                clR.HosFax = HosInfoSeek(clR.Saup, "009")
                clR.Username = Trim(dr2("eborn_user") & "")

                DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                ' The key is "16" followed by clR.Kwamok as it stands after DocInfoSeek.
                clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

                ' claR.clAuto is passed here and then given to CLDataConv, so this check must come
                ' first.
                If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then
                    Continue For
                End If
                Try
                    CLDataConv(claR.clAuto)
                    ' Val then the mask turns "123" into "0000-000123".
                    CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                    CLADataConv("tx출생아성명", Trim(dr2("eborn_babyname") & ""), "")

                    ' F flags option 000 and M flags option 001; any other gender value writes
                    ' neither option.
                    If Trim(dr2("eborn_gender") & "") = "F" Then
                        CLADataConv("co성별", "1", "000")
                        CLADataConv("co성별", "0", "001")
                    Else
                        If Trim(dr2("eborn_gender") & "") = "M" Then
                            CLADataConv("co성별", "0", "000")
                            CLADataConv("co성별", "1", "001")
                        End If
                    End If

                    CLADataConv("nm영문몸무게", Trim(dr2("eborn_weight") & ""), "")
                    CLADataConv("ttHomeAddress2", "Home Address :", "")
                    CLADataConv("tx우편번호", clR.Post, "")

                    CLADataConv("tx주소AREA", clR.Juso, "")
                    CLADataConv("dt영문출생일", clR.Ymd, "")
                    If Trim(dr2("eborn_hm") & "") <> "" Then
                        CLADataConv("dt영문출생시간", Trim(dr2("eborn_hm") & ""), "")
                    Else
                        CLADataConv("dt영문출생시간", "", "")
                    End If
                    CLADataConv("tx전화번호", clR.Tel, "")

                    CLADataConv("tx병원명칭", Trim(dr2("eborn_palce") & ""), "")

                    CLADataConv("tx수진자명", clR.Suname, "")
                    CLADataConv("dt영문생년월일1", clR.Birth, "")
                    CLADataConv("tx출생장소", Trim(dr2("eborn_motherpalce") & ""), "")
                    CLADataConv("tx부성명", Trim(dr2("eborn_fathername") & ""), "")
                    CLADataConv("dt영문부생년월일", Trim(dr2("eborn_fatherborn") & ""), "")
                    CLADataConv("tx출생장소1", Trim(dr2("eborn_fatherpalce") & ""), "")
                    CLADataConv("ta치료소견", Trim(dr2("eborn_physician") & ""), "")
                    CLADataConv("dt영문발행일1", clR.Balhang, "")
                    CLADataConv("tx의사면허번호", clR.Meonheo, "")
                    CLADataConv("tx의사성명Eng", clR.DoctorName, "")
                    CLADataConv("lb병원명칭", clR.HosName, "")
                    CLADataConv("ta병원주소", clR.HosJuso, "")
                    CLADataConv("lb병원팩스번호", clR.HosFax, "")
                    CLADataConv("lb병원이메일주소", Trim(dr2("eborn_email") & ""), "")
                    CLADataConv("lb병원전화번호", clR.HosTel, "")
                    CLADataConv("tx병원직인", "", "")
                Catch ex As Exception
                    ' The log key joins form name, chart and number; the loop then moves to the
                    ' next entry.
                    ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                End Try
            End If
        Next

        ' Runs once after all rows, whatever each row's outcome, with the same '22' code as the
        ' list query.
        Call JindanListConv("22")
        dt1 = Nothing
        dt2 = Nothing
        Return True
    End Function

End Class
