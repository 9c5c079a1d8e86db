' The 제증명 tab: each certificate type, ticked alone, converts one jinlist entry with its detail row into
' certificatelist / certificatelistattr, and the old ledger (jindanlist) into cerlist.
Public Class CertTests
    Public Const Key As String = "elrenor-local-key"
    Public Const Num As String = "2024000001"
    Public Const Chart As String = "00000123"
    Public Const Jumin As String = "8001011234567"

    ''' <summary>The server holds the form and a layout of the two fields every converter writes; the clinic holds
    ''' one entry of gubun with its detail row (detail: table, chart column, number column, resident-number
    ''' column, then column=value extras), its patient, doctor and hospital settings.</summary>
    Public Shared Sub Prepare(gubun As String, form As String, version As String, detail As String())
        Db.Reset()
        Db.Insert(Db.Central, "certification.certificateform", "cf_form", form, "cf_version", version, "cf_formname", "서식", "cf_file", New Byte() {65})
        Dim seq = 0
        For Each code In {"lb연번호", "tx수진자명"}
            seq += 1
            Db.Insert(Db.Central, "certification.certificateformattr", "cfa_form", form, "cfa_version", version, "cfa_seq", seq,
                      "cfa_attrcode", code, "cfa_attrname", code, "cfa_row", seq, "cfa_col", 1, "cfa_size", 10, "cfa_maxrows", 1)
        Next
        Db.Legacy("jinlist", "jindanlist", "wj", "doctor", "setup", detail(0))
        Db.Insert(Db.Clinic, "jinlist", "jl_gubun", gubun, "jl_dc", "0", "jl_ymd", "20240105", "jl_num", Num, "jl_saup", "01",
                  "jl_chart", Chart, "jl_suname", "홍길동", "jl_jinchal", "01", "jl_meonheo", "12345", "jl_inuser", "사용자")
        Db.Insert(Db.Clinic, "jindanlist", "jin_gubun", gubun, "jin_num", Num, "jin_ymd", "20240105", "jin_chartnum", Chart, "jin_suname", "홍길동")
        Db.Insert(Db.Clinic, "wj", "wj_chart", Chart, "wj_suname", "홍길동", "wj_birthday", "19800101", "wj_jumin", Jumin)
        Db.Insert(Db.Clinic, "doctor", "doctor_saup", "01", "doctor_meonheo", "12345", "doctor_name", "김의사", "doctor_kind", "1", "doctor_ymd", "20200101")
        Db.Insert(Db.Clinic, "setup", "su_kwamok", "01", "su_no", "003", "su_value", "테스트")
        Db.Insert(Db.Clinic, "setup", "su_kwamok", "01", "su_no", "004", "su_value", "의원")
        Dim pairs As New List(Of Object) From {detail(1), Chart, detail(2), Num, detail(3), Jumin}
        For Each extra In detail.Skip(4)
            pairs.Add(extra.Split("="c)(0)) : pairs.Add(extra.Split("="c)(1))
        Next
        Db.Insert(Db.Clinic, detail(0), pairs.ToArray())
        For Each t In {"wj.wj_jumin", detail(0) & "." & detail(3)}
            Db.Exec(Db.Clinic, $"UPDATE {t.Split("."c)(0)} SET {t.Split("."c)(1)} = HEX(AES_ENCRYPT({t.Split("."c)(1)}, '{Key}'))")
        Next
    End Sub

    ''' <summary>Opens the program, ticks only box on the 제증명 tab (with extra boxes), presses 변환; returns the messages.</summary>
    Public Shared Function Run(box As String, ParamArray extra As String()) As List(Of String)
        Dim frm = Ui.Open()
        Try
            Ui.Run(Sub() Ui.Find(Of CheckBox)(frm, "chkAll").Checked = False)
            Return Ui.Convert(frm, 1, {box}.Concat(extra).ToArray())
        Finally
            Ui.Dispose(frm)
        End Try
    End Function

    <Theory>
    <InlineData("chkIlban", "01", "0101", "20211105", "ilban ilban_chartnum ilban_num ilban_sujumin")>
    <InlineData("chkIbWhakin", "06", "0301", "20211105", "jnwhakin jnwhakin_chartnum jnwhakin_num jnwhakin_sujumin jnwhakin_gubun1=2")>
    Public Sub TypeConverts(box As String, gubun As String, form As String, version As String, detail As String)
        Prepare(gubun, form, version, detail.Split(" "c))
        Dim boxes = Run(box)
        Assert.Equal({"변환이 완료되었습니다.", "변환이 모두 완료되었습니다."}, boxes)
        Dim cl = Db.Rows(Db.Clinic, $"SELECT cl_auto, cl_form, cl_version, cl_num, cl_chart, cl_suname, CAST(AES_DECRYPT(UNHEX(cl_jumin), '{Key}') AS CHAR) AS jumin, cl_hosname, cl_doctorname FROM certificatelist")
        Assert.Equal(1, cl.Rows.Count)
        Assert.Equal({form, version, Num, Chart, "홍길동", Jumin, "테스트 의원", "김의사"},
                     {"cl_form", "cl_version", "cl_num", "cl_chart", "cl_suname", "jumin", "cl_hosname", "cl_doctorname"}.Select(Function(c) cl.Rows(0)(c).ToString()))
        Dim attrs = Db.Rows(Db.Clinic, "SELECT cla_attrcode, cla_value FROM certificatelistattr WHERE cla_clauto = ?p0 ORDER BY cla_attrcode", cl.Rows(0)("cl_auto"))
        Assert.Equal({"lb연번호=2024-000001", "tx수진자명=홍길동"}, attrs.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1)))
        Assert.Equal("1", Db.Scalar("SELECT COUNT(*) FROM cerlist WHERE cer_num = ?p0 AND cer_ymd = '20240105'", Num))
    End Sub
End Class
