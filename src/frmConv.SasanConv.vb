' Converts stillbirth certificate entries (사산증명서) from the jinlist table into certificate-list
' records and per-field attribute values for form "0404". SasanConv first selects the matching
' jinlist rows, then checks that the sasan table exists and downloads the form template. For each
' row it fills the shared clR record, joins sasan to wj by chart for the detailed data, and adds
' hospital and doctor details. Unless CertificateListExist reports the certificate as already
' present, it writes one list row through CLDataConv and then one CLADataConv call per form field.
' A final JindanListConv("27") call runs after the loop.
Imports System.Runtime.InteropServices
Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm
#Region "사산증명서변환"
    ''' <summary>
    ''' Returns False when no jinlist rows match, the query fails, or the sasan table is missing.
    ''' Otherwise it returns True after the loop, even if every row was skipped. Per-row query or
    ''' field errors are logged and that row is passed over.
    ''' </summary>
    Private Function SasanConv() As Boolean
        Dim SQLS As String = ""
        Dim JinlistTable As DataTable = Nothing
        Dim SQLW As String = ""
        Dim SasanTable As DataTable = Nothing
        Dim SasanRow As DataRow
        Dim RecCnt As Integer
        ' Counts the rows visited so far, including skipped ones, so the progress text and bar
        ' advance on every iteration.
        Dim RecCnt2 As Integer = 0
        Dim Sex As String = ""
        Dim Startymd As String = ""
        Dim Endymd As String = ""

        ' The date range applies only when chkTerm is checked; stripping the dashes turns the
        ' picker text into a digits-only string for the text comparison below.
        If chkTerm.CheckState = CheckState.Checked Then
            Startymd = Replace(StartDate.Text, "-", "")
            Endymd = Replace(EndDate.Text, "-", "")
        End If
        Try
            SQLS = " SELECT * FROM jinlist"
            ' Only rows with code '27' are taken, the same code passed to JindanListConv after the
            ' loop; rows whose jl_dc is '1' are excluded.
            SQLS = SQLS & " WHERE jl_gubun = '27' "
            SQLS = SQLS & " AND jl_dc <> '1' "
            If chkTerm.CheckState = CheckState.Checked Then
                ' The comparison is done on text, so BETWEEN includes both ends and only orders
                ' correctly when jl_ymd holds the same dash-free digits.
                SQLS = SQLS & " AND jl_ymd between '" & Startymd & "' AND '" & Endymd & "' "
            End If
            ' Rows are processed from the highest jl_num downward.
            SQLS = SQLS & " ORDER BY jl_num DESC "
            JinlistTable = My_SELECT(myCon, SQLS, WSREC.DBDir)
        Catch ex As Exception
            ' On failure JinlistTable stays Nothing, so the check below returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.SasanConv()", SQLS, True)
        End Try
        ' Covers both a failed query, where the table is still Nothing, and an empty result; in
        ' either case nothing is converted.
        If JinlistTable Is Nothing OrElse JinlistTable.Rows.Count = 0 Then
            JinlistTable = Nothing
            Return False
        End If
        ' clR is shared form-level state that is cleared only here, before the loop, so each row
        ' relies on overwriting the fields it uses.
        CertificateListRecordClear(clR)
        ' Form code, version and name identify the template; FormDownLoad, FormAttrDownLoad and
        ' CertificateListExist all read them from clR.
        clR.Form = "0404"
        clR.Version = "20211105"
        clR.Formname = "사산증명서"
        ' Stops with False before any row is processed when the sasan table is absent from
        ' WSREC.DBDir.
        If TableExist(myCon, "", WSREC.DBDir, "sasan", False) = False Then Return False

        ' Form attributes are fetched only when FormDownLoad reports success.
        If FormDownLoad(clR.Form, clR.Version) Then
            Call FormAttrDownLoad(clR.Form, clR.Version)
        End If

        RecCnt = JinlistTable.Rows.Count
        For Each JinlistRow As DataRow In JinlistTable.Rows
            ' Lets the UI repaint the progress bar and text between rows of a long conversion.
            Application.DoEvents()
            RecCnt2 = RecCnt2 + 1
            Bar.Text = "사산증명서 ( " & CStr(RecCnt2) & " / " & CStr(RecCnt) & " ) " & Trim(JinlistRow.Item("jl_num") & "") & " " & Trim(JinlistRow.Item("jl_chart") & "") & " " & Trim(JinlistRow.Item("jl_suname") & "")
            ' The bar shows the percentage of rows visited; for example, row 3 of 12 gives (3 /
            ' 12) * 100 = 25.
            Bar.Value = (RecCnt2 / RecCnt) * 100

            ' Appending "" turns a DBNull column into an empty string before Trim, so missing
            ' values never throw here.
            clR.Saup = Trim(JinlistRow.Item("jl_saup") & "")
            clR.Num = Trim(JinlistRow.Item("jl_num") & "")
            clR.Chart = Trim(JinlistRow.Item("jl_chart") & "")
            clR.Suname = Trim(JinlistRow.Item("jl_suname") & "")
            ' The jinlist date becomes the issue date; it is passed to DocInfoSeek and written to
            ' dt발행일.
            clR.Balhang = Trim(JinlistRow.Item("jl_ymd") & "")
            clR.Jinchal = Trim(JinlistRow.Item("jl_jinchal") & "")
            clR.Meonheo = Trim(JinlistRow.Item("jl_meonheo") & "")
            clR.Username = Trim(JinlistRow.Item("jl_inuser") & "")

            Try
                ' The extra expression from Decryptsql is read back below as the "jumin" column.
                ' The join to wj by chart supplies the birthday and phone number, and the lookup
                ' uses the current jinlist number.
                SQLW = " SELECT *, " & Decryptsql("wj_jumin", "Jumin") & "  FROM sasan"
                SQLW = SQLW & " INNER JOIN wj ON ss_chart = wj_chart "
                SQLW = SQLW & " WHERE ss_num = '" & clR.Num & "' "
                SasanTable = My_SELECT(myCon, SQLW, WSREC.DBDir)
            Catch ex As Exception
                ' A failed lookup is logged with its SQL, and only this row is skipped.
                ErrLog("csp제증명Conv", "Frm제증명Conv.SasanConv()", SQLW, True)
                Continue For
            End Try

            ' A jinlist entry without a matching sasan row produces no certificate; when several
            ' rows match, only the first is used.
            If SasanTable.Rows.Count = 0 Then
                Continue For
            End If

            SasanRow = SasanTable.Rows(0)

            clR.Yuhyung = Trim(SasanRow.Item("ss_yuhyung") & "")
            ' The jumin value read from the query passes through DecryptValue with WSREC.Setup237
            ' before it is used for age and sex.
            clR.Jumin = DecryptValue(Trim(SasanRow.Item("jumin") & ""), WSREC.Setup237)
            clR.Birth = Trim(SasanRow.Item("wj_birthday") & "")
            ' The birthday is kept only if its number formatted as 0000-00-00 is a valid date; an
            ' empty value gives Val 0, which formats to "0000-00-00" and is cleared.
            If IsDate(Format(Val(clR.Birth), "0000-00-00")) = False Then clR.Birth = ""
            ' Age is computed from today's date and the decrypted jumin; only the first three
            ' characters of NaiGaesan's result are kept, and Val turns them into a number.
            clR.Age = CStr(Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), clR.Jumin), 3)))
            ' The seventh character of jumin decides sex. An odd digit gives "남", and anything
            ' else, including a short or empty value, gives "여".
            Sex = Mid(clR.Jumin, 7, 1)
            If Sex = "1" Or Sex = "3" Or Sex = "5" Or Sex = "7" Or Sex = "9" Then
                clR.Sex = "남"
            Else
                clR.Sex = "여"
            End If
            clR.Tel = Trim(SasanRow.Item("wj_tel") & "")
            ' The postcode comes from ss_msksupost, the same column later written as the postcode
            ' of the stillbirth place.
            clR.Post = Trim(SasanRow.Item("ss_msksupost") & "")
            clR.Juso = Trim(SasanRow.Item("ss_bmjuso") & "")

            clR.DoctorName = Trim(SasanRow.Item("ss_doctorname") & "")
            ' Hospital fields are looked up by the jinlist jl_saup through HosInfoSeek item codes;
            ' the hospital name joins items 003 and 004 with a space.
            clR.Yoyangkiho = HosInfoSeek(clR.Saup, "001")
            clR.SaupNo = HosInfoSeek(clR.Saup, "007")
            clR.HosName = HosInfoSeek(clR.Saup, "003") & " " & HosInfoSeek(clR.Saup, "004")
            clR.Daepyo = HosInfoSeek(clR.Saup, "006")
            clR.HosPost = HosInfoSeek(clR.Saup, "011")
            clR.HosJuso = HosInfoSeek(clR.Saup, "012")
            clR.HosTel = HosInfoSeek(clR.Saup, "008")
            clR.HosFax = HosInfoSeek(clR.Saup, "009")

            ' Looks up doctor details by licence number, issue date and saup. Afterwards
            ' clR.Kwamok feeds the name lookup below, and clR.Jongbl chooses the practitioner
            ' checkbox.
            DocInfoSeek(clR.Meonheo, clR.Balhang, clR.Saup, clR.DoctorName, clR.Kwamok, clR.License, clR.Jongbl)
            ' The lookup key is the text "16" followed by the Kwamok value.
            clR.KwamokName = ktMyungSeek("16" & clR.Kwamok)
            '증명서 시퀀스
            If CertificateListExist(clR.Saup, clR.Form, clR.Num, Reconv, claR.clAuto, Addconv) Then
            Else
                ' This branch runs only when CertificateListExist returns False; what counts as
                ' existing also depends on Reconv and Addconv. An exception anywhere below stops
                ' the remaining field writes for this row.
                Try
                    ' The list row is written first, then each attribute call sets one named
                    ' field; the third argument selects an option index such as "000" in a choice
                    ' group and is empty for plain fields.
                    Call CLDataConv(claR.clAuto)
                    ' The certificate number is zero-padded into a 4-6 split; for example, 12345
                    ' becomes "0000-012345".
                    Call CLADataConv("lb연번호", Format(Val(clR.Num), "0000-000000"), "")
                    Call CLADataConv("tx부성명", Trim(SasanRow.Item("ss_bname") & ""), "")
                    Call CLADataConv("tx부나이", Trim(SasanRow.Item("ss_bage") & ""), "")
                    Call CLADataConv("dt부생년월일", Trim(SasanRow.Item("ss_bymd") & ""), "")
                    Call CLADataConv("tx부직업", "", "")
                    Call CLADataConv("tx수진자명", clR.Suname, "")
                    Call CLADataConv("tx나이", clR.Age, "")
                    Call CLADataConv("dt생년월일", clR.Birth, "")
                    Call CLADataConv("tx직업", "", "")
                    ' tt fields receive fixed label text rather than patient data.
                    Call CLADataConv("tt사산아산모의주소", "사산아 산모의 주소", "")
                    Call CLADataConv("tx우편번호", clR.Post, "")
                    Call CLADataConv("tx주소", clR.Juso, "")
                    Call CLADataConv("tt사산장소", "사 산 장 소", "")
                    Call CLADataConv("tx사산장소우편번호", Trim(SasanRow.Item("ss_msksupost") & ""), "")
                    Call CLADataConv("tx사산장소", Trim(SasanRow.Item("ss_sasanjuso") & ""), "")
                    ' Each coded column maps to one choice group in which exactly one option gets
                    ' "1" and the rest "0"; here codes "1" to "6" select options 000 to 005. Any
                    ' other code writes nothing for the group.
                    If Trim(SasanRow.Item("ss_sasanjusogunun") & "") = "1" Then
                        Call CLADataConv("co사산장소", "1", "000")
                        Call CLADataConv("co사산장소", "0", "001")
                        Call CLADataConv("co사산장소", "0", "002")
                        Call CLADataConv("co사산장소", "0", "003")
                        Call CLADataConv("co사산장소", "0", "004")
                        Call CLADataConv("co사산장소", "0", "005")
                    ElseIf Trim(SasanRow.Item("ss_sasanjusogunun") & "") = "2" Then
                        Call CLADataConv("co사산장소", "0", "000")
                        Call CLADataConv("co사산장소", "1", "001")
                        Call CLADataConv("co사산장소", "0", "002")
                        Call CLADataConv("co사산장소", "0", "003")
                        Call CLADataConv("co사산장소", "0", "004")
                        Call CLADataConv("co사산장소", "0", "005")
                    ElseIf Trim(SasanRow.Item("ss_sasanjusogunun") & "") = "3" Then
                        Call CLADataConv("co사산장소", "0", "000")
                        Call CLADataConv("co사산장소", "0", "001")
                        Call CLADataConv("co사산장소", "1", "002")
                        Call CLADataConv("co사산장소", "0", "003")
                        Call CLADataConv("co사산장소", "0", "004")
                        Call CLADataConv("co사산장소", "0", "005")
                    ElseIf Trim(SasanRow.Item("ss_sasanjusogunun") & "") = "4" Then
                        Call CLADataConv("co사산장소", "0", "000")
                        Call CLADataConv("co사산장소", "0", "001")
                        Call CLADataConv("co사산장소", "0", "002")
                        Call CLADataConv("co사산장소", "1", "003")
                        Call CLADataConv("co사산장소", "0", "004")
                        Call CLADataConv("co사산장소", "0", "005")
                    ElseIf Trim(SasanRow.Item("ss_sasanjusogunun") & "") = "5" Then
                        Call CLADataConv("co사산장소", "0", "000")
                        Call CLADataConv("co사산장소", "0", "001")
                        Call CLADataConv("co사산장소", "0", "002")
                        Call CLADataConv("co사산장소", "0", "003")
                        Call CLADataConv("co사산장소", "1", "004")
                        Call CLADataConv("co사산장소", "0", "005")
                    ElseIf Trim(SasanRow.Item("ss_sasanjusogunun") & "") = "6" Then
                        Call CLADataConv("co사산장소", "0", "000")
                        Call CLADataConv("co사산장소", "0", "001")
                        Call CLADataConv("co사산장소", "0", "002")
                        Call CLADataConv("co사산장소", "0", "003")
                        Call CLADataConv("co사산장소", "0", "004")
                        Call CLADataConv("co사산장소", "1", "005")
                    End If
                    Call CLADataConv("tx기타사산장소", "", "")
                    Call CLADataConv("dt사산일", Trim(SasanRow.Item("ss_sasanymd") & ""), "")
                    If Trim(SasanRow.Item("ss_sasanhm") & "") <> "" Then
                        Call CLADataConv("dt사산시간", Trim(SasanRow.Item("ss_sasanhm") & ""), "")
                    Else
                        Call CLADataConv("dt사산시간", "", "")
                    End If
                    ' This is the stillborn child's sex from ss_sasansex, separate from clR.Sex
                    ' derived from jumin; codes "1" to "3" select options 000 to 002.
                    If Trim(SasanRow.Item("ss_sasansex") & "") = "1" Then
                        Call CLADataConv("co사산아성별", "1", "000")
                        Call CLADataConv("co사산아성별", "0", "001")
                        Call CLADataConv("co사산아성별", "0", "002")
                    ElseIf Trim(SasanRow.Item("ss_sasansex") & "") = "2" Then
                        Call CLADataConv("co사산아성별", "0", "000")
                        Call CLADataConv("co사산아성별", "1", "001")
                        Call CLADataConv("co사산아성별", "0", "002")
                    ElseIf Trim(SasanRow.Item("ss_sasansex") & "") = "3" Then
                        Call CLADataConv("co사산아성별", "0", "000")
                        Call CLADataConv("co사산아성별", "0", "001")
                        Call CLADataConv("co사산아성별", "1", "002")
                    End If
                    Call CLADataConv("tx임신기간주", Trim(SasanRow.Item("ss_imsin") & ""), "")
                    Call CLADataConv("tx임신기간일", "", "")
                    ' Codes "1" and "2" select the first or second blood-test option; other values
                    ' leave the group unwritten.
                    If Trim(SasanRow.Item("ss_gumsa") & "") = "1" Then
                        Call CLADataConv("co혈액검사", "1", "000")
                        Call CLADataConv("co혈액검사", "0", "001")
                    ElseIf Trim(SasanRow.Item("ss_gumsa") & "") = "2" Then
                        Call CLADataConv("co혈액검사", "0", "000")
                        Call CLADataConv("co혈액검사", "1", "001")
                    End If
                    ' Blank or "0" writes "0" to all three options and clears the count text; "1"
                    ' and "2" pick the first two options.
                    If Trim(SasanRow.Item("ss_datea") & "") = "0" Or Trim(SasanRow.Item("ss_datea") & "") = "" Then
                        Call CLADataConv("co다태", "0", "000")
                        Call CLADataConv("co다태", "0", "001")
                        Call CLADataConv("co다태", "0", "002")
                        Call CLADataConv("tx다태수", "", "")
                    ElseIf Trim(SasanRow.Item("ss_datea") & "") = "1" Then
                        Call CLADataConv("co다태", "1", "000")
                        Call CLADataConv("co다태", "0", "001")
                        Call CLADataConv("co다태", "0", "002")
                        Call CLADataConv("tx다태수", "", "")
                    ElseIf Trim(SasanRow.Item("ss_datea") & "") = "2" Then
                        Call CLADataConv("co다태", "0", "000")
                        Call CLADataConv("co다태", "1", "001")
                        Call CLADataConv("co다태", "0", "002")
                        Call CLADataConv("tx다태수", "", "")
                    ElseIf Trim(SasanRow.Item("ss_datea") & "") >= "3" Then
                        Call CLADataConv("co다태", "0", "000")
                        Call CLADataConv("co다태", "0", "001")
                        Call CLADataConv("co다태", "1", "002")
                        Call CLADataConv("tx다태수", Trim(SasanRow.Item("ss_dateatext") & ""), "")
                    End If
                    ' Codes "1" to "4" select birth-order options 000 to 003; other values write
                    ' nothing.
                    If Trim(SasanRow.Item("ss_dateasubun") & "") = "1" Then
                        Call CLADataConv("co출산순위", "1", "000")
                        Call CLADataConv("co출산순위", "0", "001")
                        Call CLADataConv("co출산순위", "0", "002")
                        Call CLADataConv("co출산순위", "0", "003")
                    ElseIf Trim(SasanRow.Item("ss_dateasubun") & "") = "2" Then
                        Call CLADataConv("co출산순위", "0", "000")
                        Call CLADataConv("co출산순위", "1", "001")
                        Call CLADataConv("co출산순위", "0", "002")
                        Call CLADataConv("co출산순위", "0", "003")
                    ElseIf Trim(SasanRow.Item("ss_dateasubun") & "") = "3" Then
                        Call CLADataConv("co출산순위", "0", "000")
                        Call CLADataConv("co출산순위", "0", "001")
                        Call CLADataConv("co출산순위", "1", "002")
                        Call CLADataConv("co출산순위", "0", "003")
                    ElseIf Trim(SasanRow.Item("ss_dateasubun") & "") = "4" Then
                        Call CLADataConv("co출산순위", "0", "000")
                        Call CLADataConv("co출산순위", "0", "001")
                        Call CLADataConv("co출산순위", "0", "002")
                        Call CLADataConv("co출산순위", "1", "003")
                    End If
                    Call CLADataConv("tx출생수", Trim(SasanRow.Item("ss_babys") & ""), "")
                    Call CLADataConv("tx출생남", Trim(SasanRow.Item("ss_males") & ""), "")
                    Call CLADataConv("tx출생여", Trim(SasanRow.Item("ss_females") & ""), "")
                    Call CLADataConv("tx사산수", Trim(SasanRow.Item("ss_deads") & ""), "")
                    ' Code "1", "2" or "3" puts "1" into exactly one of the male, female or
                    ' unknown stillbirth count fields; "0" writes all three as empty.
                    If Trim(SasanRow.Item("ss_deadgubun") & "") = "0" Then
                        Call CLADataConv("tx사산남", "", "")
                        Call CLADataConv("tx사산여", "", "")
                        Call CLADataConv("tx사산불상", "", "")
                    ElseIf Trim(SasanRow.Item("ss_deadgubun") & "") = "1" Then
                        Call CLADataConv("tx사산남", "1", "")
                        Call CLADataConv("tx사산여", "", "")
                        Call CLADataConv("tx사산불상", "", "")
                    ElseIf Trim(SasanRow.Item("ss_deadgubun") & "") = "2" Then
                        Call CLADataConv("tx사산남", "", "")
                        Call CLADataConv("tx사산여", "1", "")
                        Call CLADataConv("tx사산불상", "", "")
                    ElseIf Trim(SasanRow.Item("ss_deadgubun") & "") = "3" Then
                        Call CLADataConv("tx사산남", "", "")
                        Call CLADataConv("tx사산여", "", "")
                        Call CLADataConv("tx사산불상", "1", "")
                    End If
                    ' Codes "1" to "4" map to options 000 to 003 and code "6" maps to option 004;
                    ' any other value leaves the group unwritten.
                    If Trim(SasanRow.Item("ss_sasangubun") & "") = "1" Then
                        Call CLADataConv("co사산종류", "1", "000")
                        Call CLADataConv("co사산종류", "0", "001")
                        Call CLADataConv("co사산종류", "0", "002")
                        Call CLADataConv("co사산종류", "0", "003")
                        Call CLADataConv("co사산종류", "0", "004")
                    ElseIf Trim(SasanRow.Item("ss_sasangubun") & "") = "2" Then
                        Call CLADataConv("co사산종류", "0", "000")
                        Call CLADataConv("co사산종류", "1", "001")
                        Call CLADataConv("co사산종류", "0", "002")
                        Call CLADataConv("co사산종류", "0", "003")
                        Call CLADataConv("co사산종류", "0", "004")
                    ElseIf Trim(SasanRow.Item("ss_sasangubun") & "") = "3" Then
                        Call CLADataConv("co사산종류", "0", "000")
                        Call CLADataConv("co사산종류", "0", "001")
                        Call CLADataConv("co사산종류", "1", "002")
                        Call CLADataConv("co사산종류", "0", "003")
                        Call CLADataConv("co사산종류", "0", "004")
                    ElseIf Trim(SasanRow.Item("ss_sasangubun") & "") = "4" Then
                        Call CLADataConv("co사산종류", "0", "000")
                        Call CLADataConv("co사산종류", "0", "001")
                        Call CLADataConv("co사산종류", "0", "002")
                        Call CLADataConv("co사산종류", "1", "003")
                        Call CLADataConv("co사산종류", "0", "004")
                    ElseIf Trim(SasanRow.Item("ss_sasangubun") & "") = "6" Then
                        Call CLADataConv("co사산종류", "0", "000")
                        Call CLADataConv("co사산종류", "0", "001")
                        Call CLADataConv("co사산종류", "0", "002")
                        Call CLADataConv("co사산종류", "0", "003")
                        Call CLADataConv("co사산종류", "1", "004")
                    End If
                    Call CLADataConv("tx사산원인", Trim(SasanRow.Item("ss_sasancause") & ""), "")
                    ' Codes "1" and "2" choose between the two termination-reason options.
                    If Trim(SasanRow.Item("ss_ingong") & "") = "1" Then
                        Call CLADataConv("co임신중절사유", "1", "000")
                        Call CLADataConv("co임신중절사유", "0", "001")
                    ElseIf Trim(SasanRow.Item("ss_ingong") & "") = "2" Then
                        Call CLADataConv("co임신중절사유", "0", "000")
                        Call CLADataConv("co임신중절사유", "1", "001")
                    End If
                    Call CLADataConv("tx상병", Trim(SasanRow.Item("ss_ingongskcode") & ""), "")

                    Call CLADataConv("dt발행일", clR.Balhang, "")
                    Call CLADataConv("lb병원명칭", clR.HosName, "")
                    Call CLADataConv("ta병원주소", clR.HosJuso, "")
                    Call CLADataConv("lb병원전화번호", clR.HosTel, "")
                    Call CLADataConv("lb병원팩스번호", clR.HosFax, "")
                    Call CLADataConv("tx의사면허번호", clR.Meonheo, "")
                    ' Jongbl, as left in clR by DocInfoSeek, selects which of the three
                    ' practitioner checkboxes is set; other values write none of them.
                    If clR.Jongbl = "1" Then
                        Call CLADataConv("ck의사", "1", "")
                        Call CLADataConv("ck치과의사", "0", "")
                        Call CLADataConv("ck한의사", "0", "")
                    ElseIf clR.Jongbl = "2" Then
                        Call CLADataConv("ck의사", "0", "")
                        Call CLADataConv("ck치과의사", "1", "")
                        Call CLADataConv("ck한의사", "0", "")
                    ElseIf clR.Jongbl = "3" Then
                        Call CLADataConv("ck의사", "0", "")
                        Call CLADataConv("ck치과의사", "0", "")
                        Call CLADataConv("ck한의사", "1", "")
                    End If
                    Call CLADataConv("tx의사성명", clR.DoctorName, "")
                    ' The signature and seal fields are always written empty.
                    Call CLADataConv("txDocSign", "", "")
                    Call CLADataConv("tx병원직인", "", "")

                Catch ex As Exception
                    ' The log entry identifies the row by form name, chart and number. Fields
                    ' written before the failure stay written, and the loop moves on to the next
                    ' jinlist row.
                    ErrLog("csp제증명Conv", "제증명변환오류", clR.Formname & clR.Chart & clR.Num, True)
                End Try
            End If
        Next
        ' Runs once after all rows with the same '27' code used in the jinlist filter, whether or
        ' not any certificate was written.
        Call JindanListConv("27")
        ' Drops the table references before returning True.
        JinlistTable = Nothing
        SasanTable = Nothing
        Return True
    End Function
#End Region
End Class
