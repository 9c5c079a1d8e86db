' Copies certificate master data from the server database (reached through svCon) into the local
' database (reached through myCon and WSREC.DBDir), and holds the form's checkbox handlers and its
' convert button. The attribute and item loaders read all server rows first, clear the local
' table, then re-insert row by row. The form-attribute loader writes everything in one REPLACE and
' then trims stale higher sequences. The form loader copies one form's file as text. The convert
' button runs each selected conversion in a fixed order, and VersionConv lowers a local setup
' value when it is ahead of the server.
Imports System.Text
Imports cspModCommon.modCommon
Imports cspModels.Model.CertificateFormAttr
Imports DevComponents.DotNetBar.Controls
Imports cspModels
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports cspVarSetup
Imports UserControl
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Local certificateattr ends up as a copy of the server table. A failed DELETE is only logged,
    ''' and the REPLACE inserts still run, so keyed rows are then overwritten in place. Each row's
    ''' insert has its own Try, so one bad row is logged and the loop moves on to the next.
    ''' </summary>
    Private Sub AttrDownLoad()
        Dim SqlStr As String = ""
        Dim insSQL As String = ""
        Dim dT As DataTable = Nothing

        Try
            SqlStr = " SELECT * FROM certificateattr"
            dT = My_SELECT(svCon, SqlStr, "certification")
        Catch ex As Exception
            cspModCommon.modCommon.ErrLog("csp제증명Conv", ex.Message, SqlStr, True)
        End Try

        ' Returns without the DELETE below when the server has no rows or cannot be read, so the
        ' local table is then left as it was.
        If dT Is Nothing OrElse dT.Rows.Count = 0 Then
            dT = Nothing
            Exit Sub
        End If

        ' The DELETE runs only after the server read has returned rows, so local data is cleared
        ' only when there is something to put back.
        Try
            insSQL = " DELETE FROM certificateattr"
            My_EXECUTE(myCon, insSQL, WSREC.DBDir)
        Catch ex As Exception
            cspModCommon.modCommon.ErrLog("csp제증명Conv", "Frm제증명Conv.AttrDownLoad()", insSQL, True)
        End Try

        For Each dR As DataRow In dT.Rows()
            ' String fields are quoted and passed through SqlString. The four Integer fields are
            ' concatenated unquoted, so they must hold numbers.
            Dim ca_attrcode, ca_attrname, ca_type, ca_encoding, ca_base, ca_basetext, ca_button, ca_multiline, ca_textinput, ca_etc1, ca_etc2 As String
            Dim ca_length, ca_negdigit, ca_width, ca_height As Integer

            ' Appending "" turns a DBNull into an empty string before Trim, so null text columns
            ' are stored as ''.
            ca_attrcode = Trim(dR("ca_attrcode") & "")
            ca_attrname = Trim(dR("ca_attrname") & "")
            ca_type = Trim(dR("ca_type") & "")
            ca_encoding = Trim(dR("ca_encoding") & "")
            ca_base = Trim(dR("ca_base") & "")
            ' The Trim result is converted implicitly to Integer here, outside any Try. A value
            ' that cannot convert throws out of the whole sub rather than skipping the row.
            ca_length = Trim(dR("ca_length"))
            ca_basetext = Trim(dR("ca_basetext") & "")
            ca_button = Trim(dR("ca_button") & "")
            ca_multiline = Trim(dR("ca_multiline") & "")
            ca_negdigit = Trim(dR("ca_negdigit"))
            ca_textinput = Trim(dR("ca_textinput") & "")
            ca_width = Trim(dR("ca_width"))
            ca_height = Trim(dR("ca_height"))
            ca_etc1 = Trim(dR("ca_etc1") & "")
            ca_etc2 = Trim(dR("ca_etc2") & "")

            Try
                ' The column list and the VALUES order must match position for position. ca_etc3
                ' to ca_etc5 are not read from the server and are written as empty strings.
                insSQL = " REPLACE INTO certificateattr"
                insSQL += " ( ca_attrcode, ca_attrname, ca_type, ca_encoding, ca_base, ca_length, ca_basetext, ca_button, ca_multiline, ca_negdigit, "
                insSQL += " ca_textinput, ca_width, ca_height, ca_etc1, ca_etc2, ca_etc3, ca_etc4, ca_etc5 ) "
                insSQL += " VALUES ( "
                insSQL += " '" & SqlString(ca_attrcode) & "' , '" & SqlString(ca_attrname) & "' , '" & SqlString(ca_type) & "' , '" & SqlString(ca_encoding) & "' , '" & SqlString(ca_base) & "' , " & ca_length & " , '" & SqlString(ca_basetext) & "' , '" & SqlString(ca_button) & "' , '" & SqlString(ca_multiline) & "' , " & ca_negdigit & " , "
                insSQL += " '" & SqlString(ca_textinput) & "' , " & ca_width & " , " & ca_height & " , '" & SqlString(ca_etc1) & "' , '" & SqlString(ca_etc2) & "' , '' , '' , '' ) "
                My_EXECUTE(myCon, insSQL, WSREC.DBDir)
            Catch ex As Exception
                cspModCommon.modCommon.ErrLog("csp제증명Conv", "Frm제증명Conv.AttrDownLoad()", insSQL, True)
            End Try
        Next

        dT = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same read, delete and refill sequence as AttrDownLoad for certificateattrsitem.
    ''' Only cai_attrcode, cai_seq and cai_item are carried over, and all five etc columns are
    ''' written empty.
    ''' </summary>
    Private Sub AttrItemDownLoad()
        Dim SqlStr As String = ""
        Dim dT As DataTable = Nothing

        Dim insSQL As String = ""
        Dim cai_attrcode, cai_item As String
        Dim cai_seq As Integer

        Try
            SqlStr = " SELECT * FROM certificateattrsitem"
            dT = My_SELECT(svCon, SqlStr, "certification")
        Catch ex As Exception
            cspModCommon.modCommon.ErrLog("csp제증명Conv", "Frm제증명Conv.AttrItemDownLoad()", SqlStr, True)
        End Try

        ' If the server read failed or returned nothing, the sub returns before the DELETE, so the
        ' local item table keeps its rows.
        If dT Is Nothing OrElse dT.Rows.Count = 0 Then
            dT = Nothing
            Exit Sub
        End If

        Try
            insSQL = " DELETE FROM certificateattrsitem"
            My_EXECUTE(myCon, insSQL, WSREC.DBDir)
        Catch ex As Exception
            cspModCommon.modCommon.ErrLog("csp제증명Conv", "Frm제증명Conv.AttrItemDownLoad()", insSQL, True)
        End Try

        For Each dR As DataRow In dT.Rows()
            cai_attrcode = Trim(dR("cai_attrcode") & "")
            ' cai_seq goes into the SQL unquoted, so it must convert to an Integer; a failed
            ' conversion throws outside the Try.
            cai_seq = Trim(dR("cai_seq"))
            cai_item = Trim(dR("cai_item") & "")

            Try
                insSQL = " REPLACE INTO certificateattrsitem"
                insSQL += " ( cai_attrcode, cai_seq, cai_item, cai_etc1, cai_etc2, cai_etc3, cai_etc4, cai_etc5 ) "
                insSQL += " VALUES ( "
                insSQL += " '" & SqlString(cai_attrcode) & "' , " & cai_seq & " , '" & SqlString(cai_item) & "' , '' , '' , '' , '' , '' ) "
                My_EXECUTE(myCon, insSQL, WSREC.DBDir)
            Catch ex As Exception
                cspModCommon.modCommon.ErrLog("csp제증명Conv", "Frm제증명Conv.AttrItemDownLoad()", insSQL, True)
            End Try
        Next

        dT = Nothing
    End Sub

    ''' <summary>
    ''' Text columns get &amp; "" and Trim, so null becomes ''. Seq, Row, Col, Size and MaxRows are
    ''' assigned straight from the row without a null guard.
    ''' </summary>
    Private Shared Function cfaReadFromDR(ByVal dR As DataRow) As cfaRecord

        Return New cfaRecord With {
            .Seq = dR("cfa_seq"),
            .FormName = Trim(dR("cfa_formname") & ""),
            .AttrCode = Trim(dR("cfa_attrcode") & ""),
            .Index = Trim(dR("cfa_index") & ""),
            .AttrName = Trim(dR("cfa_attrname") & ""),
            .Type = Trim(dR("cfa_type") & ""),
            .Encoding = Trim(dR("cfa_encoding") & ""),
            .Row = dR("cfa_row"),
            .Col = dR("cfa_col"),
            .Size = dR("cfa_size"),
            .MaxRows = dR("cfa_maxrows"),
            .Caltype = Trim(dR("cfa_caltype") & ""),
            .Calculation = Trim(dR("cfa_calculation") & "")
        }
    End Function

    ''' <summary>
    ''' Returns False and leaves local rows untouched when the server has no rows for this form and
    ''' version. Otherwise one multi-row REPLACE writes every server row, and a DELETE then removes
    ''' local rows above the highest server seq. For example, server seqs 1 to 5 against local seqs
    ''' 1 to 8 leaves local seqs 1 to 5. There is no Try, so database errors reach the caller.
    ''' </summary>
    Friend Function FormAttrDownLoad(ByVal Form As String, ByVal Version As String) As Boolean
        Dim dT As DataTable = Nothing
        Dim FormAttrList As List(Of String)
        Dim stSql As String
        ' -1 marks that no seq has been seen yet. It stays -1 only if every server seq is -1 or
        ' lower, and in that case the trimming DELETE is skipped.
        Dim maxseq As Integer = -1

        stSql = " SELECT * FROM certificateformattr "
        ' Form and Version are placed between quotes directly, without SqlString, both here and in
        ' the later DELETE.
        stSql += " WHERE cfa_form = '" & Form & "' "
        stSql += " AND cfa_version = '" & Version & "' "
        stSql += " ORDER BY cfa_seq ASC "

        dT = My_SELECT(svCon, stSql, "certification")

        If dT.Rows.Count = 0 Then
            dT.Dispose()
            Return False
        End If

        FormAttrList = New List(Of String)()

        For Each dR As DataRow In dT.Rows
            Dim cfaRec As cfaRecord = cfaReadFromDR(dR)

            ' Each tuple follows the column order listed below. The five trailing '' values fill
            ' cfa_etc1 to cfa_etc5, and Form and Version are repeated in every tuple.
            Dim attrTuple As String = $"('{Form}', '{Version}', {cfaRec.Seq}, '{SqlString(cfaRec.FormName)}', '{SqlString(cfaRec.AttrCode)}', '{SqlString(cfaRec.Index)}', '{SqlString(cfaRec.AttrName)}', '{SqlString(cfaRec.Type)}', '{SqlString(cfaRec.Encoding)}', {cfaRec.Row}, {cfaRec.Col}, {cfaRec.Size}, {cfaRec.MaxRows}, '{SqlString(cfaRec.Caltype)}', '{SqlString(cfaRec.Calculation)}', '', '', '', '', '')"
            FormAttrList.Add(attrTuple)

            If cfaRec.Seq > maxseq Then maxseq = cfaRec.Seq
        Next

        dT.Dispose()
        dT = Nothing

        stSql = " REPLACE INTO certificateformattr"
        stSql += " ( cfa_form, cfa_version, cfa_seq, cfa_formname, cfa_attrcode, cfa_index, cfa_attrname, cfa_type, cfa_encoding, cfa_row, "
        stSql += " cfa_col, cfa_size, cfa_maxrows, cfa_caltype, cfa_calculation, cfa_etc1, cfa_etc2, cfa_etc3, cfa_etc4, cfa_etc5 ) "
        stSql += " VALUES "
        ' Join produces "(…), (…), (…)", so all rows go to the database in one statement.
        stSql += Join(FormAttrList.ToArray(), ", ")

        My_EXECUTE(myCon, stSql, WSREC.DBDir)

        ' Because the REPLACE has already written seqs up to maxseq, this DELETE removes only
        ' leftovers that the server no longer has.
        If maxseq <> -1 Then
            stSql = " DELETE FROM certificateformattr "
            stSql += " WHERE cfa_form = '" & Form & "' "
            stSql += " AND cfa_version = '" & Version & "' "
            stSql += " AND cfa_seq > " & maxseq
            My_EXECUTE(myCon, stSql, WSREC.DBDir)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Takes the first matching server row and writes it locally with a single REPLACE. Returns
    ''' False with no local write when no row matches or cf_file is null. Version is ByRef but is
    ''' not changed here.
    ''' </summary>
    Private Function FormDownLoad(ByVal Form As String, ByRef Version As String) As Boolean

        Dim SqlStr As String = ""
        Dim dT As DataTable = Nothing

        SqlStr = " SELECT cf_formname, cf_class, cf_jungji, cf_file FROM certificateform"
        SqlStr += " WHERE cf_form = '" & Form & "' "
        SqlStr += " AND cf_version = '" & Version & "' "

        dT = My_SELECT(svCon, SqlStr, "certification")

        If dT.Rows.Count = 0 Then
            dT = Nothing
            Return False
        End If

        Dim dR As DataRow = dT.Rows(0)
        Dim Formname As String = Trim(dR("cf_formname") & "")
        Dim FormClass As String = Trim(dR("cf_class") & "")
        Dim Jungji As String = Trim(dR("cf_jungji") & "")
        ' A null cf_file becomes Nothing, which later makes the function return False before
        ' anything is written.
        Dim bFile As Byte() = If(dR.IsNull("cf_file"), Nothing, CType(dR("cf_file"), Byte()))

        ' The bytes are decoded with code page 949 because the file is written back as a quoted
        ' SQL string literal, not as binary. The string goes through SqlString before insertion.
        Dim cfFile As String = If(bFile Is Nothing, "", Encoding.GetEncoding(949).GetString(bFile))

        dT.Dispose()
        dT = Nothing

        If bFile Is Nothing Then
            Return False
        End If

        ' REPLACE … SET replaces the whole local row for this key. The etc columns are reset to ''
        ' and not copied from the server.
        SqlStr = " REPLACE certificateform SET "
        SqlStr += " cf_form = '" & Form & "', "
        SqlStr += " cf_version = '" & Version & "', "
        SqlStr += " cf_formname = '" & SqlString(Formname) & "', "
        SqlStr += " cf_class = '" & SqlString(FormClass) & "', "
        SqlStr += " cf_file = '" & SqlString(cfFile) & "', "
        SqlStr += " cf_jungji = '" & SqlString(Jungji) & "', "
        SqlStr += " cf_etc1 = '', "
        SqlStr += " cf_etc2 = '', "
        SqlStr += " cf_etc3 = '', "
        SqlStr += " cf_etc4 = '', "
        SqlStr += " cf_etc5 = '' "

        My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

        Return True
    End Function

    ''' <summary>
    ''' When chkAll is fully checked, every per-form checkbox is disabled; otherwise they are all
    ''' enabled again.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged

        ' The first = is an assignment and the second a comparison, so chkyyRequest is enabled
        ' exactly when chkAll.Checked is False. The boxes below test CheckState instead.
        chkyyRequest.Enabled = chkAll.Checked = False
        If chkAll.CheckState = CheckState.Checked Then
            chkIlban.Enabled = False
            chkEngJindan.Enabled = False
            chkSanghei.Enabled = False
            chkByongsa.Enabled = False
            chkSamang.Enabled = False
            chkJang.Enabled = False
            chkHilban.Enabled = False
            chkJangJindan.Enabled = False
            chkGnroJindan.Enabled = False
            chkSogoen.Enabled = False
            chkBSogoen.Enabled = False
            chkJgSogoen.Enabled = False
            chkHSogoen.Enabled = False
            chkEye.Enabled = False
            chkSigagSogoen.Enabled = False
            chkIbWhakin.Enabled = False
            chkJinWhakin.Enabled = False
            chkTongWhakin.Enabled = False
            chkSusul.Enabled = False
            chkBorn.Enabled = False
            chkEngBorn.Enabled = False
            chkJangsu.Enabled = False
            chkSasan.Enabled = False
            chkRequest.Enabled = False
            chkUrClient.Enabled = False
            chkIlsuOrder.Enabled = False
            chkAdopt.Enabled = False
            chkRecruit.Enabled = False
            chkSo.Enabled = False
            chkCovidsinsok.Enabled = False
            chkCovidPCR.Enabled = False
        Else
            chkIlban.Enabled = True
            chkEngJindan.Enabled = True
            chkSanghei.Enabled = True
            chkByongsa.Enabled = True
            chkSamang.Enabled = True
            chkJang.Enabled = True
            chkHilban.Enabled = True
            chkJangJindan.Enabled = True
            chkGnroJindan.Enabled = True
            chkSogoen.Enabled = True
            chkBSogoen.Enabled = True
            chkJgSogoen.Enabled = True
            chkHSogoen.Enabled = True
            chkEye.Enabled = True
            chkSigagSogoen.Enabled = True
            chkIbWhakin.Enabled = True
            chkJinWhakin.Enabled = True
            chkTongWhakin.Enabled = True
            chkSusul.Enabled = True
            chkBorn.Enabled = True
            chkEngBorn.Enabled = True
            chkJangsu.Enabled = True
            chkSasan.Enabled = True
            chkRequest.Enabled = True
            chkUrClient.Enabled = True
            chkIlsuOrder.Enabled = True
            chkAdopt.Enabled = True
            chkRecruit.Enabled = True
            chkSo.Enabled = True
            chkCovidsinsok.Enabled = True
            chkCovidPCR.Enabled = True
        End If
    End Sub

    Private Sub chkTerm_CheckedChanged(sender As Object, e As EventArgs) Handles chkTerm.CheckedChanged

        ' Indeterminate enables the group just as Checked does.
        If chkTerm.CheckState = CheckState.Unchecked Then
            grpTerm.Enabled = False
        Else
            grpTerm.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The button is disabled while the chosen work runs and re-enabled before the completion
    ''' message. On tab 0, each checked option runs in the order written, so earlier conversions
    ''' finish before later ones start. Tab 1 runs ConvStart alone.
    ''' </summary>
    Private Sub cmdConv_Click(sender As Object, e As EventArgs) Handles cmdConv.Click

        cmdConv.Enabled = False

        If sTabConv.SelectedTabIndex = 0 Then
            If chkProgram.Checked = True Then Call ProgramConv()
            If chkAuth.Checked = True Then Call AuthorityConv()
            If chkVersionConv.Checked = True Then Call VersionConv()
            If chkNt.Checked = True Then Call NoticeConv()

            If chkMRForm.Checked = True Then mrFormConv() '//ehr자료실

            If chkMrf.Checked = True Then
                mrfConv(Nothing) '//전자차트정보
            End If

            If chkPiInfo.Checked = True Then
                PiInfoConv("cs2002", "piinformation")
            End If

            If chkTblConv.Checked = True Then TableConv() '//DM001~017
            If chkBaseList.Checked = True Then baseListConv() '//BaseList

            If chkCashYong.Checked = True Then SetupConv() '//현금영수증 용도변환


            If chkSelfChart.Checked = True Then cprtConv() '//보험 자가차트 변환

            If chkLtcConv.Checked = True Then LtcConv() '//보험시설 전환

            If chk신검사실변환.Checked = True Then
                ' st is typed Object, so LabConv is bound at run time. Its name and argument list
                ' are checked only when this line executes.
                Dim st As Object = DllReflection("cspDataMng.exe", "clsLabConv")

                st.LabConv(dtiGumsaSymd.Value, dtiGumsaEymd.Value, Bar, chk신검사실변환완료.Checked)
            End If

            If chkCaptureConv.Checked = True Then '//차트Capture변환
                CaptureConv()
            End If

            If chkSusulConv.Checked = True Then '//수술일정 변환
                SusulTblConv()
            End If

            If chkConvJegoSetup.Checked = True Then JegoSetupConv() '//제증명 setup.183 특수처리
        ElseIf sTabConv.SelectedTabIndex = 1 Then
            ConvStart()
        End If

        cmdConv.Enabled = True
        cspModCommon.modCommon.Msg("변환이 모두 완료되었습니다.", MessageBoxButtons.OK, 1, "")

    End Sub

    ''' <summary>
    ''' Only runs when the local mc table exists. Each mc row whose mc_jinchal sorts after '00' as
    ''' text is copied into a row with mc_jinchal '00', with every other column unchanged, and the
    ''' source rows are kept.
    ''' </summary>
    Private Sub BundlingConv()
        Dim stSql As String
        If TableExist(myCon, "", WSREC.DBDir, "mc", False) Then
            stSql = "
REPLACE INTO mc ( 
  mc_code, mc_jinchal, mc_hmcode, mc_jungji, mc_myung,
  mc_username, mc_chk, mc_bu, mc_etc1, mc_etc2,
  mc_etc3, mc_grpcheck, mc_lgroup, mc_lgroupname, mc_mgroup,
  mc_mgroupname, mc_sgroup, mc_sgroupname, mc_etc4, mc_etc5,
  mc_etc6, mc_etc7, mc_etc8, mc_etc9, mc_etc10
)
SELECT 
  mc_code, '00' AS mc_jinchal, mc_hmcode, mc_jungji, mc_myung,
  mc_username, mc_chk, mc_bu, mc_etc1, mc_etc2,
  mc_etc3, mc_grpcheck, mc_lgroup, mc_lgroupname, mc_mgroup,
  mc_mgroupname, mc_sgroup, mc_sgroupname, mc_etc4, mc_etc5,
  mc_etc6, mc_etc7, mc_etc8, mc_etc9, mc_etc10
FROM mc
WHERE mc_jinchal > '00'"
            DpExecute(myCon, stSql, Nothing, WSREC.DBDir)
        End If
    End Sub

    ''' <summary>
    ''' Forces the first field of setup 00/183 to "Y". If it was not already "Y", the second field
    ''' is also set to "Y". Array.Resize keeps only two fields, so "N,N,X" becomes "Y,Y", while
    ''' "Y,N,X" becomes "Y,N".
    ''' </summary>
    Private Sub JegoSetupConv()
        Dim HosCode As String = "00"
        Dim Kwamok As String = "183"

        Dim OldStr As String = ServerSetupRead(HosCode, Kwamok)

        Dim newStr As String()
        ' If the setup read returns Nothing, ?. leaves newStr as Nothing, and Array.Resize then
        ' creates a two-element array of Nothing.
        newStr = OldStr?.Split(","c)

        Array.Resize(newStr, 2)

        ' A Nothing element compares as unequal to "Y" here, so an empty setup ends up as "Y,Y".
        If newStr(0) <> "Y" Then
            newStr(0) = "Y"
            newStr(1) = "Y"
        End If

        Call cspModCommon.SetupData.Update(HosCode, Kwamok, String.Join(",", newStr))

    End Sub

    ''' <summary>
    ''' Reads the highest vl_version from the server's versionlist and writes it to local setup
    ''' 00/098 only when WSREC.Setup59 is greater. A local value ahead of the server is pulled back,
    ''' and nothing happens otherwise.
    ''' </summary>
    Private Sub VersionConv()
        Dim GetRecentVersion As Func(Of String) =
            Function()
                Dim maxVersion As String = "V10040001"

                Dim stSql As String
                ' IFNULL makes an empty versionlist report "V10040001" instead of null, and MAX
                ' still returns one row.
                stSql = $"SELECT IFNULL(MAX(vl_version), '{maxVersion}') maxver FROM versionlist"
                Dim dt As DataTable = My_SELECT(svCon, stSql, "cpm")
                If dt.Rows.Count > 0 Then
                    maxVersion = dt.Rows(0).Item("maxver")
                End If
                dt.Dispose()

                Return maxVersion
            End Function


        Dim UpdateCertMasterVersion As Action(Of String) =
            Sub(versionString As String)
                Dim stSql As String
                stSql = $"
UPDATE setup SET
  su_value = '{SqlString(versionString)}'
WHERE su_kwamok = '00' 
AND su_no = '098'"
                My_EXECUTE(myCon, stSql, WSREC.DBDir)
            End Sub

        Dim RecentVersion As String = GetRecentVersion()
        Dim LocalVersion As String = WSREC.Setup59
        ' The versions are compared as strings, not numbers. For example, "V10050002" >
        ' "V10040001", so the server value would be written. Strings of different lengths may not
        ' order numerically.
        If LocalVersion > RecentVersion Then
            UpdateCertMasterVersion(RecentVersion)
        End If
    End Sub


End Class
