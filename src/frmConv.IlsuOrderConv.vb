' Moves extension-application records from the jinlist and ilsuorder tables into certificate
' entries for form "0901", optionally limited to the date range chosen on the form. IlsuOrderConv
' reads the matching jinlist rows and fills the shared clR record from each one. It then joins
' ilsuorder to wj to get the patient, insurance and reason data. Each row not already converted is
' written through CLDataConv and then a series of CLADataConv field calls. JindanListConv runs
' once after the loop.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports System.ComponentModel

Imports cspModCommon.modCommon
Imports cspModels
Imports cspVarSetup.VarSetup
Imports cspModels.Models

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function IlsuOrderConv() As Boolean
        Dim Sql As String = ""
        Dim myDt As DataTable = Nothing
        Dim mySql As String = ""
        Dim wjdt As DataTable = Nothing

        Dim Icount As Integer
        Dim oDr As DataRow
        Dim jDr As DataRow
        Dim i As Integer = 0

        Dim tmpStr As String = ""
        Dim sYmd As String = ""
        Dim eYmd As String = ""

        ' The date range only applies when chkTerm is checked; dashes are stripped so text like
        ' YYYY-MM-DD compares as YYYYMMDD against jl_ymd.
        If chkTerm.CheckState = CheckState.Checked Then
            sYmd = Replace(StartDate.Text, "-", "")
            eYmd = Replace(EndDate.Text, "-", "")
        End If

        Try
            Sql = " SELECT * FROM jinlist"
            Sql &= " WHERE jl_gubun = '13' "
            Sql &= " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                Sql &= " AND jl_ymd between '" & Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(sYmd & "") & "' AND '" & Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(eYmd & "") & "' "
            End If
            ' Rows are read newest number first, so progress and conversion run from the highest
            ' jl_num down.
            Sql &= " ORDER BY jl_num DESC "

            myDt = My_SELECT(myCon, Sql, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.IlsuOrderConv()", Sql, True)
        End Try

        ' A failed query (myDt left Nothing) and an empty result both end the conversion with
        ' False before anything is written.
        If myDt Is Nothing OrElse myDt.Rows.Count = 0 Then
            myDt = Nothing
            Return False
        End If


        ' clR is cleared once and then reused for every row, so each iteration overwrites only the
        ' fields it assigns.
        CertificateListRecordClear(clR)
        clR.Form = "0901"
        clR.Version = "19950102"
        clR.Formname = "의급연장신청서"

        ' Without an ilsuorder table there is nothing to join, so the whole conversion stops with
        ' False.
        If TableExist(myCon, "", WSREC.DBDir, "ilsuorder", False) = False Then Return False

        ' The form's attributes are only downloaded when the form download itself reports success.
        If FormDownLoad(clR.Form, clR.Version) = True Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        Icount = myDt.Rows.Count
        For Each oDr In myDt.Rows
            ' DoEvents lets the progress bar repaint during a long loop; for example, row 3 of 12
            ' shows 3 / 12 * 100 = 25.
            Application.DoEvents()

            i = i + 1
            Bar.Text = "의급연장신청서 ( " & i & " / " & Icount & " ) " & Trim(oDr("jl_num") & "") & " " & Trim(oDr("jl_chart") & "") & " " & Trim(oDr("jl_suname") & "")
            Bar.Value = i / Icount * 100

            clR.Saup = Trim(oDr("jl_saup") & "")
            clR.Num = Trim(oDr("jl_num") & "")
            clR.Chart = Trim(oDr("jl_chart") & "")
            clR.Suname = Trim(oDr("jl_suname") & "")
            clR.Balhang = Trim(oDr("jl_ymd") & "")
            clR.Jinchal = Trim(oDr("jl_jinchal") & "")
            clR.Meonheo = Trim(oDr("jl_meonheo") & "")
            clR.Username = Trim(oDr("jl_inuser") & "")

            Try
                ' The Decryptsql expressions are named Jumin and hjumin, and the code reads them
                ' back below as jumin and hjumin.
                mySql = " SELECT *, " & Decryptsql("sujumin", "Jumin") & ", " & Decryptsql("hostjumin", "hjumin") & " FROM ilsuorder"
                mySql &= " INNER JOIN wj ON chartnum = wj_chart "
                mySql &= " WHERE num = '" & Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(clR.Num) & "' "
                wjdt = My_SELECT(myCon, mySql, WSREC.DBDir)

            Catch ex As System.Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.IlsuOrderConv()", mySql, True)
                ' A failed detail query is logged, and that jinlist row is skipped without
                ' stopping the loop.
                Continue For
            End Try

            If wjdt.Rows.Count = 0 Then Continue For
            ' Only the first joined row is used, even if several share the same num.
            jDr = wjdt.Rows(0)

            clR.Jumin = DecryptValue(Trim(jDr("jumin") & ""), WSREC.Setup237)
            clR.Birth = Trim(jDr("wj_birthday") & "")
            ' The birthday is kept only if its numeric value, shaped as 0000-00-00, parses as a
            ' date; otherwise it is blanked.
            If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then clR.Birth = ""


            ' Age is the numeric value of the first three characters returned by NaiGaesan for
            ' today and the decrypted Jumin.
            clR.Age = Val(Strings.Left(NaiGaesan(Now.ToString("yyyyMMdd"), clR.Jumin), 3))

            ' The seventh character decides sex: odd digits 1, 3, 5, 7 and 9 give "남", and
            ' anything else, including an empty or short Jumin, gives "여".
            tmpStr = Mid(clR.Jumin, 7, 1)
            If tmpStr = "1" OrElse tmpStr = "3" OrElse tmpStr = "5" OrElse tmpStr = "7" OrElse tmpStr = "9" Then
                clR.Sex = "남"
            Else
                clR.Sex = "여"
            End If


            clR.Tel = Trim(jDr("tel") & "")
            clR.Juso = Trim(jDr("juso") & "")

            clR.DoctorName = Trim(jDr("doctorname") & "")
            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
            clR.SaupNo = HosInfoSeek(clR.Saup, "007")
            clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")
            clR.HosPost = HosInfoSeek(clR.Saup, "011")
            clR.HosJuso = HosInfoSeek(clR.Saup, "012")
            clR.HosTel = HosInfoSeek(clR.Saup, "008")
            clR.HosFax = HosInfoSeek(clR.Saup, "009")

            ' DocInfoSeek receives clR.Kwamok, License and Jongbl, and Kwamok is read straight
            ' afterwards to look up the department name with the "16" prefix.
            Call DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)

            clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

            ' Conversion only happens when CertificateListExist returns False, so rows that
            ' already exist are passed over according to Reconv and Addconv.
            If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                Try

                    ' The list entry is written first under claR.clAuto, and the attribute calls
                    ' that follow attach their values to it.
                    CLDataConv(claR.clAuto)

                    ' The number is zero-padded into the serial layout, so num 123 becomes
                    ' "0000-000123".
                    CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")

                    CLADataConv("tx피보성명", Trim(jDr("hostname") & ""), "")
                    CLADataConv("tx피보주민번호", Trim(jDr("hjumin") & ""), "")

                    CLADataConv("tx수진자명", clR.Suname, "")

                    CLADataConv("lb주민번호", clR.Jumin, "")
                    CLADataConv("lb종별", Trim(jDr("gubun") & "") & "종", "")

                    CLADataConv("tx전화번호", clR.Tel, "")
                    CLADataConv("tx휴대폰번호", Trim(jDr("hptel") & ""), "")
                    CLADataConv("tt주소8", "주 소", "")
                    CLADataConv("tx주소", clR.Juso, "")

                    CLADataConv("ta병명과거력", Trim(jDr("jungsang") & ""), "")
                    CLADataConv("tx연장신청일수", Trim(jDr("ilsu") & ""), "")
                    CLADataConv("tx연장승인대상년도", Trim(jDr("yyear") & ""), "")

                    CLADataConv("ta상병명칭1", Trim(jDr("byungmyung") & ""), "")
                    CLADataConv("ta상병코드1", Trim(jDr("skcode") & ""), "")

                    CLADataConv("ta상병명칭2", Trim(jDr("skcode3") & ""), "")
                    CLADataConv("ta상병코드2", Trim(jDr("skcode4") & ""), "")

                    ' ils_sgubun 1 to 4 checks exactly one of the four co연장사유 items 000 to 003 and
                    ' clears the other three; any other value writes none of them.
                    If Trim(jDr("ils_sgubun") & "") = "1" Then
                        CLADataConv("co연장사유", "1", "000")
                        CLADataConv("co연장사유", "0", "001")
                        CLADataConv("co연장사유", "0", "002")
                        CLADataConv("co연장사유", "0", "003")
                    ElseIf Trim(jDr("ils_sgubun") & "") = "2" Then
                        CLADataConv("co연장사유", "0", "000")
                        CLADataConv("co연장사유", "1", "001")
                        CLADataConv("co연장사유", "0", "002")
                        CLADataConv("co연장사유", "0", "003")
                    ElseIf Trim(jDr("ils_sgubun") & "") = "3" Then
                        CLADataConv("co연장사유", "0", "000")
                        CLADataConv("co연장사유", "0", "001")
                        CLADataConv("co연장사유", "1", "002")
                        CLADataConv("co연장사유", "0", "003")
                    ElseIf Trim(jDr("ils_sgubun") & "") = "4" Then
                        CLADataConv("co연장사유", "0", "000")
                        CLADataConv("co연장사유", "0", "001")
                        CLADataConv("co연장사유", "0", "002")
                        CLADataConv("co연장사유", "1", "003")
                    End If

                    CLADataConv("ta연장사유", Trim(jDr("sayu") & ""), "")

                    CLADataConv("lb병원명칭", clR.HosName, "")
                    CLADataConv("lb병원요양기호", clR.Yoyangkiho, "")
                    CLADataConv("ta병원주소", clR.HosJuso, "")
                    CLADataConv("tx의사성명", clR.DoctorName, "")
                    CLADataConv("tx의사면허번호", clR.Meonheo, "")
                    CLADataConv("dt발행일", clR.Balhang, "")


                    CLADataConv("tx수진자명1", Trim(jDr("sinchungin") & ""), "")
                    CLADataConv("ck경우", Trim(jDr("lastchk") & ""), "")
                    CLADataConv("txDocSign", "", "")
                    CLADataConv("tx병원직인", "", "")


                Catch ex As Exception
                    ' A failure while writing fields is logged with form name, chart and number,
                    ' and the loop moves on to the next row.
                    ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                End Try
            End If

        Next


        ' JindanListConv is given "13", the same code used for jl_gubun in the list query, once
        ' all rows are processed.
        JindanListConv("13")


        myDt = Nothing
        wjdt = Nothing

        ' True is returned even when every row was skipped or already existed.
        Return True
    End Function

End Class
