Imports System.IO

' The 기본 tab: each job ticked alone (the boxes the designer ticks are unticked first), run by 변환 on rows
' made for it, then the rules the jobs rest on.
Public Class BasicTests
    ''' <summary>
    ''' Ui.Convert returns every message shown during the run, so comparing against this single text
    ''' fails the test on any extra warning or error box as well as on a missing closing message.
    ''' </summary>
    Private Const Done As String = "변환이 모두 완료되었습니다."

    ''' <summary>Opens the program with no box ticked on the 기본 tab, runs body on it and disposes it.</summary>
    Private Shared Sub WithForm(body As Action(Of frmConv))
        Dim frm = Ui.Open()
        Try
            ' Untick runs before body so the boxes ticked by default do not run their jobs
            ' alongside the one under test and change the rows its assertions read.
            Ui.Untick(frm)
            body(frm)
        Finally
            ' Dispose sits in Finally so a failing assertion inside body still releases the form
            ' before the next test opens its own.
            Ui.Dispose(frm)
        End Try
    End Sub

    ''' <summary>Ticks box, presses 변환 and expects only the closing message.</summary>
    Private Shared Sub Convert(frm As frmConv, box As String)
        ' The returned list is compared as a whole, so the job must finish without showing any
        ' other message.
        Assert.Equal({Done}, Ui.Convert(frm, 0, box))
    End Sub

    ''' <summary>
    ''' Used by the one-job tests that need a single run; tests that convert twice or press buttons
    ''' call WithForm directly to keep one form across their steps.
    ''' </summary>
    Private Shared Sub ConvertAlone(box As String)
        WithForm(Sub(frm) Convert(frm, box))
    End Sub

    ''' <summary>Presses button, answering its question with answer; returns the boxes shown.</summary>
    Private Shared Function Press(frm As frmConv, button As String, answer As DialogResult) As List(Of String)
        ' The reconvert tests press with No to show only the question appears and nothing changes,
        ' then with Yes to force the job.
        Return Ui.Run(Sub() Ui.Find(Of Button)(frm, button).PerformClick(), answer)
    End Function

    ''' <summary>Creates a clinic table from the program's own schema file.</summary>
    Private Shared Sub Schema(name As String)
        ' The schema file uses the @table placeholder for its table name; for example,
        ' Schema("pronew") reads Schema\pronew.sql under Db.Folder and creates pronew in the
        ' clinic database.
        Db.Exec(Db.Clinic, File.ReadAllText(Path.Combine(Db.Folder, "Schema", name & ".sql")).Replace("@table", name))
    End Sub

    ''' <summary>Rows of a query joined: columns by "|", rows by ";".</summary>
    Private Shared Function Joined(sql As String) As String
        ' DBNull values join as empty text, so a NULL column shows as nothing between bars, as in
        ' the trailing "|" of the pronew row; an empty result gives "". Queries without ORDER BY
        ' are only used where a single row is expected.
        Return String.Join(";", Db.Rows(Db.Clinic, sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Function

    Private Shared Sub Pro(code As String, myung As String, Optional etc1 As String = "")
        ' The server's menu rows all share index "1", group 기본 and seq 3;
        ' ProgramConvRebuildsOldPronewFromServer expects the row given pro_etc1 "N" to be left out
        ' of the clinic copy.
        Db.Insert(Db.Central, "test.pronew", "pro_index", "1", "pro_code", code, "pro_group", "기본", "pro_myung", myung, "pro_seq", 3, "pro_etc1", etc1)
    End Sub

    Private Shared Sub AuthTables()
        ' auth names a program by its name (auth_pro), while pronew carries the code, so the auth
        ' job has to look the code up by name, as P001 for 접수 in AuthorityConvBuildsAuthnew.
        Db.Table(Db.Clinic, "auth", "auth_index", "auth_user", "auth_pro", "auth_auth", "auth_select", "auth_insert", "auth_update",
                 "auth_delete", "auth_print", "auth_etc1", "auth_etc2", "auth_etc3")
        Db.Table(Db.Clinic, "pronew", "pro_index", "pro_code", "pro_myung")
    End Sub

    ''' <summary>An auth row; flags are auth, select, insert, update, delete, print joined by ",".</summary>
    Private Shared Sub Auth(user As String, pro As String, flags As String)
        ' flags must split into at least six fields; "1,,,,," gives six, five of them empty.
        Dim f = flags.Split(","c)
        ' auth_etc2 is left unset so the expected authnew row shows the etc columns carried over,
        ' with the missing one empty ("e1||e3").
        Db.Insert(Db.Clinic, "auth", "auth_index", "1", "auth_user", user, "auth_pro", pro, "auth_auth", f(0), "auth_select", f(1),
                  "auth_insert", f(2), "auth_update", f(3), "auth_delete", f(4), "auth_print", f(5), "auth_etc1", "e1", "auth_etc3", "e3")
    End Sub

    ''' <summary>
    ''' Ordered by user and then program code, so rows from several auth entries compare in a fixed
    ''' order.
    ''' </summary>
    Private Const AuthNew As String = "SELECT auth_procode, auth_promyung, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print FROM authnew ORDER BY auth_user, auth_procode"

    Private Shared Sub McTable()
        ' Fifteen named columns plus etc1 to etc10 make 25 columns, each prefixed mc_.
        Dim cols = "code jinchal hmcode jungji myung username chk bu grpcheck lgroup lgroupname mgroup mgroupname sgroup sgroupname".Split(" "c).
            Concat(Enumerable.Range(1, 10).Select(Function(i) "etc" & i)).Select(Function(c) "mc_" & c)
        ' The (mc_code, mc_jinchal) key makes the job's copy of a row under jinchal '00' meet any
        ' '00' row already there; the rules test expects that row overwritten.
        Db.Table(Db.Clinic, "mc", cols.Concat({"PRIMARY KEY (mc_code, mc_jinchal)"}).ToArray())
    End Sub

    Private Shared Sub Setup(no As String, value As String, Optional kwamok As String = "00")
        ' SetupConvRewritesCashReceiptSettings adds one row under kwamok "01" and expects it
        ' unchanged, so the setup jobs are shown to touch only kwamok "00".
        Db.Insert(Db.Clinic, "setup", "su_kwamok", kwamok, "su_no", no, "su_value", value)
    End Sub

    Private Const SetupRows As String = "SELECT su_kwamok, su_no, su_value FROM setup ORDER BY su_kwamok, su_no"

    ' --- One test per job ---------------------------------------------------------------------------------

    <Fact>
    Public Sub ProgramConvRebuildsOldPronewFromServer()
        Db.Reset()
        ' The old clinic pronew has only two columns; the expected row has six and holds only
        ' server row A001, so the job rebuilds the table rather than adding to it.
        Db.Table(Db.Clinic, "pronew", "pro_index", "pro_myung")
        Db.Insert(Db.Clinic, "pronew", "pro_index", "1", "pro_myung", "옛메뉴")
        Pro("A001", "접수")
        Pro("A002", "폐기", "N")
        ConvertAlone("chkProgram")
        Assert.Equal("1|A001|기본|접수|3|", Joined("SELECT pro_index, pro_code, pro_group, pro_myung, pro_seq, pro_etc1 FROM pronew"))
    End Sub

    <Fact>
    Public Sub AuthorityConvBuildsAuthnew()
        Db.Reset()
        AuthTables()
        Db.Insert(Db.Clinic, "pronew", "pro_index", "1", "pro_code", "P001", "pro_myung", "접수")
        Auth("kim", "접수", "1,1,0,1,0,1")
        ConvertAlone("chkAuth")
        ' SELECT * shows one column before the six flags that reads 0 here; the six given flags
        ' 1,1,0,1,0,1 then follow in order.
        Assert.Equal("1|kim|P001|접수|0|1|1|0|1|0|1|e1||e3", Joined("SELECT * FROM authnew"))
    End Sub

    <Fact>
    Public Sub VersionConvLowersVersionToServersNewest()
        Db.Reset()
        Db.Legacy("setup")
        Setup("059", "V10050001")
        Setup("098", "V10050001")
        For Each v In {"V10040009", "V10040002"}
            Db.Insert(Db.Central, "cpm.versionlist", "vl_version", v)
        Next
        ConvertAlone("chkVersionConv")
        ' The server's newest is V10040009; only su_no 098 is lowered to it, while 059, holding
        ' the same V10050001, is left alone.
        Assert.Equal("00|059|V10050001;00|098|V10040009", Joined(SetupRows))
    End Sub

    <Fact>
    Public Sub NoticeConvMarksEveryNoticeRead()
        Db.Reset()
        Dim ini = Path.Combine(Db.Folder, "Notice.ini")
        ' The file is deleted first so every expected line comes from this run.
        File.Delete(ini)
        Db.Table(Db.Clinic, "nt", "nt_ymd", "nt_time VARCHAR(4) NULL")
        Db.Table(Db.Clinic, "noticehosp", "nh_auto INT NOT NULL")
        Db.Insert(Db.Clinic, "nt", "nt_ymd", "20240105", "nt_time", "1400")
        Db.Insert(Db.Clinic, "nt", "nt_ymd", "20240102", "nt_time", "0930")
        Db.Insert(Db.Clinic, "nt", "nt_ymd", "20240103", "nt_time", DBNull.Value)
        Db.Insert(Db.Clinic, "noticehosp", "nh_auto", 12)
        Db.Insert(Db.Clinic, "noticehosp", "nh_auto", 7)
        ConvertAlone("chkNt")
        ' Keys are nt_ymd followed by nt_time, or the date alone when the time is NULL, sorted
        ' ascending whatever the insert order; HNotice keys sort by number, so 7 comes before 12,
        ' where text order would put 12 first.
        Assert.Equal({"[Notice]", "202401020930=1", "20240103=1", "202401051400=1", "[HNotice]", "7=1", "12=1"},
                     File.ReadAllLines(ini).Where(Function(l) l.Trim() <> ""))
    End Sub

    <Fact>
    Public Sub TableConvUpgradesTables()
        Db.Reset()
        Db.Table(Db.Clinic, "wj", "wj_chart", "wj_suname")
        Db.Insert(Db.Clinic, "wj", "wj_chart", "1", "wj_suname", "홍길동")
        Db.Table(Db.Clinic, "ch202103", "ch_gubun", "ch_dc", "ch_chk", "ch_joje", "ch_outage INT NOT NULL DEFAULT 0")
        Db.Insert(Db.Clinic, "ch202103", "ch_gubun", "01", "ch_dc", "0", "ch_chk", "1")
        Db.Insert(Db.Clinic, "ch202103", "ch_gubun", "01", "ch_dc", "1", "ch_chk", "1", "ch_joje", "1")
        Db.Table(Db.Clinic, "gd05", "gd_auto INT", "gd_chk", "gd_okchk")
        Db.Insert(Db.Clinic, "gd05", "gd_auto", 1, "gd_chk", "1", "gd_okchk", "1")
        McTable()
        Db.Insert(Db.Clinic, "mc", "mc_code", "M1", "mc_jinchal", "01", "mc_myung", "묶음")
        ConvertAlone("chkTblConv")
        ' wj gains wj_csuname filled from wj_suname.
        Assert.Equal("1|홍길동|홍길동", Joined("SELECT wj_chart, wj_suname, wj_csuname FROM wj"))
        ' A count of 5 means wj and all four other listed tables exist in cs2002 after the job.
        Assert.Equal("5", Db.Scalar("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = 'cs2002' AND TABLE_NAME IN ('wjlog', 'programlist', 'versionlist', 'proupdateclient', 'wj')"))
        ' The first row (dc 0, chk 1, NULL joje) gets joje 1; the second (dc 1, chk 1, joje 1,
        ' outage 0) gets outage 3.
        Assert.Equal("01|0|1|1|0;01|1|1|1|3", Joined("SELECT * FROM ch202103 ORDER BY ch_dc"))
        Assert.Equal("2", Db.Scalar("SELECT gd_okchk FROM gd05"))
        ' The M1 row under jinchal 01 is copied to jinchal 00.
        Assert.Equal("M1|00|묶음;M1|01|묶음", Joined("SELECT mc_code, mc_jinchal, mc_myung FROM mc ORDER BY mc_jinchal"))
    End Sub

    <Fact>
    Public Sub BaseListConvCreatesBaseCodes()
        Db.Reset()
        ConvertAlone("chkBaseList")
        ' From an empty database the job creates 58 rows.
        Assert.Equal("58", Db.Scalar("SELECT COUNT(*) FROM baselist"))
        ' bl_gubun + 0 compares as numbers, so the rows come out as 1, 9, 10 rather than the text
        ' order 1, 10, 9.
        Assert.Equal("1|04|보험;9|C|차상위본인부담경감대상자;10|08|기타식",
                     Joined("SELECT bl_gubun, bl_code, bl_myung FROM baselist WHERE (bl_gubun, bl_code) IN (('1','04'), ('9','C'), ('10','08')) ORDER BY bl_gubun + 0"))
    End Sub

    <Fact>
    Public Sub SetupConvRewritesCashReceiptSettings()
        Db.Reset()
        Db.Legacy("setup")
        Setup("101", "1AB")
        Setup("103", "10.0.0.1")
        Setup("104", "9999")
        Setup("101", "1AB", "01")
        ConvertAlone("chkCashYong")
        ' Under kwamok 00, the first character of 101 becomes 4 ("1AB" to "4AB"), and 103 and 104
        ' are replaced with fixed values; the kwamok 01 row keeps "1AB".
        Assert.Equal("00|101|4AB;00|103|203.0.113.10;00|104|10015;01|101|1AB", Joined(SetupRows))
    End Sub

    <Fact>
    Public Sub CprtConvMakesPositionsWholeNumbers()
        Db.Reset()
        Db.Table(Db.Clinic, "cprt", "cprt_left", "cprt_top")
        Db.Insert(Db.Clinic, "cprt", "cprt_left", "120.7", "cprt_top", " 45")
        ConvertAlone("chkSelfChart")
        ' "120.7" becomes 120, cut down rather than rounded to 121, and " 45" loses its space.
        Assert.Equal("120|45", Joined("SELECT cprt_left, cprt_top FROM cprt"))
    End Sub

    <Fact>
    Public Sub LtcConvSwapsDoctorFlagsFrom20191101()
        Db.Reset()
        Db.Table(Db.Clinic, "ltcdrglist", "ldl_index INT", "ldl_etc20", "ldl_startymd", "ldl_doctor")
        Db.Insert(Db.Clinic, "ltcdrglist", "ldl_index", 1, "ldl_startymd", "20191101", "ldl_doctor", "1")
        Db.Insert(Db.Clinic, "ltcdrglist", "ldl_index", 2, "ldl_startymd", "20200301", "ldl_doctor", "0")
        Db.Insert(Db.Clinic, "ltcdrglist", "ldl_index", 3, "ldl_startymd", "20191031", "ldl_doctor", "1")
        Db.Insert(Db.Clinic, "ltcdrglist", "ldl_index", 0, "ldl_startymd", "20200301", "ldl_doctor", "1")
        ConvertAlone("chkLtcConv")
        ' Rows with a start date from 20191101 on keep their old flag in ldl_etc20 and get
        ' ldl_doctor flipped (1 to 0, 0 to 1); index 3, dated 20191031, and index 0 are left as
        ' they were.
        Assert.Equal("0||1;1|1|0;2|0|1;3||1", Joined("SELECT ldl_index, ldl_etc20, ldl_doctor FROM ltcdrglist ORDER BY ldl_index"))
    End Sub

    <Fact>
    Public Sub JegoSetupConvTurnsStockLinkOn()
        Db.Reset()
        Db.Legacy("setup")
        Setup("183", "N")
        ConvertAlone("chkConvJegoSetup")
        ' A first flag "N" turns the value into "Y,Y".
        Assert.Equal("00|183|Y,Y", Joined(SetupRows))
    End Sub

    ' --- Rules ---------------------------------------------------------------------------------------------

    ' 변환 downloads the menu only when the server holds more rows than the clinic; 재변환 always does, after Yes.
    <Fact>
    Public Sub PronewDownloadedByConvertOnlyWhenServerHasMoreRowsAndByReconvertAlways()
        Db.Reset()
        Schema("pronew")
        Db.Insert(Db.Clinic, "pronew", "pro_index", "1", "pro_code", "X001", "pro_myung", "옛메뉴")
        Pro("A001", "접수")
        Const Codes = "SELECT pro_code FROM pronew ORDER BY pro_code"
        WithForm(Sub(frm)
                     Convert(frm, "chkProgram")
                     Assert.Equal("X001", Joined(Codes))
                     ' Clinic and server each hold one row, so 변환 did not download; pressing No
                     ' shows only the question.
                     Assert.Equal({"프로그램 관리를 재변환 하시겠습니까?"}, Press(frm, "btnProgram", DialogResult.No))
                     Assert.Equal("X001", Joined(Codes))
                     Press(frm, "btnProgram", DialogResult.Yes)
                     ' After Yes the server row A001 is added and X001 is kept.
                     Assert.Equal("A001;X001", Joined(Codes))
                     Pro("A002", "수납")
                     Pro("A003", "처방")
                     Convert(frm, "chkProgram")
                     ' Now the server holds three rows to the clinic's two, so 변환 downloads, again
                     ' keeping X001.
                     Assert.Equal("A001;A002;A003;X001", Joined(Codes))
                 End Sub)
    End Sub

    ' 변환 rebuilds authnew only when it holds fewer rows than auth; 재변환 always does, after Yes.
    <Fact>
    Public Sub AuthnewRebuiltByConvertOnlyWhenShortAndByReconvertAlways()
        Db.Reset()
        AuthTables()
        Schema("authnew")
        Db.Insert(Db.Clinic, "pronew", "pro_index", "1", "pro_code", "P001", "pro_myung", "접수")
        Auth("kim", "접수", "1,1,1,1,1,1")
        Db.Insert(Db.Clinic, "authnew", "auth_index", "1", "auth_user", "kim", "auth_procode", "P001", "auth_promyung", "접수", "auth_auth", "0")
        Const Rows = "SELECT auth_user, auth_auth FROM authnew ORDER BY auth_user"
        WithForm(Sub(frm)
                     Convert(frm, "chkAuth")
                     ' auth and authnew each hold one row, so 변환 leaves auth_auth at 0.
                     Assert.Equal("kim|0", Joined(Rows))
                     Assert.Equal({"사용자 권한을 재변환 하시겠습니까?"}, Press(frm, "btnAuth", DialogResult.No))
                     Assert.Equal("kim|0", Joined(Rows))
                     Press(frm, "btnAuth", DialogResult.Yes)
                     Assert.Equal("kim|1", Joined(Rows))
                     Auth("lee", "접수", "1,0,0,0,0,0")
                     Convert(frm, "chkAuth")
                     ' A second auth row makes authnew short, so 변환 rebuilds it for both users.
                     Assert.Equal("kim|1;lee|1", Joined(Rows))
                 End Sub)
    End Sub

    ' Flags become "1" or "0" (auth also takes "yes"); 처방전내용등록 is stored as 의사등록; a grant on 검색 also
    ' grants 청구업무; a program not in pronew (or only under pro_index '0') gets code ZZZZ999999.
    <Fact>
    Public Sub AuthRowsNormalisedRenamedAndSearchAlsoGrantsClaims()
        Db.Reset()
        AuthTables()
        For Each p In {"1 P010 의사등록", "1 P020 검색", "1 P030 청구업무", "0 P099 예약"}
            Dim f = p.Split(" "c)
            Db.Insert(Db.Clinic, "pronew", "pro_index", f(0), "pro_code", f(1), "pro_myung", f(2))
        Next
        ' Traced: "yes" gives 1, "1" gives 1, "Y" gives 0, "" gives 0, "1" gives 1 and "2" gives
        ' 0, so in the flag columns only "1" counts, with "yes" also taken for auth.
        Auth("kim", "처방전내용등록", "yes,1,Y,,1,2")
        ' auth "Y" gives 0 here; the 검색 grant is repeated for 청구업무 under P030 with the same flags.
        Auth("kim", "검색", "Y,1,0,0,0,0")
        ' 예약 exists in pronew only under pro_index '0', so its row gets ZZZZ999999 and sorts last.
        Auth("kim", "예약", "1,,,,,")
        ConvertAlone("chkAuth")
        Assert.Equal("P010|의사등록|1|1|0|0|1|0;P020|검색|0|1|0|0|0|0;P030|청구업무|0|1|0|0|0|0;ZZZZ999999|예약|1|0|0|0|0|0", Joined(AuthNew))
    End Sub

    ' The stored version is only ever lowered to the server's newest, never raised.
    <Fact>
    Public Sub VersionConvNeverRaisesVersion()
        Db.Reset()
        Db.Legacy("setup")
        Setup("059", "V10040001")
        Setup("098", "V10040001")
        Db.Insert(Db.Central, "cpm.versionlist", "vl_version", "V10040009")
        ConvertAlone("chkVersionConv")
        Assert.Equal("00|059|V10040001;00|098|V10040001", Joined(SetupRows))
    End Sub

    ' Filled wj_csuname is kept; ch rows change only under their conditions and only in "ch" + 6-digit tables;
    ' gd05 maps gd_chk 5 to 1 and others to 0 for rows with gd_okchk 1 and gd_chk above 0; mc's '00' row is
    ' overwritten by its copy.
    <Fact>
    Public Sub TableConvChangesOnlyRowsItsConditionsPick()
        Db.Reset()
        Db.Legacy("wj")
        Db.Insert(Db.Clinic, "wj", "wj_chart", "1", "wj_suname", "홍길동", "wj_csuname", "洪吉童")
        For Each t In {"ch202104", "chk202104"}
            Db.Table(Db.Clinic, t, "ch_gubun", "ch_dc", "ch_chk", "ch_joje", "ch_outage INT NOT NULL DEFAULT 0")
            For Each r In {"02 0 1  0", "01 0 0  0", "01 1 1 0 0", "01 1 1 1 2"}
                Dim f = r.Split(" "c)
                Db.Insert(Db.Clinic, t, "ch_gubun", f(0), "ch_dc", f(1), "ch_chk", f(2), "ch_joje", f(3), "ch_outage", CInt(f(4)))
            Next
        Next
        Db.Table(Db.Clinic, "gd05", "gd_auto INT", "gd_chk", "gd_okchk")
        For Each r In {"1 5 1", "2 3 1", "3 1 0", "4 0 1"}
            Dim f = r.Split(" "c)
            Db.Insert(Db.Clinic, "gd05", "gd_auto", CInt(f(0)), "gd_chk", f(1), "gd_okchk", f(2))
        Next
        McTable()
        Db.Insert(Db.Clinic, "mc", "mc_code", "M1", "mc_jinchal", "00", "mc_myung", "옛묶음")
        Db.Insert(Db.Clinic, "mc", "mc_code", "M1", "mc_jinchal", "02", "mc_myung", "새묶음")
        Db.Insert(Db.Clinic, "mc", "mc_code", "M2", "mc_jinchal", "00", "mc_myung", "그대로")
        ConvertAlone("chkTblConv")
        Assert.Equal("洪吉童", Db.Scalar("SELECT wj_csuname FROM wj"))
        Const Ch = "SELECT * FROM {0} ORDER BY ch_gubun DESC, ch_dc, ch_chk, ch_joje"
        ' In these rows gubun 02, chk 0, joje '0' and an outage already 2 each keep the row
        ' unchanged, and an empty joje is not treated like the NULL one in
        ' TableConvUpgradesTables.
        Assert.Equal("02|0|1||0;01|0|0||0;01|1|1|0|0;01|1|1|1|2", Joined(String.Format(Ch, "ch202104")))
        Assert.Equal("02|0|1||0;01|0|0||0;01|1|1|0|0;01|1|1|1|2", Joined(String.Format(Ch, "chk202104")))
        ' chk 5 gives 1 and chk 3 gives 0; row 3 (okchk 0) and row 4 (chk 0) are not picked and
        ' keep their values.
        Assert.Equal("1|1;2|0;3|0;4|1", Joined("SELECT gd_auto, gd_okchk FROM gd05 ORDER BY gd_auto"))
        ' M1's '00' row takes the name of its '02' copy; M2 has no copy and keeps its own.
        Assert.Equal("M1|00|새묶음;M1|02|새묶음;M2|00|그대로", Joined("SELECT mc_code, mc_jinchal, mc_myung FROM mc ORDER BY mc_code, mc_jinchal"))
    End Sub

    ' A rerun writes the same codes back over changed ones and removes the test row 청구/테스트; other rows stay.
    <Fact>
    Public Sub BaseListConvResetsCodesAndDropsTestRow()
        Db.Reset()
        ' The (bl_gubun, bl_code) key lets the rerun write 1/04 back over the changed row instead
        ' of adding a second one.
        Db.Table(Db.Clinic, "baselist", "bl_gubun", "bl_code", "bl_myung", "bl_user", "bl_etc1", "bl_etc2", "bl_etc3", "bl_etc4", "bl_etc5",
                 "PRIMARY KEY (bl_gubun, bl_code)")
        For Each r In {"1 04 옛보험", "청구 테스트 시험", "11 01 병원코드"}
            Dim f = r.Split(" "c)
            Db.Insert(Db.Clinic, "baselist", "bl_gubun", f(0), "bl_code", f(1), "bl_myung", f(2))
        Next
        ConvertAlone("chkBaseList")
        ' 59 is the 58 created codes plus the kept 11/01 row; the 청구/테스트 row is gone.
        Assert.Equal("59", Db.Scalar("SELECT COUNT(*) FROM baselist"))
        Assert.Equal("1|04|보험;11|01|병원코드", Joined("SELECT bl_gubun, bl_code, bl_myung FROM baselist WHERE bl_code IN ('04', '01', '테스트') AND bl_gubun IN ('1', '11', '청구') ORDER BY bl_gubun"))
    End Sub

    ' SetupConv only updates: rows 00/101 and 00/104 that are missing stay missing.
    <Fact>
    Public Sub SetupConvAddsNoRows()
        Db.Reset()
        Db.Legacy("setup")
        Setup("103", "10.0.0.1")
        ConvertAlone("chkCashYong")
        ' Only 103 existed, so it is the only row rewritten and 101 and 104 are not created.
        Assert.Equal("00|103|203.0.113.10", Joined(SetupRows))
    End Sub

    ' The swap is worked out from the saved ldl_etc20, so a second run leaves the flags as the first left them.
    <Fact>
    Public Sub LtcConvTwiceGivesSameFlags()
        Db.Reset()
        Db.Table(Db.Clinic, "ltcdrglist", "ldl_index INT", "ldl_etc20", "ldl_startymd", "ldl_doctor")
        Db.Insert(Db.Clinic, "ltcdrglist", "ldl_index", 1, "ldl_startymd", "20200301", "ldl_doctor", "1")
        WithForm(Sub(frm)
                     Convert(frm, "chkLtcConv")
                     Db.Insert(Db.Clinic, "ltcdrglist", "ldl_index", 2, "ldl_startymd", "20200301", "ldl_doctor", "1")
                     ' Row 1 already has ldl_etc20 1, so the second run works its flag out from
                     ' that and keeps ldl_doctor 0; only the new row 2 is swapped.
                     Convert(frm, "chkLtcConv")
                 End Sub)
        Assert.Equal("1|1|0;2|1|0", Joined("SELECT ldl_index, ldl_etc20, ldl_doctor FROM ltcdrglist ORDER BY ldl_index"))
    End Sub

    ' Only a first flag other than "Y" turns both on: "Y,N" stays, a longer value is cut to two fields.
    <Fact>
    Public Sub JegoSetupKeepsYFirstFlag()
        Db.Reset()
        Db.Legacy("setup")
        Setup("183", "Y,N")
        WithForm(Sub(frm)
                     Convert(frm, "chkConvJegoSetup")
                     Assert.Equal("00|183|Y,N", Joined(SetupRows))
                     Db.Exec(Db.Clinic, "UPDATE setup SET su_value = 'Y,N,X'")
                     Convert(frm, "chkConvJegoSetup")
                     ' The second run cuts "Y,N,X" to its first two fields and keeps "Y,N".
                     Assert.Equal("00|183|Y,N", Joined(SetupRows))
                 End Sub)
    End Sub
End Class
