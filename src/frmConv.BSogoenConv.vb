' Converts one certificate type from the old tables into the certificate list, row by row. It
' reads jinlist rows with jl_gubun '11' and jl_dc not '1', optionally limited to a date range,
' with the highest jl_num first. For each row it loads the first matching sogoen row joined to wj
' and fills the shared record clR with patient, hospital and doctor values. It then writes the
' form fields through CLDataConv and CLADataConv unless CertificateListExist reports the entry
' already exists. JindanListConv("11") runs once after the loop.
Imports cspModCommon
Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient
Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function BSogoenConv() As Boolean
        Dim fsql As String = ""
        Dim dTable As DataTable = Nothing

        Dim sql As String = ""
        Dim dTable2 As DataTable = Nothing

        Dim dCount, kk As Integer

        kk = 0

        Dim symd As String = ""
        Dim eymd As String = ""
        ' Dashes are stripped from the picker text so the range is compared against jl_ymd in
        ' dash-free form.
        If chkTerm.CheckState = CheckState.Checked Then
            symd = Replace(StartDate.Text, "-", "")
            eymd = Replace(EndDate.Text, "-", "")
        End If

        Try
            fsql = " SELECT * FROM jinlist"
            fsql = fsql & " WHERE jl_gubun = '11' "
            fsql = fsql & " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                fsql = fsql & " AND jl_ymd between '" & MySqlHelper.EscapeString(symd) & "' AND '" & MySqlHelper.EscapeString(eymd) & "' "
            End If

            fsql = fsql & " ORDER BY jl_num DESC "

            ' If the query throws, the error is logged and dTable stays Nothing, so the check
            ' below returns False.
            dTable = My_SELECT(myCon, fsql, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.BSogoenConv()", fsql, True)
        End Try

        If dTable Is Nothing OrElse dTable.Rows.Count = 0 Then
            dTable = Nothing
            Return False
        End If

        ' clR is reset and given its form identity once, and the loop then overwrites the per-row
        ' fields for every row.
        CertificateListRecordClear(clR)
        clR.Form = "0203"
        clR.Version = "19950102"
        clR.Formname = "방사선소견서"

        ' This check comes after the jinlist query, so a missing sogoen table returns False
        ' without converting anything.
        If Not TableExist(myCon, "", WSREC.DBDir, "sogoen", False) Then
            Return False
        End If

        ' Form attributes are downloaded only when the form download returns True.
        If FormDownLoad(clR.Form, clR.Version) Then FormAttrDownLoad(clR.Form, clR.Version)

        dCount = dTable.Rows.Count

        For Each Row As DataRow In dTable.Rows
            ' DoEvents lets the progress bar repaint during a long loop.
            Application.DoEvents()

            kk = kk + 1
            Bar.Text = "방사선소견서 ( " & kk & " / " & dCount & " ) " &
                        Trim(Row("jl_num") & "") & " " &
                        Trim(Row("jl_chart") & "") & " " &
                        Trim(Row("jl_suname") & "")

            ' Percent done, e.g. row 3 of 8 gives 37.5.
            Bar.Value = kk / dCount * 100
            clR.Saup = Trim(Row("jl_saup") & "")
            clR.Num = Trim(Row("jl_num") & "")
            clR.Chart = Trim(Row("jl_chart") & "")
            clR.Suname = Trim(Row("jl_suname") & "")
            clR.Balhang = Trim(Row("jl_ymd") & "")
            clR.Jinchal = Trim(Row("jl_jinchal") & "")
            clR.Meonheo = Trim(Row("jl_meonheo") & "")
            clR.Username = Trim(Row("jl_inuser") & "")

            Try
                sql = " SELECT *, " & Decryptsql("so_sujumin", "Jumin") & "  FROM sogoen"
                sql = sql & " INNER JOIN wj ON so_chartnum = wj_chart "
                sql = sql & " WHERE so_gubun = '0105' "
                sql = sql & " AND so_num = '" & MySqlHelper.EscapeString(clR.Num) & "' "

                dTable2 = My_SELECT(myCon, sql, WSREC.DBDir)
            Catch ex As Exception
                ErrLog("csp제증명Conv", "Frm제증명Conv.BSogoenConv()", sql, True)
                ' A failed lookup skips only this row, so the stale dTable2 from an earlier row is
                ' never read.
                Continue For
            End Try

            ' Only the first matching sogoen row is used.
            If dTable2.Rows.Count = 0 Then Continue For
            Dim Row1 As DataRow = dTable2.Rows(0)

            clR.Jumin = DecryptValue(Trim(Row1("jumin") & ""), WSREC.Setup237)
            clR.Birth = Trim(Row1("wj_birthday") & "")
            ' A non-numeric birthday gives Val 0, which formats to "0000-00-00"; that is not a
            ' date, so Birth is cleared.
            If Not IsDate(Format(Val(clR.Birth), "0000-00-00")) Then clR.Birth = ""
            ' Only the first three characters of the NaiGaesan result are converted to the age.
            clR.Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3))

            ' The seventh character of the decrypted Jumin decides the sex: odd digits give "남",
            ' and anything else, including a short or empty value, gives "여".
            Select Case Mid(clR.Jumin, 7, 1)
                Case "1", "3", "5", "7", "9"
                    clR.Sex = "남"
                Case Else
                    clR.Sex = "여"
            End Select

            clR.Tel = Trim(Row1("so_sutel") & "")
            clR.Post = Trim(Row1("so_supost") & "")
            clR.Juso = Trim(Row1("so_subunji") & "")

            clR.DoctorName = Trim(Row1("so_doctorname") & "")

            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
            clR.SaupNo = HosInfoSeek(clR.Saup, "007")
            ' The hospital name joins two looked-up values with one space.
            clR.HosName = HosInfoSeek(clR.Saup, "003") & Space(1) & HosInfoSeek(clR.Saup, "004")
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")
            clR.HosPost = HosInfoSeek(clR.Saup, "011")
            clR.HosJuso = HosInfoSeek(clR.Saup, "012")
            clR.HosTel = HosInfoSeek(clR.Saup, "008")
            clR.HosFax = HosInfoSeek(clR.Saup, "009")


            DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
            ' The lookup key prefixes "16" to the subject code, e.g. "01" becomes "1601".
            clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)

            ' Existing entries are skipped, and claR.clAuto then identifies the entry for
            ' CLDataConv.
            If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then Continue For

            Try
                CLDataConv(claR.clAuto)
                ' For example, "12345" becomes "0000-012345".
                CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")

                CLADataConv("lb차트번호", clR.Chart, "")
                CLADataConv("tx수진자명", clR.Suname, "")
                CLADataConv("tx나이", clR.Age, "")
                CLADataConv("lb성별", clR.Sex, "")
                CLADataConv("tx의사과목", clR.KwamokName, "")
                CLADataConv("dt진단일", Trim(Row1("so_fromymd") & ""), "")
                CLADataConv("ta의사소견", Trim(Row1("so_views") & ""), "")
                CLADataConv("dt발행일", clR.Balhang, "")
                CLADataConv("lb병원명칭", clR.HosName, "")
                CLADataConv("lb병원전화번호", clR.HosTel, "")
                CLADataConv("tx의사성명", clR.DoctorName, "")

                ' These two fields are written empty.
                CLADataConv("txDocSign", "", "")
                CLADataConv("tx병원직인", "", "")
            Catch ex As Exception
                ' A field-write failure is logged with form name, chart and number, and the loop
                ' goes on.
                ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
            End Try
        Next

        JindanListConv("11")

        dTable = Nothing
        dTable2 = Nothing
        ' True is returned even when every row was skipped.
        Return True
    End Function
End Class
