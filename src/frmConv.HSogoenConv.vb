' Converts saved non-covered (herbal decoction) opinion letters into certificate records. It reads
' issued-list rows of kind "26", optionally limited to a date range, and joins each one to its
' sogoen detail row and patient row. Patient, hospital and doctor data are gathered into the
' shared clR record, then written out field by field through CLDataConv and CLADataConv, unless
' CertificateListExist reports the record already present. Progress is shown on Bar for each row,
' and JindanListConv("26") runs once after the loop.
Imports cspModCommon.modCommon
Imports DevComponents.DotNetBar
Imports System.ComponentModel
Imports cspModels.Models
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports cspVarSetup.modSetup

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Splits on Chr(3), then resizes to indexes 0..colCount, so extra fields are dropped and
    ''' missing ones become Nothing; for example "a"+Chr(3)+"b" with colCount 3 gives
    ''' {"a","b",Nothing,Nothing}.
    ''' </summary>
    Private Function getSubArray(ByVal colText As String, ByVal colCount As Integer) As String()
        getSubArray = Split(colText, Chr(3))
        ReDim Preserve getSubArray(colCount)
    End Function

    ''' <summary>
    ''' Returns False when no list rows match or the sogoen table is absent, and True once the loop
    ''' finishes, even if some rows were skipped or failed.
    ''' </summary>
    Private Function HSogoenConv() As Boolean

        Dim sql As String = ""
        Dim SQLResults As DataTable = Nothing

        Dim sql1 As String = ""
        Dim SogoenResults As DataTable = Nothing


        Dim Max1 As Integer
        Dim Cnt As Integer = 0

        Dim tmpSymd As String = ""
        Dim tmpEymd As String = ""
        ' The dates become yyyymmdd text so that the inclusive BETWEEN compares them against jl_ymd.
        If chkTerm.CheckState = CheckState.Checked Then
            tmpSymd = Replace(StartDate.Text, "-", "")
            tmpEymd = Replace(EndDate.Text, "-", "")
        End If


        Try
            sql = " SELECT * FROM jinlist"
            sql = sql & " WHERE jl_gubun = '" & "26" & "' "
            ' Rows whose jl_dc is "1" are excluded; without chkTerm checked, every matching row
            ' regardless of date is taken, highest jl_num first.
            sql = sql & " AND jl_dc <> '" & "1" & "' "
            If chkTerm.CheckState = CheckState.Checked Then
                sql = sql & " AND jl_ymd between '" & tmpSymd & "' AND '" & tmpEymd & "' "
            End If

            sql = sql & " ORDER BY jl_num DESC "
            SQLResults = My_SELECT(myCon, sql, WSREC.DBDir)

        Catch ex As Exception
            ' After a logged failure SQLResults stays Nothing, so the check below returns False.
            ErrLog("csp제증명Conv", "Frm제증명Conv.HSogoenConv()", sql, True)
        End Try

        If SQLResults IsNot Nothing AndAlso SQLResults.Rows.Count <> 0 Then
        Else
            SQLResults = Nothing
            Return False
        End If

        ' clR is cleared only once, so any field a row does not reassign keeps the value left by
        ' the previous row.
        CertificateListRecordClear(clR)
        With clR
            .Form = "0206"            'in - 서식정보
            .Version = "20211105"

            .Formname = "비급여(첩약)소견서"

            ' The table check comes before the form download, so nothing is fetched when sogoen
            ' does not exist.
            If TableExist(myCon, "", WSREC.DBDir, "sogoen", False) = False Then
                Return False
            End If


            ' Form attributes are downloaded only when the form download itself reports success.
            If FormDownLoad(.Form, .Version) = True Then
                FormAttrDownLoad(.Form, .Version)
            End If

            Max1 = SQLResults.Rows.Count
            For Each dbRow0 As DataRow In SQLResults.Rows

                ' Lets the form repaint the progress text and bar during a long conversion.
                Application.DoEvents()
                Cnt = Cnt + 1
                Bar.Text = "비급여(첩약)소견서 ( " & Cnt & " / " & Max1 & " ) " & Trim(dbRow0("jl_num") & "") & " " & Trim(dbRow0("jl_chart") & "") & " " & Trim(dbRow0("jl_suname") & "")
                ' Percent of rows done, e.g. row 3 of 8 gives 3 / 8 * 100 = 37.5.
                Bar.Value = Cnt / Max1 * 100
                .Saup = Trim(dbRow0("jl_saup") & "")                        '사업장기호
                .Num = Trim(dbRow0("jl_num") & "")                          '연번
                .Chart = Trim(dbRow0("jl_chart") & "")                      '차트번호
                .Suname = Trim(dbRow0("jl_suname") & "")                    '수진자명
                .Balhang = Trim(dbRow0("jl_ymd") & "")                      '발행일
                .Jinchal = Trim(dbRow0("jl_jinchal") & "")
                .Meonheo = Trim(dbRow0("jl_meonheo") & "")                  '의사면허번호
                .Username = Trim(dbRow0("jl_inuser") & "")                  '발급자Key

                '====================================================================================================
                Try

                    ' The decrypting expression adds a column that is read back below under the
                    ' name "jumin", alongside the usual sogoen and wj columns.
                    sql = " SELECT *, " & Decryptsql("so_sujumin", "Jumin") & "  FROM sogoen"
                    sql = sql & " INNER JOIN wj ON so_chartnum = wj_chart "
                    sql = sql & " WHERE so_gubun = '" & "26" & "' "
                    sql = sql & " AND so_num = '" & .Num & "' "

                    SogoenResults = My_SELECT(myCon, sql, WSREC.DBDir)

                Catch ex As Exception
                    ErrLog("csp제증명Conv", "Frm제증명Conv.HSogoenConv()", sql, True)
                    ' A failed lookup is logged and that list row is skipped, so one bad row does
                    ' not stop the batch.
                    Continue For
                End Try

                ' Only the first matching sogoen row is used; a list row with no match is skipped.
                If SogoenResults.Rows.Count <> 0 Then
                    Dim SogoenRow As DataRow = SogoenResults.Rows(0)

                    '주민번호
                    .Jumin = DecryptValue(Trim(SogoenRow("jumin") & ""), WSREC.Setup237)
                    .Birth = Trim(SogoenRow("wj_birthday") & "")
                    ' Birth must read as a date once reshaped, e.g. 19850312 becomes "1985-03-12"
                    ' and is kept, while 19851340 is rejected and cleared.
                    If IsDate(Format(Val(.Birth), "0000-00-00")) = False Then
                        .Birth = ""
                    End If

                    ' Age is the numeric value of the first three characters returned by NaiGaesan
                    ' for today's date and the resident number.
                    .Age = Val(Strings.Left(NaiGaesan(Date.Now.ToString("yyyyMMdd"), .Jumin), 3))

                    ' An odd seventh character of the resident number gives 남; anything else,
                    ' including an empty or short number, gives 여.
                    Select Case Mid(.Jumin, 7, 1)
                        Case "1", "3", "5", "7", "9"
                            .Sex = "남"
                        Case Else
                            .Sex = "여"
                    End Select

                    .Tel = Trim(SogoenRow("so_sutel") & "")
                    .Post = Trim(SogoenRow("so_supost") & "")
                    .Juso = Trim(SogoenRow("so_subunji") & "")
                    .DoctorName = Trim(SogoenRow("so_doctorname") & "")                         '주치의성명

                    '병원정보
                    .Yoyangkiho = HosInfoSeek(.Saup, "001")                                     '요양기관번호
                    .SaupNo = HosInfoSeek(.Saup, "007")                                         '사업자등록번

                    .HosName = HosInfoSeek(.Saup, "003") & " " & HosInfoSeek(.Saup, "004")      '병원명칭
                    .Daepyo = HosInfoSeek(.Saup, "006")                                         '대표자명
                    .HosPost = HosInfoSeek(.Saup, "011")                                        '우편번호
                    .HosJuso = HosInfoSeek(.Saup, "012")                                        '주소
                    .HosTel = HosInfoSeek(.Saup, "008")                                         '전화번호
                    .HosFax = HosInfoSeek(.Saup, "009")                                         '팩스번호

                    DocInfoSeek(.Meonheo, .Balhang, .Saup, .DoctorName, .Kwamok, .License, .Jongbl)
                    ' The subject name is found by prefixing "16" to the code, e.g. Kwamok "80"
                    ' looks up "1680".
                    .KwamokName = ktMyungSeek("16" & .Kwamok)

                    '======================================================================================================

                    If CertificateListExist(.Saup, .Form, .Num, Reconv, claR.clAuto, Addconv) = True Then
                    Else
                        ' Reached only when CertificateListExist returns False; an exception in
                        ' any field write is logged with form name, chart and number, and the loop
                        ' moves on to the next row.
                        Try
                            '#######################################################################

                            Call CLDataConv(claR.clAuto)

                            Call CLADataConv("lb차트번호", .Chart, "")
                            ' The serial is padded into ten digits with a hyphen after four, e.g.
                            ' 1234567 becomes "0001-234567".
                            Call CLADataConv("lb연번호", Format(Val(.Num), "0000-000000"), "")
                            Call CLADataConv("lb주민번호", .Jumin, "")
                            Call CLADataConv("tx수진자명", .Suname, "")
                            Call CLADataConv("lb성별", .Sex, "")
                            Call CLADataConv("dt생년월일", .Birth, "")
                            Call CLADataConv("tx나이", .Age, "")
                            Call CLADataConv("tt환자의주소2", "환자의 주소", "")
                            Call CLADataConv("tx우편번호", .Post, "")
                            Call CLADataConv("tx주소AREA", .Juso, "")
                            Call CLADataConv("tx전화번호", .Tel, "")

                            Call CLADataConv("dt진료기간", Trim(SogoenRow("so_fromymd") & ""), "")
                            Call CLADataConv("dt진료기간1", Trim(SogoenRow("so_toymd") & ""), "")

                            Dim Fromymd As String
                            Dim toymd As String
                            Fromymd = Trim(SogoenRow("so_fromymd") & "")
                            toymd = Trim(SogoenRow("so_toymd") & "")
                            If Is_Date(Fromymd) And Is_Date(toymd) Then
                                ' Counts both end days, e.g. 20240101 to 20240105 gives DateDiff 4
                                ' + 1 = 5; if either date is invalid, the field is written empty.
                                Call CLADataConv("tx진료기간", CStr(DateDiff("d", Format(Val(Fromymd), "0000-00-00"), Format(Val(toymd), "0000-00-00")) + 1), "")
                            Else
                                Call CLADataConv("tx진료기간", "", "")
                            End If


                            Call CLADataConv("tx의사과목", .KwamokName, "")

                            ' so_check "0" marks option 000 and clears option 001, "1" does the
                            ' reverse, and any other value leaves both options unwritten.
                            If Trim(SogoenRow("so_check") & "") = "0" Then
                                Call CLADataConv("co상병", "1", "000")
                                Call CLADataConv("co상병", "0", "001")
                            ElseIf Trim(SogoenRow("so_check") & "") = "1" Then
                                Call CLADataConv("co상병", "0", "000")
                                Call CLADataConv("co상병", "1", "001")
                            End If

                            Call CLADataConv("ta상병명칭", Trim(SogoenRow("so_byongname") & ""), "")
                            ' The ten code columns are joined with CRLF even when blank, so the
                            ' text always holds nine line breaks.
                            Call CLADataConv("ta상병코드",
                                             Trim(SogoenRow("so_code1") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code2") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code3") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code4") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code5") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code6") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code7") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code8") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code9") & "") & vbCrLf &
                                             Trim(SogoenRow("so_code10") & ""), "")
                            Call CLADataConv("ta의사소견", Trim(SogoenRow("so_views") & ""), "")
                            Call CLADataConv("dt발행일", .Balhang, "")
                            Call CLADataConv("lb병원명칭", .HosName, "")
                            Call CLADataConv("ta병원주소", .HosJuso, "")
                            Call CLADataConv("lb병원전화번호", .HosTel, "")
                            Call CLADataConv("lb병원팩스번호", .HosFax, "")
                            Call CLADataConv("tx의사면허번호", .Meonheo, "")
                            Call CLADataConv("tx의사성명", .DoctorName, "")
                            ' The signature and seal fields are written empty.
                            Call CLADataConv("txDocSign", "", "")
                            Call CLADataConv("tx병원직인", "", "")

                            '#######################################################################

                        Catch Exp As Exception
                            ErrLog("csp제증명Conv", "제증명변환오류", .Formname & .Chart & .Num, True)
                        End Try

                    End If
                Else
                    Continue For
                End If
            Next

            ' Runs once after all rows, even when every row was skipped.
            JindanListConv("26")

        End With

        SQLResults = Nothing
        SogoenResults = Nothing
        Return True


    End Function
End Class
