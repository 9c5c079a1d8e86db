' Converts jinlist rows with jl_gubun '29' into certificate records under form "0502". It reads
' the matching jinlist rows first, limited to the StartDate–EndDate range when chkTerm is ticked.
' It then checks that the urclient table exists and fetches the form definition. For each row it
' fills the clR record from jinlist and from the matching urclient row joined to wj. Unless
' CertificateListExist reports the record, it writes a header through CLDataConv and each field
' through CLADataConv. JindanListConv("29") runs once after the loop.
Imports MySql.Data.MySqlClient
Imports cspModCommon.modCommon
Imports cspModels.Con
Imports cspModels.Service
Imports cspModels.ExcelAttach
Imports cspModels.MySpread
Imports cspVarSetup.VarSetup
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports cspModels.HIRA
Imports cspModels.CspPrint
Imports cspModels.WebServer
Imports System.Drawing.Printing

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function UrClientConv() As Boolean
        Dim sSQL As String = ""
        Dim dt1 As DataTable = Nothing
        Dim sSQL1 As String = ""
        Dim dt2 As DataTable = Nothing
        Dim TotalCount As Integer
        Dim Count As Integer = 0

        Dim S_YMD As String = ""
        Dim E_YMD As String = ""

        ' Dashes are stripped so the range goes into the BETWEEN as plain digit strings.
        If chkTerm.CheckState = CheckState.Checked Then
            S_YMD = Replace(StartDate.Text, "-", "")
            E_YMD = Replace(EndDate.Text, "-", "")
        End If

        Try
            sSQL = " SELECT * FROM jinlist"
            sSQL &= " WHERE jl_gubun = '29' "
            sSQL &= " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                sSQL &= " AND jl_ymd between '" & MySqlHelper.EscapeString(S_YMD & "") & "' AND '" & MySqlHelper.EscapeString(E_YMD & "") & "' "
            End If
            ' Rows are processed from the highest jl_num down.
            sSQL &= " ORDER BY jl_num DESC "
            dt1 = My_SELECT(myCon, sSQL, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.UrClientConv()", sSQL, True)
        End Try
        ' A failed query leaves dt1 as Nothing, so a query error and an empty result both end the
        ' conversion with False before anything is written.
        If dt1 Is Nothing OrElse dt1.Rows.Count = 0 Then
            dt1 = Nothing
            Return False
        End If

        ' clR is cleared once here, not per row. The form code, version and name stay fixed, while
        ' the per-row fields are overwritten on each pass.
        CertificateListRecordClear(clR)
        clR.Form = "0502"
        clR.Version = "20211105"
        clR.Formname = "의료급여의뢰서"

        ' The jinlist query has already run when this check returns False.
        If Not TableExist(myCon, "", WSREC.DBDir, "urclient", False) Then
            Return False
        End If

        ' Attributes are fetched only when FormDownLoad returns True. The loop runs in either
        ' case.
        If FormDownLoad(clR.Form, clR.Version) Then
            FormAttrDownLoad(clR.Form, clR.Version)
        End If

        TotalCount = dt1.Rows.Count

        For Each dr As DataRow In dt1.Rows
            ' DoEvents lets the form repaint the progress bar and handle input between records.
            Application.DoEvents()
            Count += 1
            Bar.Text = "의료급여의뢰서 " & "( " & Count & " / " & TotalCount & " )" & " " & Trim(dr("jl_num") & "") & " " & Trim(dr("jl_chart") & "") & " " & Trim(dr("jl_suname") & "")
            ' Percent done; for example, Count 3 of TotalCount 12 gives 25.
            Bar.Value = (Count / TotalCount) * 100

            clR.Saup = Trim(dr("jl_saup") & "")
            clR.Num = Trim(dr("jl_num") & "")
            clR.Chart = Trim(dr("jl_chart") & "")
            clR.Suname = Trim(dr("jl_suname") & "")
            clR.Balhang = Trim(dr("jl_ymd") & "")
            clR.Jinchal = Trim(dr("jl_jinchal") & "")
            clR.Meonheo = Trim(dr("jl_meonheo") & "")
            clR.Username = Trim(dr("jl_inuser") & "")


            ' The code reads a jumin column from the Decryptsql part of this query. The inner join
            ' to wj by chart number supplies the birthday and telephone, so a urclient row without
            ' a wj match returns no row.
            sSQL1 = " SELECT *, " & Decryptsql("ur_jumin", "Jumin") & "  FROM urclient"
            sSQL1 &= " INNER JOIN wj ON ur_chartnum = wj_chart "
            sSQL1 &= " WHERE ur_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "
            dt2 = My_SELECT(myCon, sSQL1, WSREC.DBDir)

            ' Only the first matching row is used. A jinlist entry with no match is skipped and is
            ' neither converted nor logged.
            If dt2.Rows.Count = 0 Then
            Else
                With dt2.Rows(0)
                    clR.Yuhyung = Trim(.Item("ur_yuhyung") & "")
                    clR.Jumin = DecryptValue(Trim(.Item("jumin") & ""), WSREC.Setup237)
                    clR.Birth = Trim(.Item("wj_birthday") & "")

                    ' Val turns the birthday into a number and Format inserts dashes as
                    ' 0000-00-00. Non-numeric text gives 0, which formats as "0000-00-00", fails
                    ' IsDate, and leaves Birth empty.
                    If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then
                        clR.Birth = ""
                    End If

                    ' Val reads only leading digits, so the first three characters of NaiGaesan's
                    ' result yield a number even if they end in a non-digit.
                    clR.Age = Val(Strings.Left(NaiGaesan(System.DateTime.Now.ToString("yyyyMMdd"), clR.Jumin), 3))
                    ' The seventh character of the resident number decides sex. An odd digit gives
                    ' 남; any other value, including an empty or short number, gives 여.
                    Select Case Mid(clR.Jumin, 7, 1)
                        Case "1", "3", "5", "7", "9"
                            clR.Sex = "남"
                        Case Else
                            clR.Sex = "여"
                    End Select

                    clR.Tel = Trim(.Item("wj_tel") & "")
                    clR.Juso = Trim(.Item("ur_juso") & "")
                    clR.Ymd = Trim(.Item("ur_ymd") & "")

                    clR.DoctorName = Trim(.Item("ur_doctor") & "")
                    ' Hospital details are looked up by item code for the row's jl_saup. The name
                    ' joins codes 003 and 004 with a space.
                    clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
                    clR.SaupNo = HosInfoSeek(clR.Saup, "007")
                    clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
                    clR.Daepyo = HosInfoSeek(clR.Saup, "006")
                    clR.HosPost = HosInfoSeek(clR.Saup, "011")
                    clR.HosJuso = HosInfoSeek(clR.Saup, "012")
                    clR.HosTel = HosInfoSeek(clR.Saup, "008")
                    clR.HosFax = HosInfoSeek(clR.Saup, "009")

                    DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
                    ' The subject name is looked up under "16" followed by clR.Kwamok as it stands
                    ' after DocInfoSeek.
                    clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)


                    ' A record is written only when CertificateListExist returns False. CLDataConv
                    ' then receives claR.clAuto, which is passed to CertificateListExist along
                    ' with Reconv and Addconv.
                    If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) = False Then
                        ' Errors in one record are logged with form name, chart and number, and
                        ' the loop moves on to the next record.
                        Try
                            CLDataConv(claR.clAuto)

                            ' The serial number is zero-padded; for example, Num "123" becomes
                            ' 0000-000123.
                            CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")

                            ' ur_sayong selects one of the three options 000, 001 and 002 by
                            ' writing 1 to it and 0 to the others. A value other than 0, 1 or 2
                            ' writes none of them.
                            If Trim(.Item("ur_sayong") & "") = "0" Then
                                CLADataConv("co의뢰구분", "1", "000")
                                CLADataConv("co의뢰구분", "0", "001")
                                CLADataConv("co의뢰구분", "0", "002")
                            ElseIf Trim(.Item("ur_sayong") & "") = "1" Then
                                CLADataConv("co의뢰구분", "0", "000")
                                CLADataConv("co의뢰구분", "1", "001")
                                CLADataConv("co의뢰구분", "0", "002")
                            ElseIf Trim(.Item("ur_sayong") & "") = "2" Then
                                CLADataConv("co의뢰구분", "0", "000")
                                CLADataConv("co의뢰구분", "0", "001")
                                CLADataConv("co의뢰구분", "1", "002")
                            End If
                            CLADataConv("tx보장기관기호", Trim(.Item("ur_bokiho") & ""), "")
                            CLADataConv("tx보장기관명칭", BoMyungSeek(Trim(.Item("ur_bokiho") & "")), "")
                            CLADataConv("tx피보성명", Trim(.Item("ur_hostname") & ""), "")
                            CLADataConv("dt생년월일", clR.Birth, "")
                            CLADataConv("tx수진자명", clR.Suname, "")
                            CLADataConv("lb주민번호", clR.Jumin, "")
                            CLADataConv("tt주소14", "주소", "")
                            CLADataConv("tx주소AREA", clR.Juso, "")
                            CLADataConv("ta상병명칭", Trim(.Item("ur_skmyung") & ""), "")
                            CLADataConv("ta상병코드1", Trim(.Item("ur_skcode") & ""), "")
                            CLADataConv("ta상병코드2", Trim(.Item("ur_etc1") & ""), "")
                            CLADataConv("ta상병코드3", Trim(.Item("ur_etc2") & ""), "")
                            CLADataConv("ta상병코드4", Trim(.Item("ur_etc3") & ""), "")
                            CLADataConv("tx전화번호", Trim(.Item("wj_tel") & ""), "")
                            CLADataConv("dt진료기간4", Trim(.Item("ur_startymd") & ""), "")
                            CLADataConv("dt진료기간5", Trim(.Item("ur_endymd") & ""), "")

                            ' ur_weibgu 1 or 2 selects option 000 or 001 in the same way; other
                            ' values write nothing.
                            If Trim(.Item("ur_weibgu") & "") = "1" Then
                                CLADataConv("co외입구분", "1", "000")
                                CLADataConv("co외입구분", "0", "001")
                            ElseIf Trim(.Item("ur_weibgu") & "") = "2" Then
                                CLADataConv("co외입구분", "0", "000")
                                CLADataConv("co외입구분", "1", "001")
                            End If

                            CLADataConv("ta치료소견", Trim(.Item("ur_neyong") & ""), "")
                            CLADataConv("dt발행일", clR.Balhang, "")
                            CLADataConv("lb병원명칭", clR.HosName, "")
                            CLADataConv("lb병원요양기호", clR.Yoyangkiho, "")
                            CLADataConv("ta병원주소", clR.HosJuso, "")
                            CLADataConv("lb병원대표자", clR.Daepyo, "")
                            CLADataConv("tx의사성명", clR.DoctorName, "")
                            CLADataConv("txDocSign", "", "")
                            CLADataConv("tx병원직인", "", "")


                            ' ur_etc4 drives the co노숙인진료시설 pair with the same one-of-two pattern.
                            Select Case Trim(.Item("ur_etc4") & "")
                                Case "1"
                                    CLADataConv("co노숙인진료시설", "1", "000")
                                    CLADataConv("co노숙인진료시설", "0", "001")
                                Case "2"
                                    CLADataConv("co노숙인진료시설", "0", "000")
                                    CLADataConv("co노숙인진료시설", "1", "001")
                            End Select

                        Catch ex As Exception
                            ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                        End Try
                    End If
                End With
            End If

        Next

        ' Runs once after the loop, whether or not any record was written, with the same gubun
        ' code used in the jinlist query.
        JindanListConv("29")

        dt1 = Nothing
        dt2 = Nothing

        ' True means source rows existed and the loop finished, not that any record was converted.
        Return True
    End Function

End Class
