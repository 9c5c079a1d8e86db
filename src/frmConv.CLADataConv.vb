Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports cspVarSetup.SetupVar
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.CalcEngine
Imports cspModCommon.modCommon
Imports cspModCommonClass


Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' 데이터변환부
    ''' </summary>
    Private Sub CLADataConv(ByVal AttrCode As String, ByVal Value As String, Optional ByVal Idx As String = "")
        Dim tSql As String = ""
        Dim sTSql As String = ""
        Dim drC As DataTable = Nothing
        Dim Encoding As String
        Try

            ' Looks up where this attribute sits on the form. It matches the form code and version
            ' held in clR plus the attribute code, so callers must set clR.Form and clR.Version
            ' before the first call.
            sTSql = " SELECT cfa_encoding, cfa_row, cfa_col, cfa_attrcode, cfa_index, cfa_attrname FROM certificateformattr "
            sTSql += " WHERE cfa_form = '" & clR.Form & "' "
            sTSql += " AND cfa_version = '" & clR.Version & "' "
            sTSql += " AND cfa_attrcode = '" & AttrCode & "' "
            ' The index narrows the match to one item for codes starting with "co", and for "tx발병"
            ' codes when an index is passed. For example, co치료기간 with Idx "002" selects only the
            ' third item. All other codes ignore Idx.
            If Microsoft.VisualBasic.Left(AttrCode, 2) = "co" Or (Microsoft.VisualBasic.Left(AttrCode, 4) = "tx발병" And Idx <> "") Then
                sTSql += " AND cfa_index = '" & Idx & "' "
            End If
            drC = My_SELECT(myCon, sTSql, WSREC.DBDir)


            ' An attribute the form version does not define is skipped without logging, so a call
            ' for such a code writes nothing.
            If drC.Rows.Count = 0 Then
                drC = Nothing
                Exit Sub
            End If

            ' Only the first matching row is used. CLADataConvArray writes one row for every match
            ' instead.
            Dim dr2 As DataRow = drC.Rows(0)
            Encoding = Trim(dr2("cfa_encoding") & "")

            claR.Row = Trim(dr2("cfa_row"))
            claR.Col = Trim(dr2("cfa_col"))
            claR.AttrCode = Trim(dr2("cfa_attrcode") & "")
            claR.AttrName = Trim(dr2("cfa_attrname") & "")
            claR.AttrSeq = If(Trim(dr2("cfa_index") & "") = "", "", Trim(dr2("cfa_index") & ""))
            ' claR.Value keeps the value as passed. The CR/LF trim below changes only the local
            ' Value that gets written, so "A01" followed by a line break is stored as "A01".
            claR.Value = Value

            If AttrCode = "ta상병코드" Then
                Value = Value.TrimEnd(ControlChars.Cr, ControlChars.Lf)
            End If

            'SeQ 산출
            claR.Seq = MaxSeqSeek(claR.clAuto)

            ' cla_auto is given NULL so MySQL assigns it. The row is tied to the certificate
            ' through claR.clAuto, which the caller must have set. Row, Col and Seq go into the
            ' text unquoted.
            tSql = " REPLACE INTO certificatelistattr "
            tSql &= " ( cla_auto , cla_clauto , cla_row , cla_col , cla_seq , cla_attrcode , cla_attrname , cla_attrseq , cla_value , cla_certyn , "
            tSql &= " cla_dc , cla_inuser , cla_upuser , cla_dcuser , cla_indate , cla_update , cla_dcdate , cla_insign , cla_upsign , cla_dcsign , "
            tSql &= " cla_incert , cla_upcert , cla_dccert , cla_etc1 , cla_etc2 , cla_etc3 , cla_etc4 , cla_etc5 ) "
            tSql &= " VALUES ( "
            tSql &= " NULL , " & claR.clAuto & " , " & claR.Row & " , " & claR.Col & " , " & claR.Seq & " , '" & claR.AttrCode & "' , '" & claR.AttrName & "' , '" & claR.AttrSeq & "' , "
            ' A cfa_encoding of "1" marks a field stored encrypted: the Encryptsql expression is
            ' inserted without quotes. Any other setting writes the value quoted through GetStr.
            If Encoding = "1" Then
                tSql &= " " & Encryptsql(Value) & " , "
            Else
                tSql &= " '" & GetStr(Value, 0) & "' , "
            End If
            ' After cla_value come cla_certyn '', cla_dc '0' and cla_inuser from clR.Username. The
            ' update, cancel and date columns are empty strings, and the three sign columns are
            ' NULL.
            tSql &= " '' , '0' , '" & clR.Username & "'  , '' , '' , '' , '' , '' , NULL , NULL , NULL , "
            tSql &= " '' , '' , '' , '' , '' , '' , '' , '' ) "

            My_EXECUTE(myCon, tSql, WSREC.DBDir)

        Catch sx As Exception
            ' Any failure is logged with the insert text and swallowed, so the caller moves on to
            ' its next attribute. The text is empty if the failure came during the lookup.
            ErrLog("csp제증명Conv", "Frm제증명Con.CLADataConv()", tSql, True)
        End Try
        drC = Nothing
    End Sub

    ''' <summary>
    ''' 데이터변환부(어레이)
    ''' </summary>
    Private Sub CLADataConvArray(ByVal AttrCode As String, ByVal Value As String, Optional ByVal Idx As String = "")
        Dim tSql As String = ""
        Dim sTSql As String = ""
        Dim drC As DataTable = Nothing
        Dim Encoding As String
        Try

            sTSql = " SELECT cfa_encoding, cfa_row, cfa_col, cfa_attrcode, cfa_index, cfa_attrname FROM certificateformattr "
            sTSql += " WHERE cfa_form = '" & clR.Form & "' "
            sTSql += " AND cfa_version = '" & clR.Version & "' "
            sTSql += " AND cfa_attrcode = '" & AttrCode & "' "
            If Microsoft.VisualBasic.Left(AttrCode, 2) = "co" Then
                sTSql += " AND cfa_index = '" & Idx & "' "
            End If
            drC = My_SELECT(myCon, sTSql, WSREC.DBDir)

            If drC.Rows.Count = 0 Then
                drC = Nothing
                Exit Sub
            End If

            ' Each matching form cell gets its own row with the same value. A name placed at two
            ' spots on the form produces two rows.
            For Each dr2 As DataRow In drC.Rows
                Encoding = Trim(dr2("cfa_encoding") & "")

                claR.Row = Trim(dr2("cfa_row"))
                claR.Col = Trim(dr2("cfa_col"))
                claR.AttrCode = Trim(dr2("cfa_attrcode") & "")
                claR.AttrName = Trim(dr2("cfa_attrname") & "")
                claR.AttrSeq = If(Trim(dr2("cfa_index") & "") = "", "", Trim(dr2("cfa_index") & ""))
                claR.Value = Value

                ' Value is reassigned here, so once the first row trims it, later rows also
                ' receive the trimmed text.
                If AttrCode = "ta상병코드" Then
                    Value = Value.TrimEnd(ControlChars.Cr, ControlChars.Lf)
                End If

                'SeQ 산출
                claR.Seq = MaxSeqSeek(claR.clAuto)

                ' Seq is taken again for every row inside the loop.
                tSql = " REPLACE INTO certificatelistattr "
                tSql &= " ( cla_auto , cla_clauto , cla_row , cla_col , cla_seq , cla_attrcode , cla_attrname , cla_attrseq , cla_value , cla_certyn , "
                tSql &= " cla_dc , cla_inuser , cla_upuser , cla_dcuser , cla_indate , cla_update , cla_dcdate , cla_insign , cla_upsign , cla_dcsign , "
                tSql &= " cla_incert , cla_upcert , cla_dccert , cla_etc1 , cla_etc2 , cla_etc3 , cla_etc4 , cla_etc5 ) "
                tSql &= " VALUES ( "
                tSql &= " NULL , " & claR.clAuto & " , " & claR.Row & " , " & claR.Col & " , " & claR.Seq & " , '" & claR.AttrCode & "' , '" & claR.AttrName & "' , '" & claR.AttrSeq & "' , "
                If Encoding = "1" Then
                    tSql &= " " & Encryptsql(Value) & " , "
                Else
                    tSql &= " '" & GetStr(Value, 0) & "' , "
                End If
                tSql &= " '' , '0' , '" & clR.Username & "'  , '' , '' , '' , '' , '' , NULL , NULL , NULL , "
                tSql &= " '' , '' , '' , '' , '' , '' , '' , '' ) "

                My_EXECUTE(myCon, tSql, WSREC.DBDir)

            Next


        Catch sx As Exception
            ' The log names CLADataConv. An exception ends the loop, and rows already written stay
            ' in place.
            ErrLog("csp제증명Conv", "Frm제증명Con.CLADataConv()", tSql, True)
        End Try
        If drC IsNot Nothing Then drC.Dispose()
        drC = Nothing
    End Sub

    '''<summary>
    ''' 기존에 등록된 양식만 등록함.
    ''' </summary>
    Private Function FormListChk(ByVal Form As String, ByVal Version As String, ByVal Num As String) As Double
        ' Returns cl_auto of the first non-cancelled certificate-list row for this form, version
        ' and number. It returns 0 when there is no such row or when the query throws.
        Dim dr As DataTable = Nothing
        Dim tSql As String = ""
        Try

            tSql = " SELECT * FROM certificatelist "
            tSql += " WHERE cl_form = '" & Form & "' "
            tSql += " AND cl_version = '" & Version & "' "
            tSql += " AND cl_num = '" & Num & "' "
            tSql += " AND cl_dc <> '1' "


            dr = My_SELECT(myCon, tSql, WSREC.DBDir)
        Catch sx As Exception
            ErrLog("csp제증명Conv", "Frm제증명Conv.FormListChk()", tSql, True)
            Return 0
        End Try
        If dr.Rows.Count = 0 Then
            Return 0
        Else
            ' cl_auto is converted to Double implicitly because Option Strict is off.
            Return dr.Rows(0)("cl_auto")
        End If
    End Function

End Class
