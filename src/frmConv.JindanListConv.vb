' Copies legacy certificate-issue records into the cerlist table and registers opinion codes for
' the certificate forms. JindanListConv reads the jindanlist rows for one category code, newest
' date first. It maps that code to a four-character form code, fills the shared cerlR record field
' by field, and calls CerListDataConv to write the record. SoConv walks every row of the so table,
' fills the shared sR record and then calls CSDataConv with form codes chosen by the row's
' category. Both loops update the Bar progress control and call Application.DoEvents on each row
' so the form keeps repainting. Because cerlR and sR are shared fields, every field must be set
' before the write call that follows.
Imports System.Data.OleDb
Imports cspModels.JinDan
Imports cspModels.Reserve
Imports cspModCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub JindanListConv(ByVal Gubun As String)
        Dim strSQL As String = ""
        Dim MyData As DataTable = Nothing
        Dim CNT As Integer = 0
        Dim TotalCnt As Integer = 0
        With cerlR
            ' When the jindanlist table is absent, nothing is read or written.
            If TableExist(myCon, "", WSREC.DBDir, "jindanlist", False) = True Then
                Try
                    strSQL = " SELECT * FROM jindanlist "
                    ' Appending "" turns a Nothing argument into an empty string before it is
                    ' escaped, so the filter always receives a string.
                    strSQL = strSQL & " WHERE jin_gubun = '" & MySqlHelper.EscapeString(Gubun & "") & "' "
                    strSQL = strSQL & " ORDER BY jin_ymd DESC "
                    MyData = My_SELECT(myCon, strSQL, WSREC.DBDir)
                Catch ex As Exception
                    ' A failed query is logged and leaves MyData as Nothing, which the check below
                    ' turns into an early exit.
                    ErrLog("csp" & "제증명Conv", "Frm제증명Conv.JindanListConv()", strSQL, True)
                End Try
                If MyData Is Nothing OrElse MyData.Rows.Count = 0 Then
                    MyData = Nothing
                    Exit Sub
                End If
                ' TotalCnt is at least 1 from here on, so the progress division below never
                ' divides by zero.
                TotalCnt = MyData.Rows.Count

                For Each rw As DataRow In MyData.Rows
                    ' The form code comes from the Gubun argument, not from each row. Because the
                    ' query filters on Gubun, every row in one call gets the same code. For
                    ' example, "19" gives "0102", and both "01" and "02" give "0101". A code
                    ' missing from this list leaves cerlR.Form holding whatever value it had
                    ' before.
                    Select Case Gubun
                        Case "01", "02"
                            cerlR.Form = "0101"
                        Case "19"
                            cerlR.Form = "0102"
                        Case "03"
                            cerlR.Form = "0103"
                        Case "04"
                            cerlR.Form = "0104"
                        Case "05"
                            cerlR.Form = "0105"
                        Case "18"
                            cerlR.Form = "0106"
                        Case "17"
                            cerlR.Form = "0107"
                        Case "21"
                            cerlR.Form = "0108"
                        Case "23"
                            cerlR.Form = "0109"
                        Case "12"
                            cerlR.Form = "0201"
                        Case "11"
                            ' Only the first character of the ini value is used. An empty value
                            ' gives "0202", "1" gives "0203" and "5" gives "0204". Any other
                            ' character leaves Form unchanged.
                            Select Case Strings.Left(IniFile_Read(Application.StartupPath & "\suclient.ini", "0002", "62"), 1)
                                Case ""
                                    cerlR.Form = "0202"
                                Case "1"
                                    cerlR.Form = "0203"
                                Case "5"
                                    cerlR.Form = "0204"
                            End Select
                        Case "28"
                            cerlR.Form = "0205"
                        Case "26"
                            cerlR.Form = "0206"
                        Case "14"
                            cerlR.Form = "0207"
                        Case "24"
                            cerlR.Form = "0208"
                        Case "06"
                            cerlR.Form = "0301"
                        Case "07"
                            cerlR.Form = "0302"
                        Case "25"
                            cerlR.Form = "0303"
                        Case "08"
                            cerlR.Form = "0304"
                        Case "10"
                            cerlR.Form = "0401"
                        Case "22"
                            cerlR.Form = "0402"
                        Case "20"
                            cerlR.Form = "0403"
                        Case "27"
                            cerlR.Form = "0404"
                        Case "09"
                            cerlR.Form = "0501"
                        Case "29"
                            cerlR.Form = "0502"
                        Case "13"
                            cerlR.Form = "0901"
                        Case "15"
                            cerlR.Form = "0902"
                        Case "16"
                            cerlR.Form = "0903"
                        Case "30"
                            cerlR.Form = "0503"
                        Case "31"
                            cerlR.Form = "0928"
                        Case "33"
                            cerlR.Form = "0932"
                    End Select
                    Application.DoEvents()
                    CNT = CNT + 1
                    Bar.Text = "제증명발행대장" & " ( " & CNT & " / " & TotalCnt & " ) " & Trim(rw.Item("jin_ymd") & "") & " " & Trim(rw.Item("jin_num") & "") & " " & Trim(rw.Item("jin_suname") & "")
                    ' This is a percentage of rows done. For example, row 3 of 8 gives 37.5.
                    Bar.Value = (CNT / TotalCnt) * 100

                    'CerList Data Setting 
                    .Num = Trim(rw.Item("jin_num") & "")
                    ' For category 13, the number is rebuilt as its first four characters, then
                    ' "0", then its last five characters. For example, "1234567890" becomes
                    ' "1234067890". Left and Right return the whole string when it is shorter than
                    ' the count, so "123" becomes "1230123".
                    If Trim(rw.Item("jin_gubun") & "") = "13" Then
                        .Num = Strings.Left(Trim(rw.Item("jin_num") & ""), 4) & "0" & Strings.Right(Trim(rw.Item("jin_num") & ""), 5)
                    End If
                    .Ymd = Trim(rw.Item("jin_ymd") & "")
                    .Chart = Trim(rw.Item("jin_chartnum") & "")
                    .SuName = Trim(rw.Item("jin_suname") & "")
                    .Maesu = Trim(rw.Item("jin_maesu") & "")
                    .Jinchal = Trim(rw.Item("jin_doctor") & "")
                    .Saup = Trim(rw.Item("jin_saupkiho") & "")
                    .Id = Trim(rw.Item("jin_username") & "")
                    .UserName = Trim(rw.Item("jin_sayongname") & "")
                    ' The jin_etc1 column is carried into Yongdo, which CerListDataConv writes to
                    ' cer_etc1.
                    .Yongdo = Trim(rw.Item("jin_etc1") & "")
                    ' The record is written only when CerListExist returns False for this form,
                    ' number and date.
                    If CerListExist(.Form, .Num, .Ymd) = False Then
                        CerListDataConv()
                    End If
                Next
                MyData = Nothing
            End If
        End With
    End Sub
    ''' <summary>
    ''' Builds one REPLACE INTO statement from the current cerlR values. Each value is escaped after
    ''' appending "", so a Nothing field is stored as an empty string. The cer_etc2 to cer_etc5
    ''' columns are always written empty. REPLACE overwrites an existing row that collides on a
    ''' unique key instead of raising an error.
    ''' </summary>
    Private Sub CerListDataConv()
        Dim strSQL As String = ""
        With cerlR
            Try
                strSQL = " REPLACE INTO cerlist "
                strSQL = strSQL & " ( cer_form , cer_num , cer_ymd , cer_chart , cer_suname , "
                strSQL = strSQL & " cer_maesu, cer_jinchal, cer_saup, cer_id, cer_username , "
                strSQL = strSQL & " cer_etc1 , cer_etc2 , cer_etc3 , cer_etc4 , cer_etc5 ) "
                strSQL = strSQL & " VALUES ( "
                strSQL = strSQL & " '" & MySqlHelper.EscapeString(.Form & "") & "' , '" & MySqlHelper.EscapeString(.Num & "") & "' , '" & MySqlHelper.EscapeString(.Ymd & "") & "' , '" & MySqlHelper.EscapeString(.Chart & "") & "' , '" & MySqlHelper.EscapeString(.SuName & "") & "' , "
                strSQL = strSQL & " '" & MySqlHelper.EscapeString(.Maesu & "") & "' , '" & MySqlHelper.EscapeString(.Jinchal & "") & "' , '" & MySqlHelper.EscapeString(.Saup & "") & "' ,'" & MySqlHelper.EscapeString(.Id & "") & "' , '" & MySqlHelper.EscapeString(.UserName & "") & "' , "
                strSQL = strSQL & " '" & MySqlHelper.EscapeString(.Yongdo & "") & "' , '' , '' , '' , '' ) "
                My_EXECUTE(myCon, strSQL, WSREC.DBDir)
            Catch ex As Exception
                ' Errors are logged together with the statement text and are not rethrown, so the
                ' caller's loop moves on to the next row.
                ErrLog("csp" & "제증명Conv", "Frm제증명Conv.CerListDatacontConv()", strSQL, True)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Reads every row of the so table without a filter. Each row is registered against one or more
    ''' certificate forms according to its so_gubun value.
    ''' </summary>
    Private Sub SoConv()
        Dim strSQL As String = ""
        Dim MyData As DataTable = Nothing
        Dim CNT As Integer = 0
        Dim TotalCnt As Integer = 0
        If TableExist(myCon, "", WSREC.DBDir, "so", False) = True Then
            Try
                strSQL = " SELECT * FROM so"
                MyData = My_SELECT(myCon, strSQL, WSREC.DBDir)
            Catch ex As Exception
                ' As in JindanListConv, a failed query leaves MyData as Nothing, and the method
                ' then exits below.
                ErrLog("csp" & "제증명Conv", "Frm제증명Conv.SoConv()", strSQL, True)
            End Try
            If MyData Is Nothing OrElse MyData.Rows.Count = 0 Then
                MyData = Nothing
                Exit Sub
            End If
            TotalCnt = MyData.Rows.Count
            For Each rw As DataRow In MyData.Rows
                Application.DoEvents()
                CNT = CNT + 1
                Bar.Text = "소견서코드등록 ( " & CNT & " / " & TotalCnt & " ) " & rw.Item("so_code") & " "
                Bar.Value = (CNT / TotalCnt) * 100
                With sR
                    .SoCode = Trim(rw.Item("so_code") & "")
                    .SoGubun = Trim(rw.Item("so_gubun") & "")
                    .SoName = Trim(rw.Item("so_name") & "")
                    .SoMyung = Trim(rw.Item("so_myung") & "")
                    ' Category "1" is registered under three forms: "0202", "0203" and "0204", the
                    ' same three codes JindanListConv chooses between for category "11". Category
                    ' "2" goes to "0206" when so_etc1 is "Y" and to "0201" when it is empty; any
                    ' other so_etc1 value registers nothing. Category "3" goes to "0501". Every
                    ' other category is skipped.
                    Select Case .SoGubun
                        Case "1"
                            CSDataConv("0202", "방사선소견서", "ta의사소견", "의사소견")
                            CSDataConv("0203", "방사선소견서", "ta의사소견", "의사소견")
                            CSDataConv("0204", "방사선소견서", "ta의사소견", "의사소견")
                        Case "2"
                            If Trim(rw.Item("so_etc1") & "") = "Y" Then
                                CSDataConv("0206", "첩약소견서", "ta의사소견", "의사소견")
                            ElseIf Trim(rw.Item("so_etc1") & "") = "" Then
                                CSDataConv("0201", "진료소견서", "ta의사소견", "의사소견")
                            End If
                        Case "3"
                            CSDataConv("0501", "진료의뢰서", "ta의사소견", "의사소견")
                    End Select
                End With
            Next
            MyData = Nothing
        End If
    End Sub


End Class
