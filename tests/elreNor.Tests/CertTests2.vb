Imports System.Diagnostics
Imports System.IO

' The 제증명 tab, second half: the certificate types from SusulConv to yyrequestConv, and RecruitConv (one entry of a
' type, ticked alone, through 변환), then the rules ConvStart/ConvCheck/CertificateConv and the shared helpers rest on.
Public Class CertTests2
    Private Shared ReadOnly Done As String() = {"변환이 완료되었습니다.", "변환이 모두 완료되었습니다."}

    ''' <summary>The one entry Prepare made is converted: its header, its two fields, and its ledger row in cerlist under form.</summary>
    Private Shared Sub AssertConverted(form As String, version As String, Optional hosname As String = "테스트 의원")
        Dim cl = Db.Rows(Db.Clinic, $"SELECT cl_auto, cl_form, cl_version, cl_num, cl_chart, cl_suname, CAST(AES_DECRYPT(UNHEX(cl_jumin), ?p0) AS CHAR) AS jumin, cl_hosname, cl_doctorname FROM certificatelist", CertTests.Key)
        Assert.Equal(1, cl.Rows.Count)
        Assert.Equal({form, version, CertTests.Num, CertTests.Chart, "홍길동", CertTests.Jumin, hosname, "김의사"},
                     {"cl_form", "cl_version", "cl_num", "cl_chart", "cl_suname", "jumin", "cl_hosname", "cl_doctorname"}.Select(Function(c) cl.Rows(0)(c).ToString()))
        Assert.Equal({"lb연번호=2024-000001", "tx수진자명=홍길동"}, AttrRows(cl.Rows(0)("cl_auto")).Select(Function(a) a.Split("|"c)(1)))
        Assert.Equal(form, Db.Scalar("SELECT GROUP_CONCAT(cer_form) FROM cerlist WHERE cer_num = ?p0 AND cer_ymd = '20240105'", CertTests.Num))
    End Sub

    ''' <summary>The attribute rows of one certificate as "cla_auto|code=value", by code.</summary>
    Private Shared Function AttrRows(clAuto As Object) As String()
        Return Db.Rows(Db.Clinic, "SELECT cla_auto, cla_attrcode, cla_value FROM certificatelistattr WHERE cla_clauto = ?p0 ORDER BY cla_attrcode", clAuto) _
            .Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}|{r(1)}={r(2)}").ToArray()
    End Function

    ''' <summary>A second entry (number 2024000002, dated ymd) of the susul type, with its detail row.</summary>
    Private Shared Sub AddSusul(ymd As String)
        Db.Insert(Db.Clinic, "jinlist", "jl_gubun", "08", "jl_dc", "0", "jl_ymd", ymd, "jl_num", "2024000002", "jl_saup", "01",
                  "jl_chart", CertTests.Chart, "jl_suname", "홍길동", "jl_jinchal", "01", "jl_meonheo", "12345", "jl_inuser", "사용자")
        Db.Insert(Db.Clinic, "susul", "susul_chartnum", CertTests.Chart, "susul_num", "2024000002")
    End Sub

    Private Shared Sub PrepareSusul()
        CertTests.Prepare("08", "0304", "20211105", {"susul", "susul_chartnum", "susul_num", "susul_sujumin"})
    End Sub

    ' Engborn, sasan and covidcertificate keep no resident number of their own (the converters decrypt wj_jumin),
    ' so a column the layout does not show holds the harness's encrypted copy.
    <Theory>
    <InlineData("chkSusul", "08", "0304", "20211105", "susul susul_chartnum susul_num susul_sujumin")>
    <InlineData("chkBorn", "10", "0401", "20211105", "born born_chartnum born_num born_motherjumin")>
    <InlineData("chkEngBorn", "22", "0402", "20211105", "engborn eborn_chartnum eborn_num eborn_email", "M")>
    <InlineData("chkJangsu", "20", "0403", "20211105", "jangsu js_chartnum js_num js_jangjumin")>
    <InlineData("chkSasan", "27", "0404", "20211105", "sasan ss_chart ss_num ss_sasancause")>
    <InlineData("chkRequest", "09", "0501", "20211105", "request request_chartnum request_num request_sujumin")>
    <InlineData("chkUrClient", "29", "0502", "20211105", "urclient ur_chartnum ur_num ur_jumin")>
    <InlineData("chkIlsuOrder", "13", "0901", "19950102", "ilsuorder chartnum num sujumin")>
    <InlineData("chkAdopt", "15", "0902", "19950102", "adopt ad_chart ad_yearnum ad_jumin")>
    <InlineData("chkAdopt", "15", "0902", "20211105", "adopt ad_chart ad_yearnum ad_jumin ad_version=20191224")>
    <InlineData("chkRecruit", "16", "0903", "20211105", "adopt ad_chart ad_yearnum ad_jumin")>
    <InlineData("chkCovidsinsok", "31", "0928", "20220809", "covidcertificate cc_chart cc_num cc_testsample cc_type=31 cc_sex=M")>
    <InlineData("chkCovidPCR", "33", "0932", "20220808", "covidcertificate cc_chart cc_num cc_testsample cc_type=33 cc_sex=M")>
    Public Sub TypeConverts(box As String, gubun As String, form As String, version As String, detail As String, Optional sex As String = "남")
        CertTests.Prepare(gubun, form, version, detail.Split(" "c))
        If box = "chkUrClient" Then Db.Legacy("jh") ' the insurer's name is looked up in jh
        Assert.Equal(Done, CertTests.Run(box))
        AssertConverted(form, version)
        Assert.Equal(sex, Db.Scalar("SELECT cl_sex FROM certificatelist")) ' the resident number's 7th digit 1 is a man
    End Sub

    ' 요양급여의뢰서 takes chart, name and hospital name from its own row, not from jinlist and setup.
    <Fact>
    Public Sub YyRequestConverts()
        CertTests.Prepare("30", "0503", "20210119", {"yyrequest", "yr_chart", "yr_num", "yr_jumin", "yr_suname=홍길동", "yr_hosname=요양병원"})
        Assert.Equal(Done, CertTests.Run("chkyyRequest"))
        AssertConverted("0503", "20210119", hosname:="요양병원")
    End Sub

    ' 약속코드: SoConv and JinConv register the phrases of tables so and jin under the forms their gubun names.
    <Fact>
    Public Sub SoAndJinPhrasesGoToCertificateso()
        Db.Reset()
        Db.Legacy("jinlist", "jindanlist", "so", "jin")
        Db.Insert(Db.Clinic, "jindanlist", "jin_gubun", "99", "jin_num", "1")
        Db.Insert(Db.Clinic, "so", "so_code", "S1", "so_gubun", "1", "so_name", "방사선", "so_myung", "이상 없음")
        Db.Insert(Db.Clinic, "so", "so_code", "S2", "so_gubun", "2", "so_name", "첩약", "so_myung", "복용", "so_etc1", "Y")
        Db.Insert(Db.Clinic, "jin", "jn_code", "J1", "jn_gubun", "5", "jn_myung", "계속 치료")
        Assert.Equal(Done, CertTests.Run("chkSo"))
        Dim rows = Db.Rows(Db.Clinic, "SELECT CONCAT_WS('|', cs_form, cs_formname, cs_attrcode, cs_code, cs_name, cs_so) FROM certificateso ORDER BY cs_form")
        Assert.Equal({"0202|방사선소견서|ta의사소견|S1|방사선|이상 없음", "0203|방사선소견서|ta의사소견|S1|방사선|이상 없음",
                      "0204|방사선소견서|ta의사소견|S1|방사선|이상 없음", "0206|첩약소견서|ta의사소견|S2|첩약|복용",
                      "0901|의료급여일수연장승인신청서|ta연장사유|J1||계속 치료"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
    End Sub

    ' 기간 체크: only entries whose jl_ymd lies between StartDate and EndDate are converted.
    <Fact>
    Public Sub TermSkipsEntriesOutsideRange()
        PrepareSusul()
        AddSusul("20240301")
        Dim frm = Ui.Open()
        Try
            Ui.Run(Sub()
                       Ui.Find(Of CheckBox)(frm, "chkAll").Checked = False
                       Ui.Find(Of CheckBox)(frm, "chkTerm").Checked = True
                       Ui.Find(Of Control)(frm, "StartDate").Text = "2024-01-01"
                       Ui.Find(Of Control)(frm, "EndDate").Text = "2024-01-31"
                   End Sub)
            Assert.Equal(Done, Ui.Convert(frm, 1, "chkSusul"))
        Finally
            Ui.Dispose(frm)
        End Try
        Assert.Equal(CertTests.Num, Db.Scalar("SELECT GROUP_CONCAT(cl_num) FROM certificatelist"))
    End Sub

    ' An empty ledger (jindanlist): ConvCheck returns False and nothing is converted.
    <Fact>
    Public Sub EmptyLedgerConvertsNothing()
        PrepareSusul()
        Db.Exec(Db.Clinic, "DELETE FROM jindanlist")
        Dim frm = Ui.Open()
        Try
            Assert.Equal({"변환이 모두 완료되었습니다."}, Ui.Convert(frm, 1, "chkSusul"))
            Dim result = True
            Ui.Run(Sub() result = frm.ConvCheck())
            Assert.False(result)
        Finally
            Ui.Dispose(frm)
        End Try
        Assert.Equal("0", Db.Scalar("SELECT COUNT(*) FROM certificatelist"))
    End Sub

    ' Once cerlist holds as many rows as jindanlist a plain run skips everything, even a new entry; 추가변환
    ' converts the new entry and leaves the converted one as it was.
    <Fact>
    Public Sub PlainRunSkipsAndAddConvAddsOnlyNew()
        PrepareSusul()
        Assert.Equal(Done, CertTests.Run("chkSusul"))
        Dim first = Db.Scalar("SELECT cl_auto FROM certificatelist")
        Dim attrs = AttrRows(first)
        AddSusul("20240106")
        Assert.Equal({"변환이 모두 완료되었습니다."}, CertTests.Run("chkSusul"))
        Assert.Equal("1", Db.Scalar("SELECT COUNT(*) FROM certificatelist"))
        Assert.Equal(Done, CertTests.Run("chkSusul", "chkAddConv"))
        Assert.Equal("2024000001,2024000002", Db.Scalar("SELECT GROUP_CONCAT(cl_num ORDER BY cl_num) FROM certificatelist"))
        Assert.Equal(first, Db.Scalar("SELECT cl_auto FROM certificatelist WHERE cl_num = ?p0", CertTests.Num))
        Assert.Equal(attrs, AttrRows(first))
    End Sub

    ' With the ledger grown, a run without 재변환 leaves a converted certificate alone; 재변환 keeps its cl_auto
    ' and writes its fields afresh (new rows replacing the old, not added to them).
    <Fact>
    Public Sub RunAgainKeepsAndReConvRefreshes()
        PrepareSusul()
        Assert.Equal(Done, CertTests.Run("chkSusul"))
        Dim first = Db.Scalar("SELECT cl_auto FROM certificatelist")
        Dim attrs = AttrRows(first)
        Db.Insert(Db.Clinic, "jindanlist", "jin_gubun", "99", "jin_num", "1")
        Assert.Equal(Done, CertTests.Run("chkSusul"))
        Assert.Equal(first, Db.Scalar("SELECT GROUP_CONCAT(cl_auto) FROM certificatelist"))
        Assert.Equal(attrs, AttrRows(first))
        Assert.Equal(Done, CertTests.Run("chkSusul", "chkReConv"))
        Assert.Equal(first, Db.Scalar("SELECT GROUP_CONCAT(cl_auto) FROM certificatelist"))
        Dim again = AttrRows(first)
        Assert.Equal(attrs.Select(Function(a) a.Split("|"c)(1)), again.Select(Function(a) a.Split("|"c)(1)))
        Assert.Empty(again.Select(Function(a) a.Split("|"c)(0)).Intersect(attrs.Select(Function(a) a.Split("|"c)(0))))
    End Sub

    ' JindanListConv: gubun 11 goes to 0202/0203/0204 by the first character of suclient.ini [0002] 62, and
    ' gubun 13 numbers get a 0 after the year.
    <Fact>
    Public Sub LedgerFormsByGubun()
        Db.Reset()
        Db.Legacy("jinlist", "jindanlist", "sogoen", "ilsuorder")
        For Each g In {"11", "13"}
            Db.Insert(Db.Clinic, "jinlist", "jl_gubun", g, "jl_dc", "0", "jl_ymd", "20240105", "jl_num", "2024000" & g)
        Next
        Db.Insert(Db.Clinic, "jindanlist", "jin_gubun", "11", "jin_num", "2024000011", "jin_ymd", "20240105")
        Db.Insert(Db.Clinic, "jindanlist", "jin_gubun", "13", "jin_num", "202412345", "jin_ymd", "20240105")
        Dim ini = Path.Combine(Db.Folder, "suclient.ini")
        File.WriteAllText(ini, "[0002]" & vbCrLf & "62=1" & vbCrLf)
        Try
            Assert.Equal(Done, CertTests.Run("chkBSogoen", "chkIlsuOrder"))
        Finally
            File.Delete(ini)
        End Try
        Dim rows = Db.Rows(Db.Clinic, "SELECT CONCAT(cer_form, ' ', cer_num) FROM cerlist ORDER BY cer_form")
        Assert.Equal({"0203 2024000011", "0901 2024012345"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
    End Sub

    ' 전 체 ticked runs every converter: one entry of one type converts with no single box ticked.
    <Fact>
    Public Sub AllBoxRunsEveryType()
        CertTests.Prepare("09", "0501", "20211105", {"request", "request_chartnum", "request_num", "request_sujumin"})
        Dim frm = Ui.Open()
        Try
            Assert.Equal(Done, Ui.Convert(frm, 1))
        Finally
            Ui.Dispose(frm)
        End Try
        AssertConverted("0501", "20211105")
    End Sub

    ' AttrDownLoad / AttrItemDownLoad copy the server's attributes and their items into the clinic tables.
    <Fact>
    Public Sub AttributesComeFromServer()
        PrepareSusul()
        Db.Insert(Db.Central, "certification.certificateattr", "ca_attrcode", "tx수진자명", "ca_attrname", "수진자명", "ca_type", "TEXT", "ca_length", 20, "ca_width", 80)
        Db.Insert(Db.Central, "certification.certificateattrsitem", "cai_attrcode", "cb용도", "cai_seq", 2, "cai_item", "보험사 제출용")
        Assert.Equal(Done, CertTests.Run("chkSusul"))
        Assert.Equal("tx수진자명|수진자명|TEXT|20|80", Db.Scalar("SELECT GROUP_CONCAT(CONCAT_WS('|', ca_attrcode, ca_attrname, ca_type, ca_length, ca_width)) FROM certificateattr"))
        Assert.Equal("cb용도|2|보험사 제출용", Db.Scalar("SELECT GROUP_CONCAT(CONCAT_WS('|', cai_attrcode, cai_seq, cai_item)) FROM certificateattrsitem"))
    End Sub

    ' With the central server down the program says so when it opens.
    <Fact>
    Public Sub ServerDownIsReported()
        Db.Reset()
        Dim scripts = Path.Combine(Db.Folder, "..", "..", "..", "..", "stubs", "server")
        Dim frm As frmConv = Nothing
        Try
            Process.Start("bash", Path.Combine(scripts, "stop.sh")).WaitForExit()
            Dim boxes = Ui.Run(Sub()
                                   frm = New frmConv()
                                   frm.Show()
                               End Sub)
            Assert.Equal({"서버데이터베이스와 연결하지 못했습니다." & vbCrLf & "환경설정(Sever Setup 83~86번)이나 인터넷(네트워크)을 확인하세요.!!"}, boxes)
        Finally
            If frm IsNot Nothing Then Ui.Dispose(frm)
            Process.Start("bash", Path.Combine(scripts, "start.sh")).WaitForExit()
        End Try
    End Sub

    ' A query that fails does nothing and the run goes on to its end: here the server's attribute tables are away and
    ' jinlist has no jl_dc, so no type (but 사망진단서 and 요양급여의뢰서, which let the error through) reads an entry.
    <Fact>
    Public Sub FailingQueriesLetTheRunGoOn()
        PrepareSusul()
        Db.Exec(Db.Clinic, "ALTER TABLE jinlist DROP COLUMN jl_dc")
        Dim away = {"certificateattr", "certificateattrsitem"}
        For Each t In away
            Db.Exec(Db.Central, $"RENAME TABLE certification.{t} TO certification.{t}_away")
        Next
        Try
            Dim boxes = ("chkIlban chkEngJindan chkSanghei chkByongsa chkJang chkHilban chkJangJindan chkGnroJindan chkSogoen chkBSogoen " &
                         "chkJgSogoen chkHSogoen chkEye chkSigagSogoen chkSo chkIbWhakin chkJinWhakin chkTongWhakin chkSusul chkBorn chkEngBorn " &
                         "chkJangsu chkSasan chkRequest chkUrClient chkIlsuOrder chkAdopt chkRecruit chkCovidsinsok chkCovidPCR").Split(" "c)
            Assert.Equal(Done, CertTests.Run(boxes(0), boxes.Skip(1).ToArray()))
        Finally
            For Each t In away
                Db.Exec(Db.Central, $"RENAME TABLE certification.{t}_away TO certification.{t}")
            Next
        End Try
        Assert.Equal("0", Db.Scalar("SELECT COUNT(*) FROM certificatelist"))
    End Sub

    ' A lookup that fails gives nothing: 의료급여의뢰서 of a clinic without the insurer table (jh) still converts.
    <Fact>
    Public Sub FailingLookupGivesNothing()
        CertTests.Prepare("29", "0502", "20211105", {"urclient", "ur_chartnum", "ur_num", "ur_jumin", "ur_bokiho=11111111"})
        Assert.Equal(Done, CertTests.Run("chkUrClient"))
        AssertConverted("0502", "20211105")
    End Sub

    ' A covid certificate whose record gives no sex (cc_sex '') keeps none of the certificate before it.
    <Theory>
    <InlineData("31", "0928", "20220809", "chkCovidsinsok")>
    <InlineData("33", "0932", "20220808", "chkCovidPCR")>
    Public Sub CovidWithoutSexTakesNone(gubun As String, form As String, version As String, box As String)
        CertTests.Prepare(gubun, form, version, {"covidcertificate", "cc_chart", "cc_num", "cc_testsample", "cc_type=" & gubun, "cc_sex=M"})
        Db.Insert(Db.Clinic, "jinlist", "jl_gubun", gubun, "jl_dc", "0", "jl_ymd", "20240105", "jl_num", "2023000001", "jl_saup", "01", "jl_chart", CertTests.Chart, "jl_meonheo", "12345")
        Db.Insert(Db.Clinic, "covidcertificate", "cc_chart", CertTests.Chart, "cc_num", "2023000001", "cc_type", gubun)
        Assert.Equal(Done, CertTests.Run(box))
        Assert.Equal("2023000001=,2024000001=남", Db.Scalar("SELECT GROUP_CONCAT(cl_num, '=', cl_sex ORDER BY cl_num) FROM certificatelist"))
    End Sub

    ' A covid certificate converted after another patient's certificate carries its own patient's resident number.
    <Fact>
    Public Sub CovidTakesItsOwnPatientsNumber()
        CertTests.Prepare("31", "0928", "20220809", {"covidcertificate", "cc_chart", "cc_num", "cc_testsample", "cc_type=31"})
        Db.Legacy("ilban")
        Db.Insert(Db.Clinic, "jinlist", "jl_gubun", "01", "jl_dc", "0", "jl_ymd", "20240105", "jl_num", "2024000009", "jl_chart", "00000999")
        Db.Exec(Db.Clinic, "INSERT INTO wj (wj_chart, wj_jumin) VALUES ('00000999', HEX(AES_ENCRYPT(?p0, ?p1)))", "9001012234567", CertTests.Key)
        Db.Exec(Db.Clinic, "INSERT INTO ilban (ilban_chartnum, ilban_num, ilban_sujumin) VALUES ('00000999', '2024000009', HEX(AES_ENCRYPT(?p0, ?p1)))", "9001012234567", CertTests.Key)
        Dim frm = Ui.Open()
        Try
            Ui.Convert(frm, 1)
        Finally
            Ui.Dispose(frm)
        End Try
        Assert.Equal({"0101=9001012234567", "0928=" & CertTests.Jumin},
                     Db.Rows(Db.Clinic, "SELECT CONCAT(cl_form, '=', CAST(AES_DECRYPT(UNHEX(cl_jumin), ?p0) AS CHAR)) FROM certificatelist ORDER BY cl_form", CertTests.Key).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
    End Sub
End Class
