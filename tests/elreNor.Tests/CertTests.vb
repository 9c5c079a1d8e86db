' The 제증명 tab: each certificate type, ticked alone, converts one jinlist entry with its detail row into
' certificatelist / certificatelistattr, and the old ledger (jindanlist) into cerlist.
Public Class CertTests
    Public Const Key As String = "elrenor-local-key"
    Public Const Num As String = "2024000001"
    Public Const Chart As String = "00000123"
    Public Const Jumin As String = "8001011234567"
    Private Shared ReadOnly Done As String() = {"변환이 완료되었습니다.", "변환이 모두 완료되었습니다."}

    ''' <summary>The server holds the form and a layout of the two fields every converter writes; the clinic holds
    ''' one entry of gubun with its detail row (detail: table, chart column, number column, resident-number
    ''' column, then column=value extras), its patient, doctor and hospital settings.</summary>
    Public Shared Sub Prepare(gubun As String, form As String, version As String, detail As String())
        Db.Reset()
        Db.Insert(Db.Central, "certification.certificateform", "cf_form", form, "cf_version", version, "cf_formname", "서식", "cf_file", New Byte() {65})
        Layout(form, version, "lb연번호", "tx수진자명")
        Db.Legacy("jinlist", "jindanlist", "wj", "doctor", "setup", detail(0))
        Db.Insert(Db.Clinic, "jinlist", "jl_gubun", gubun, "jl_dc", "0", "jl_ymd", "20240105", "jl_num", Num, "jl_saup", "01",
                  "jl_chart", Chart, "jl_suname", "홍길동", "jl_jinchal", "01", "jl_meonheo", "12345", "jl_inuser", "사용자")
        Db.Insert(Db.Clinic, "jindanlist", "jin_gubun", gubun, "jin_num", Num, "jin_ymd", "20240105", "jin_chartnum", Chart, "jin_suname", "홍길동")
        Db.Insert(Db.Clinic, "wj", "wj_chart", Chart, "wj_suname", "홍길동", "wj_birthday", "19800101", "wj_jumin", Jumin)
        Db.Insert(Db.Clinic, "doctor", "doctor_saup", "01", "doctor_meonheo", "12345", "doctor_name", "김의사", "doctor_kind", "1", "doctor_ymd", "20200101")
        Db.Insert(Db.Clinic, "setup", "su_kwamok", "01", "su_no", "003", "su_value", "테스트")
        Db.Insert(Db.Clinic, "setup", "su_kwamok", "01", "su_no", "004", "su_value", "의원")
        Db.Insert(Db.Clinic, "setup", "su_kwamok", "01", "su_no", "047", "su_value", "Test Clinic")
        Dim pairs As New List(Of Object) From {detail(1), Chart, detail(2), Num, detail(3), Jumin}
        For Each extra In detail.Skip(4)
            pairs.Add(extra.Split("="c)(0)) : pairs.Add(extra.Split("="c)(1))
        Next
        Db.Insert(Db.Clinic, detail(0), pairs.ToArray())
        For Each t In {"wj.wj_jumin", detail(0) & "." & detail(3)}
            Db.Exec(Db.Clinic, $"UPDATE {t.Split("."c)(0)} SET {t.Split("."c)(1)} = HEX(AES_ENCRYPT({t.Split("."c)(1)}, ?p0))", Key)
        Next
    End Sub

    ''' <summary>Adds fields (codes) to the server's layout of form/version, after those it has.</summary>
    Public Shared Sub Layout(form As String, version As String, ParamArray codes As String())
        Dim seq = CInt(Db.Rows(Db.Central, "SELECT COUNT(*) FROM certification.certificateformattr WHERE cfa_form = ?p0 AND cfa_version = ?p1", form, version).Rows(0)(0))
        For Each code In codes
            seq += 1
            Db.Insert(Db.Central, "certification.certificateformattr", "cfa_form", form, "cfa_version", version, "cfa_seq", seq,
                      "cfa_attrcode", code, "cfa_attrname", code, "cfa_row", seq, "cfa_col", 1, "cfa_size", 10, "cfa_maxrows", 1)
        Next
    End Sub

    ''' <summary>Opens the program, ticks only box on the 제증명 tab (with extra boxes), presses 변환; returns the messages.</summary>
    Public Shared Function Run(box As String, ParamArray extra As String()) As List(Of String)
        Return Run(Nothing, box, extra)
    End Function

    ''' <summary>As Run, with before run on the opened form (on its thread) before the boxes are ticked.</summary>
    Public Shared Function Run(before As Action(Of frmConv), box As String, ParamArray extra As String()) As List(Of String)
        Dim frm = Ui.Open()
        Try
            Ui.Run(Sub()
                       Ui.Find(Of CheckBox)(frm, "chkAll").Checked = False
                       before?.Invoke(frm)
                   End Sub)
            Return Ui.Convert(frm, 1, {box}.Concat(extra).ToArray())
        Finally
            Ui.Dispose(frm)
        End Try
    End Function

    ' Each type ticked alone. 영문진단서 names the hospital by setup 047, 장애진단서 by jjd_hosname3; 근로능력평가진단서
    ' takes 20211105 only when gnro_form is "2"; 장기요양소견서 takes 20230111 for the jg_version its field check adds
    ' ("00000000"); the sogoen and jnwhakin types each take their own so_gubun / jnwhakin_gubun1.
    <Theory>
    <InlineData("chkIlban", "01", "0101", "20211105", "ilban ilban_chartnum ilban_num ilban_sujumin")>
    <InlineData("chkIbWhakin", "06", "0301", "20211105", "jnwhakin jnwhakin_chartnum jnwhakin_num jnwhakin_sujumin jnwhakin_gubun1=2")>
    <InlineData("chkEngJindan", "19", "0102", "20211105", "engjindan eng_chartnum eng_num eng_sujumin", "Test Clinic")>
    <InlineData("chkSanghei", "03", "0103", "20211105", "sanghei sanghei_chartnum sanghei_num sanghei_sujumin")>
    <InlineData("chkByongsa", "04", "0104", "20211105", "jnbyongsa jnbyongsa_chartnum jnbyongsa_num jnbyongsa_sujumin")>
    <InlineData("chkSamang", "05", "0105", "19950103", "jnsamang jnsamang_chartnum jnsamang_num jnsamang_jumin")>
    <InlineData("chkJang", "18", "0106", "20211105", "jang jang_chart jang_num jang_jumin")>
    <InlineData("chkHilban", "17", "0107", "20211105", "hilban hilban_chartnum hilban_num hilban_sujumin")>
    <InlineData("chkJangJindan", "21", "0108", "20240814", "jangjindan jjd_chartnum jjd_num jjd_sujumin jjd_hosname3=장애의원", "장애의원")>
    <InlineData("chkGnroJindan", "23", "0109", "19950102", "gnrojindan gnro_chartnum gnro_num gnro_sujumin")>
    <InlineData("chkGnroJindan", "23", "0109", "20211105", "gnrojindan gnro_chartnum gnro_num gnro_sujumin gnro_form=2")>
    <InlineData("chkSogoen", "12", "0201", "20211105", "sogoen so_chartnum so_num so_sujumin so_gubun=02")>
    <InlineData("chkBSogoen", "11", "0203", "19950102", "sogoen so_chartnum so_num so_sujumin so_gubun=0105")>
    <InlineData("chkJgSogoen", "28", "0205", "20230111", "jgsogoen jg_chart jg_num jg_jumin")>
    <InlineData("chkHSogoen", "26", "0206", "20211105", "sogoen so_chartnum so_num so_sujumin so_gubun=26")>
    <InlineData("chkEye", "14", "0207", "20211105", "sogoen so_chartnum so_num so_sujumin so_gubun=14")>
    <InlineData("chkSigagSogoen", "24", "0208", "20211105", "sigagsogen sigag_chartnum sigag_num sigag_jumin")>
    <InlineData("chkJinWhakin", "07", "0302", "20211105", "jnwhakin jnwhakin_chartnum jnwhakin_num jnwhakin_sujumin jnwhakin_gubun1=0")>
    <InlineData("chkTongWhakin", "25", "0303", "20211105", "jnwhakin jnwhakin_chartnum jnwhakin_num jnwhakin_sujumin jnwhakin_gubun1=1")>
    Public Sub TypeConverts(box As String, gubun As String, form As String, version As String, detail As String, Optional hosName As String = "테스트 의원")
        Prepare(gubun, form, version, detail.Split(" "c))
        Assert.Equal(Done, Run(box))
        Dim cl = Db.Rows(Db.Clinic, $"SELECT cl_auto, cl_form, cl_version, cl_num, cl_chart, cl_suname, CAST(AES_DECRYPT(UNHEX(cl_jumin), ?p0) AS CHAR) AS jumin, cl_hosname, cl_doctorname FROM certificatelist", Key)
        Assert.Equal(1, cl.Rows.Count)
        Assert.Equal({form, version, Num, Chart, "홍길동", Jumin, hosName, "김의사"},
                     {"cl_form", "cl_version", "cl_num", "cl_chart", "cl_suname", "jumin", "cl_hosname", "cl_doctorname"}.Select(Function(c) cl.Rows(0)(c).ToString()))
        Dim attrs = Db.Rows(Db.Clinic, "SELECT cla_attrcode, cla_value FROM certificatelistattr WHERE cla_clauto = ?p0 ORDER BY cla_attrcode", cl.Rows(0)("cl_auto"))
        Assert.Equal({"lb연번호=2024-000001", "tx수진자명=홍길동"}, attrs.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1)))
        Assert.Equal("1", Db.Scalar("SELECT COUNT(*) FROM cerlist WHERE cer_num = ?p0 AND cer_ymd = '20240105'", Num))
    End Sub

    ''' <summary>The attribute rows of the one certificate other than the two harness fields, as code=value by code.</summary>
    Private Shared Function OtherFields() As String()
        Return Db.Rows(Db.Clinic, "SELECT cla_attrcode, cla_value FROM certificatelistattr WHERE cla_attrcode NOT IN ('lb연번호', 'tx수진자명') ORDER BY cla_attrcode, cla_seq") _
            .Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}={r(1)}").ToArray()
    End Function

    ' 사망진단서: a chart typed in 특정차트재변환 limits the entries to that chart (padded to 8 digits) and leaves the
    ' ledger alone; the second doctor (jnsamang_meonheo) is looked up in doctor on the issue date like the first.
    <Fact>
    Public Sub SamangTakesTheSelectedChartOnlyAndSeeksTheSecondDoctor()
        Prepare("05", "0105", "19950103", {"jnsamang", "jnsamang_chartnum", "jnsamang_num", "jnsamang_jumin", "jnsamang_meonheo=67890"})
        Db.Insert(Db.Clinic, "doctor", "doctor_saup", "01", "doctor_meonheo", "67890", "doctor_name", "박의사", "doctor_kind", "1", "doctor_ymd", "20200101")
        Db.Insert(Db.Clinic, "jinlist", "jl_gubun", "05", "jl_dc", "0", "jl_ymd", "20240105", "jl_num", "2024000002", "jl_saup", "01", "jl_chart", "00000456", "jl_meonheo", "12345")
        Db.Insert(Db.Clinic, "jnsamang", "jnsamang_chartnum", "00000456", "jnsamang_num", "2024000002")
        Db.Insert(Db.Clinic, "wj", "wj_chart", "00000456")
        Assert.Equal(Done, Run(Sub(f) Ui.Find(Of Control)(f, "txtSelChart").Text = "123", "chkSamang"))
        Dim cl = Db.Rows(Db.Clinic, "SELECT cl_chart, cl_balhang, cl_meonheo2, cl_doctorname2 FROM certificatelist")
        Assert.Equal({Chart, "20240105", "67890", "박의사"}, cl.Rows.Cast(Of DataRow).SelectMany(Function(r) r.ItemArray.Select(Function(v) v.ToString())))
        Assert.Equal("0", Db.Scalar("SELECT COUNT(*) FROM cerlist"))
    End Sub

    ' One press over 사망진단서 2024000002 (with a second doctor), 2024000001 (without) and then 장기기증: each
    ' certificate holds only its own entry's values, none of the second doctor or the 사망진단서 title carried on.
    <Fact>
    Public Sub EachCertificateStartsFromAnEmptyRecord()
        Prepare("05", "0105", "19950103", {"jnsamang", "jnsamang_chartnum", "jnsamang_num", "jnsamang_jumin"})
        Db.Insert(Db.Clinic, "doctor", "doctor_saup", "01", "doctor_meonheo", "67890", "doctor_name", "박의사", "doctor_kwamok", "02", "doctor_etc4", "L-2", "doctor_ymd", "20200101")
        Db.Legacy("jang")
        Db.Insert(Db.Central, "certification.certificateform", "cf_form", "0106", "cf_version", "20211105", "cf_formname", "서식", "cf_file", New Byte() {65})
        For Each entry In {"05 2024000002 jnsamang jnsamang_chartnum jnsamang_num jnsamang_meonheo 67890", "18 2024000003 jang jang_chart jang_num jang_jumin 0"}
            Dim e = entry.Split(" "c)
            Db.Insert(Db.Clinic, "jinlist", "jl_gubun", e(0), "jl_dc", "0", "jl_ymd", "20240105", "jl_num", e(1), "jl_saup", "01", "jl_chart", Chart, "jl_meonheo", "12345")
            Db.Insert(Db.Clinic, e(2), e(3), Chart, e(4), e(1), e(5), e(6))
        Next
        Assert.Equal(Done, Run("chkSamang", "chkJang"))
        Dim cl = Db.Rows(Db.Clinic, "SELECT CONCAT_WS('|', cl_num, cl_etc2, cl_license2, cl_kwamok2) FROM certificatelist ORDER BY cl_num")
        Assert.Equal({"2024000001|사망진단서(시체검안서)||", "2024000002|사망진단서(시체검안서)|L-2|02", "2024000003|||"}, cl.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
    End Sub

    ' 영문진단서 writes its yyyyMMdd dates (jl_ymd, eng_ymd, wj_birthday, eng_balymd) month first; text that is no date gives "".
    <Theory>
    <InlineData("20211020", "10202021")>
    <InlineData("2021", "")>
    Public Sub EngJindanWritesItsDatesMonthFirst(balymd As String, written As String)
        Prepare("19", "0102", "20211105", {"engjindan", "eng_chartnum", "eng_num", "eng_sujumin", "eng_ymd=20211104", "eng_balymd=" & balymd})
        Layout("0102", "20211105", "dt영문발행일", "dt영문진단일", "dt영문생년월일", "dt영문발병일")
        Db.Exec(Db.Clinic, "UPDATE jinlist SET jl_ymd = '20211105'")
        Db.Exec(Db.Clinic, "UPDATE wj SET wj_birthday = '19850312'")
        Assert.Equal(Done, Run("chkEngJindan"))
        Assert.Equal({"dt영문발병일=" & written, "dt영문발행일=11052021", "dt영문생년월일=03121985", "dt영문진단일=11042021"}, OtherFields())
    End Sub

    ' A date kept with hyphens (ilban_ymd 2013-01-22) is stored whole in cl_ymd.
    <Fact>
    Public Sub HyphenatedDateIsStoredWhole()
        Prepare("01", "0101", "20211105", {"ilban", "ilban_chartnum", "ilban_num", "ilban_sujumin", "ilban_ymd=2013-01-22"})
        Assert.Equal(Done, Run("chkIlban"))
        Assert.Equal("20130122", Db.Scalar("SELECT cl_ymd FROM certificatelist"))
    End Sub

    ' 장기요양소견서 of the old layout converts whole when one of its text columns holds NULL.
    <Fact>
    Public Sub JgSogoenOldLayoutTakesNullText()
        Prepare("28", "0205", "20230111", {"jgsogoen", "jg_chart", "jg_num", "jg_jumin", "jg_6_txt=소견"})
        Layout("0205", "20230111", "tx_2_a_txt1", "ta_6_txt")
        Db.Exec(Db.Clinic, "ALTER TABLE jgsogoen MODIFY jg_2_a_txt1 TEXT NULL")
        Db.Exec(Db.Clinic, "UPDATE jgsogoen SET jg_2_a_txt1 = NULL")
        Assert.Equal(Done, Run("chkJgSogoen"))
        Assert.Equal({"ta_6_txt=소견", "tx_2_a_txt1="}, OtherFields())
    End Sub

    ' 장기요양소견서: jg_version "20230301" takes the 20230927 layout, whose answers are jg_formtext's fields split by
    ' ChrW(2) (69 = 의사소견); each of MMSE, GDS and CDR (56-58) ticks its own box when given.
    <Fact>
    Public Sub JgSogoenNewVersionReadsTheFormText()
        Prepare("28", "0205", "20230927", {"jgsogoen", "jg_chart", "jg_num", "jg_jumin"})
        Layout("0205", "20230927", "ck_3_na3_2", "ck_3_na3_3", "ck_3_na3_4", "tx_3_na3_4", "ta의사소견")
        Dim fields = Enumerable.Repeat("", 70).ToArray()
        fields(56) = "24" : fields(58) = "0.5" : fields(69) = "소견"
        Db.Exec(Db.Clinic, "ALTER TABLE jgsogoen ADD jg_version VARCHAR(8) NOT NULL DEFAULT '00000000', ADD jg_formtext TEXT")
        Db.Exec(Db.Clinic, "UPDATE jgsogoen SET jg_version = '20230301', jg_formtext = ?p0", String.Join(ChrW(2), fields))
        Assert.Equal(Done, Run("chkJgSogoen"))
        Assert.Equal("20230927", Db.Scalar("SELECT cl_version FROM certificatelist"))
        Assert.Equal({"ck_3_na3_2=1", "ck_3_na3_3=0", "ck_3_na3_4=1", "ta의사소견=소견", "tx_3_na3_4=0.5"}, OtherFields())
    End Sub
End Class
