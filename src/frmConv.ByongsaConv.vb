' Converts stored soldier medical certificate records (병사용진단서, list code '04') into certificate
' list entries. It selects the matching jinlist rows, makes sure the form and its attributes are
' downloaded, then for each row loads the jnbyongsa detail joined with wj. It fills the shared
' record clR and writes each form field through CLADataConv. Row-level failures are logged and
' skipped. JindanListConv("04") runs once after the loop.
Imports Microsoft.VisualBasic.FileIO
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports cspModCommon                           '// talneTro 공통 모듈&클래스모듈 사용 Namespace
Imports cspModels                              '// talneTro 모델 사용 Namespace
Imports System.Runtime.InteropServices         '// api 컴포넌트 사용 Namespace
Imports System.ComponentModel

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False when no list rows are found, when the list query fails, or when the jnbyongsa
    ''' table is missing. Otherwise it returns True, even if some rows were skipped.
    ''' </summary>
    Private Function ByongsaConv() As Boolean
        '**************************************************************************************************
        '* 프로그램명: m병사용진단서
        '**************************************************************************************************
        Dim strSql As String = "", strSqL2 As String = ""
        Dim jl_rsTmp As DataTable = Nothing, wj_rsTmp As DataTable = Nothing
        Dim clCount As Integer
        Dim clCurrentCount As Integer = 0
        Dim Symd As String = "", Eymd As String = ""
        ' The date range is only used when chkTerm is checked; hyphens are stripped from both
        ' picker texts so they can be compared as plain digit strings in the BETWEEN below.
        If (Me.chkTerm.CheckState = CheckState.Checked) Then
            Symd = Replace$(Me.StartDate.Text, "-", "")
            Eymd = Replace$(Me.EndDate.Text, "-", "")
        End If

        Try
            strSql = " SELECT * FROM jinlist"
            strSql = strSql & " WHERE jl_gubun = '04' "
            ' Rows whose jl_dc is '1' are excluded. Sorting by jl_num DESC makes the newest
            ' numbers convert first.
            strSql = strSql & " AND jl_dc <> '1' "
            If (Me.chkTerm.CheckState = CheckState.Checked) Then
                strSql = strSql & " AND jl_ymd between '" & MySqlHelper.EscapeString(Symd) & "' AND '" & MySqlHelper.EscapeString(Eymd) & "' "
            End If
            strSql = strSql & " ORDER BY jl_num DESC "
            jl_rsTmp = My_SELECT(myCon, strSql, WSREC.DBDir)
        Catch ex As Exception
            ' On a query failure jl_rsTmp stays Nothing, so the check below ends the function with
            ' False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.ByongsaConv()", strSql, True)
        End Try
        '결과변수 존재 검사
        If (jl_rsTmp Is Nothing OrElse jl_rsTmp.Rows.Count = 0) Then
            jl_rsTmp = Nothing
            Return False
        End If

        ' clR is cleared once, not per row. Each iteration overwrites the fields it assigns, so
        ' Form, Version and Formname stay fixed for the whole run.
        CertificateListRecordClear(clR)
        With clR
            .Form = "0104"
            .Version = "20211105"
            .Formname = "병사용진단서"
        End With
        '//양식 MDB 다운로드
        If (TableExist(myCon, "", WSREC.DBDir, "jnbyongsa", False) = False) Then Return False
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If
        clCount = jl_rsTmp.Rows.Count
        For Each jl_Row As DataRow In jl_rsTmp.Rows
            ' DoEvents lets the status bar repaint during a long run.
            System.Windows.Forms.Application.DoEvents()
            clCurrentCount += 1
            Bar.Text = "병사용진단서 ( " & clCurrentCount & " / " & clCount & " ) " & Trim$(jl_Row("jl_num") & "") & " " & Trim$(jl_Row("jl_chart") & "") & " " & Trim$(jl_Row("jl_suname") & "")
            ' Progress is a rounded percentage, e.g. row 3 of 8 gives 37.5, which CLng rounds to
            ' 38.
            Bar.Value = CLng(clCurrentCount / clCount * 100)
            clR.Saup = Trim$(jl_Row("jl_saup") & "")
            clR.Num = Trim$(jl_Row("jl_num") & "")
            clR.Chart = Trim$(jl_Row("jl_chart") & "")
            clR.Suname = Trim$(jl_Row("jl_suname") & "")
            clR.Balhang = Trim$(jl_Row("jl_ymd") & "")
            clR.Jinchal = Trim$(jl_Row("jl_jinchal") & "") '진찰여부
            clR.Meonheo = Trim$(jl_Row("jl_meonheo") & "") '진찰의사
            clR.Username = Trim$(jl_Row("jl_inuser") & "") '///발행자
            Try
                ' Decryptsql adds a decrypted resident number column that is read back below as
                ' "jumin".
                strSqL2 = " SELECT *, " & Decryptsql("jnbyongsa_sujumin", "Jumin") & " FROM jnbyongsa"
                strSqL2 = strSqL2 & " INNER JOIN wj ON jnbyongsa_chartnum = wj_chart "
                strSqL2 = strSqL2 & " WHERE jnbyongsa_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
                wj_rsTmp = My_SELECT(myCon, strSqL2, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.ByongsaConv()", strSqL2, True)
                ' A failed detail query is logged and only this row is skipped.
                Continue For
            End Try
            ' A list row with no joined detail produces no certificate. When several rows match,
            ' only the first is used.
            If (wj_rsTmp.Rows.Count = 0) Then Continue For
            Dim wj_Row As DataRow = wj_rsTmp.Rows(0)
            With clR
                .Yuhyung = Trim$(wj_Row("jnbyongsa_yuhyung") & "")
                .Jumin = DecryptValue(Trim$(wj_Row("jumin") & ""), WSREC.Setup237)
                .Birth = Trim$(wj_Row("wj_birthday") & "")
                ' The birthday is kept only if its numeric value formats to a valid date, e.g.
                ' 19900115 becomes 1990-01-15 and is kept; anything unparsable is cleared.
                If (IsDate(Format$(Val(clR.Birth), "0000-00-00")) = False) Then
                    .Birth = ""
                End If
                ' Only the first three characters of the NaiGaesan result are parsed, and Val
                ' drops leading zeros, e.g. "034" becomes "34".
                .Age = CStr(Val(Strings.Left(NaiGaesan(Now.ToString("yyyyMMdd"), clR.Jumin), 3)))
                ' An odd seventh character of the resident number gives 남. Any other value,
                ' including an empty or short number, falls to 여.
                Select Case (Mid$(clR.Jumin, 7, 1))
                    Case "1", "3", "5", "7", "9"
                        .Sex = "남"
                    Case Else
                        .Sex = "여"
                End Select
                .Tel = Trim$(wj_Row("jnbyongsa_sutel") & "")
                .Post = Trim$(wj_Row("jnbyongsa_supost") & "")
                .Juso = Trim$(wj_Row("jnbyongsa_subunji") & "")
                .Ymd = Trim$(wj_Row("jnbyongsa_ymd") & "")
                .DoctorName = Trim$(wj_Row("jnbyongsa_doctorname") & "")
                .Yoyangkiho = HosInfoSeek(.Saup, "001")
                .SaupNo = HosInfoSeek(.Saup, "007")
                ' The hospital name joins two HosInfoSeek values with a space.
                .HosName = HosInfoSeek(.Saup, "003") & " " & HosInfoSeek(.Saup, "004")
                .Daepyo = HosInfoSeek(.Saup, "006")
                .HosPost = HosInfoSeek(.Saup, "011")
                .HosJuso = HosInfoSeek(.Saup, "012")
                .HosTel = HosInfoSeek(.Saup, "008")
                .HosFax = HosInfoSeek(.Saup, "009")
                ' DocInfoSeek receives Kwamok, and KwamokName is looked up right after, prefixed
                ' with "16".
                DocInfoSeek(.Meonheo, .Balhang, .Saup, .DoctorName, .Kwamok, .License, .Jongbl)
                .KwamokName = ktMyungSeek("16" & .Kwamok)
            End With
            '//제증명 등록여부 확인
            If (CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False) Then
                Try
                    ' The auto key from claR is registered first, and every CLADataConv call below
                    ' uses it.
                    CLDataConv(claR.clAuto)
                    CLADataConv("lb차트번호", clR.Chart, "")
                    CLADataConv("tx유형", clR.Yuhyung, "")
                    ' The number is padded into a fixed mask, e.g. 2021000015 becomes
                    ' "2021-000015".
                    CLADataConv("lb연번호", Format$(Val(clR.Num), "0000-000000"), "")
                    CLADataConv("tx수진자명", clR.Suname, "")
                    CLADataConv("lb주민번호", clR.Jumin, "")
                    ' This writes a fixed spaced caption, not patient data.
                    CLADataConv("tt주소", "주             소", "")
                    CLADataConv("tx우편번호", clR.Post, "")
                    CLADataConv("tx주소", clR.Juso, "")
                    CLADataConv("tx직업", Trim$(wj_Row("jnbyongsa_sujikup") & ""), "")
                    CLADataConv("lb성별", clR.Sex, "")
                    CLADataConv("ta상병명칭", Trim$(wj_Row("jnbyongsa_byongname") & ""), "")
                    CLADataConv("dt발병일", Trim$(wj_Row("jnbyongsa_balymd") & ""), "")
                    CLADataConv("dt초진일", Trim$(wj_Row("jnbyongsa_chojin") & ""), "")
                    CLADataConv("tx발병장소", Trim$(wj_Row("jnbyongsa_jangso") & ""), "")
                    CLADataConv("ta발병의원인", Trim$(wj_Row("jnbyongsa_cause") & ""), "")
                    CLADataConv("ta증상에대한소견", Trim$(wj_Row("jnbyongsa_views") & ""), "")
                    CLADataConv("ta치료소견", Trim$(wj_Row("jnbyongsa_chiryo") & ""), "")
                    CLADataConv("ta운동능력", Trim$(wj_Row("jnbyongsa_exercise") & ""), "")
                    ' jnbyongsa_gigan selects exactly one of the four co치료기간 options (000–003) to
                    ' "1" and sets the rest to "0". The term text goes to tx치료기간 for "0" and to
                    ' tx치료기간2 for "3", and the other text field is blanked. Values outside "0"–"3"
                    ' write none of these fields.
                    If (Trim$(wj_Row("jnbyongsa_gigan") & "") = "0") Then
                        CLADataConv("co치료기간", "1", "000")
                        CLADataConv("co치료기간", "0", "001")
                        CLADataConv("co치료기간", "0", "002")
                        CLADataConv("co치료기간", "0", "003")
                        CLADataConv("tx치료기간", Trim$(wj_Row("jnbyongsa_term") & ""), "")
                        CLADataConv("tx치료기간2", "", "")
                    ElseIf (Trim$(wj_Row("jnbyongsa_gigan") & "") = "1") Then
                        CLADataConv("co치료기간", "0", "000")
                        CLADataConv("co치료기간", "1", "001")
                        CLADataConv("co치료기간", "0", "002")
                        CLADataConv("co치료기간", "0", "003")
                        CLADataConv("tx치료기간", "", "")
                        CLADataConv("tx치료기간2", "", "")
                    ElseIf (Trim$(wj_Row("jnbyongsa_gigan") & "") = "2") Then
                        CLADataConv("co치료기간", "0", "000")
                        CLADataConv("co치료기간", "0", "001")
                        CLADataConv("co치료기간", "1", "002")
                        CLADataConv("co치료기간", "0", "003")
                        CLADataConv("tx치료기간", "", "")
                        CLADataConv("tx치료기간2", "", "")
                    ElseIf (Trim$(wj_Row("jnbyongsa_gigan") & "") = "3") Then
                        CLADataConv("co치료기간", "0", "000")
                        CLADataConv("co치료기간", "0", "001")
                        CLADataConv("co치료기간", "0", "002")
                        CLADataConv("co치료기간", "1", "003")
                        CLADataConv("tx치료기간2", Trim$(wj_Row("jnbyongsa_term") & ""), "")
                        CLADataConv("tx치료기간", "", "")
                    End If
                    CLADataConv("tx기타치료기간", Trim$(wj_Row("jnbyongsa_kita") & ""), "")
                    CLADataConv("ta향후치료소견", Trim$(wj_Row("jnbyongsa_affterviews") & ""), "")
                    CLADataConv("ta치료후소견", Trim$(wj_Row("jnbyongsa_affterchiryo") & ""), "")
                    CLADataConv("tx검사항목", Trim$(wj_Row("jnbyongsa_checklist") & ""), "")
                    CLADataConv("dt검사일", Trim$(wj_Row("jnbyongsa_ymd") & ""), "")
                    ' The hospital name is the only field written through the array variant.
                    CLADataConvArray("lb병원명칭", clR.HosName, "")
                    CLADataConv("lb병원전화번호", clR.HosTel, "")
                    CLADataConv("ta병원주소", clR.HosJuso, "")
                    CLADataConv("tx의사면허번호", clR.Meonheo, "")
                    CLADataConv("tx의사과목", clR.KwamokName, "")
                    CLADataConv("tx의사성명", clR.DoctorName, "")
                    CLADataConv("dt발행일", clR.Balhang, "")
                    ' Signature and seal fields are written as empty strings.
                    CLADataConv("txDocSign", "", "")
                    CLADataConv("tx병원직인", "", "")
                Catch ex As Exception
                    ' The log key is form, chart and number concatenated. The loop continues with
                    ' the next row.
                    ErrLog("csp제증명Conv", "제증명변환오류", clR.Form & clR.Chart & clR.Num, True)
                End Try
            End If
        Next
        ' This runs once after all rows, with the same '04' code used to filter jinlist.
        JindanListConv("04")

        jl_rsTmp = Nothing
        wj_rsTmp = Nothing
        Return True
    End Function

End Class
