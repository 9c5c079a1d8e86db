' Migrates stored certificate records into the certificatelist family of tables on a MariaDB/MySQL
' connection and reports when it is done. The Load handler makes sure a base-path setting exists,
' connects, and sets option controls from WSREC setup flags. ConvStart prepares the directory and
' tables, then calls ConvCheck. ConvCheck decides whether conversion runs, downloads attributes,
' and calls CertificateConv, which runs one converter per selected certificate type. CLDataConv
' writes a single row from the shared clR record and hands a value back through its ByRef
' argument.
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports cspModCommon

Partial Public Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' When either Reconv or Addconv is true, ConvCheck skips its row-count comparison and always
    ''' converts.
    ''' </summary>
    Private ReadOnly Property Reconv As Boolean
        Get
            Return chkReConv.Checked
        End Get
    End Property
    Private ReadOnly Property Addconv As Boolean
        Get
            Return chkAddConv.Checked
        End Get
    End Property
    ''' <summary>
    ''' The trimmed text of txtMrf is passed to sFormat with a ten-zero pattern, so surrounding
    ''' spaces never reach the result.
    ''' </summary>
    Private ReadOnly Property MrfCode As String
        Get
            Return sFormat(txtMrf.Text.Trim(), "0000000000")
        End Get
    End Property
    Public Sub New()

        ' 이 호출은 디자이너에 필요합니다.
        InitializeComponent()
        ' InitializeComponent() 호출 뒤에 초기화 코드를 추가하세요.
        Bootstrapper.Initialize()

        ' The search range starts at a fixed early date and ends one year after today.
        dtiGumsaSymd.Value = #2000-01-01#

        dtiGumsaEymd.Value = Date.Now.AddYears(1)

    End Sub
    Private Sub frmConv_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The BasePath key of the talneTro section in eSetup.ini is read from the startup folder.
        ' When it is blank, frmBasePath opens modally and Load waits for it to close.
        If Trim$(IniFile_Read(Application.StartupPath & "\eSetup.ini", "talneTro", "BasePath")) = "" Then
            Dim frm As New frmBasePath
            frm.ShowDialog()
        End If

        ' BasePath is set to the startup folder whatever the dialog did.
        BasePath = Application.StartupPath
        DbConLoad(True)
        MakeDirectory()

        ' The options below are set only when ServerConnectMariaDB returns "Y". Otherwise the
        ' controls keep their designer defaults.
        If ServerConnectMariaDB(svCon, "", "3306", "") = "Y" Then
            ' UCase makes the flag test case-insensitive, so "y" or "Y" in either setup flag shows
            ' chkMRForm.
            If UCase(WSREC.Setup153) = "Y" Or UCase(WSREC.Setup244) = "Y" Then
                chkMRForm.Visible = True
            Else
                chkMRForm.Visible = False
            End If
            '학력 개인정보포함 추가 
            If UCase(WSREC.Setup137) = "Y" Then
                ' This only ever checks the box. A flag other than "Y" leaves its current state
                ' unchanged.
                chkPiInfo.Checked = True
            End If
            ' The term group stays disabled while chkTerm is unchecked.
            If chkTerm.CheckState = CheckState.Unchecked Then
                grpTerm.Enabled = False
            End If
            StartDate.Text = Date.Now.ToString("yyyy-MM-dd")
            ' "9999-12-31" serves as an open-ended end date, and the start date is today.
            EndDate.Text = "9999-12-31"

        End If

    End Sub
    ''' <summary>
    ''' The tables are created before ConvCheck so that its reads and the converters find them in
    ''' place.
    ''' </summary>
    Public Sub ConvStart()
        MakeDirectory()

        TableCreate(myCon, "", WSREC.DBDir, "CertificateList")   '제증명 데이터
        TableCreate(myCon, "", WSREC.DBDir, "CertificateListAttr") 'Attr
        TableCreate(myCon, "", WSREC.DBDir, "CerList") '구제증명 데이터
        TableCreate(myCon, "", WSREC.DBDir, "CertificateForm") '제증명출력양식
        TableCreate(myCon, "", WSREC.DBDir, "CertificateFormAttr") '제증명출력양식속성
        TableCreate(myCon, "", WSREC.DBDir, "CerUserAuth") '개인별 인쇄권한
        TableCreate(myCon, "", WSREC.DBDir, "CertificateAttr") '제증명속성
        TableCreate(myCon, "", WSREC.DBDir, "CertificateAttrsItem") '제증명속성항목

        TableCreate(myCon, "", WSREC.DBDir, "CertificateSo")

        ConvCheck() '자료변환
    End Sub

    ''' <summary>
    ''' Returns False only when the automatic check finds jindanlist empty. It returns True in every
    ''' other case, including when conversion is skipped.
    ''' </summary>
    Public Function ConvCheck() As Boolean


        Dim JinListCount As Integer
        Dim CerListCount As Integer

        Dim sSql As String = ""
        Dim dt As DataTable = Nothing




        ' The automatic "already converted?" check runs only when neither the re-conversion nor
        ' the additional-conversion box is checked.
        If Reconv = False And Addconv = False Then
            Try
                sSql = " SELECT * FROM jindanlist "

                dt = My_SELECT(myCon, sSql, WSREC.DBDir)

                ' An empty source table ends the method at once, and no attributes are downloaded.
                If dt.Rows.Count = 0 Then dt = Nothing : Return False

                JinListCount = dt.Rows.Count

                dt = Nothing

                sSql = " SELECT * FROM cerlist "

                dt = My_SELECT(myCon, sSql, WSREC.DBDir)

                CerListCount = dt.Rows.Count

            Catch ex As Exception
                ' After an error the counts keep what they held, often 0. Then 0 <= 0 and
                ' conversion is skipped.
                ErrLog2(ex.Message, True)
            End Try

            ' Example: jindanlist holds 120 rows. If cerlist also holds 120, the method jumps to
            ' EndLine. If cerlist holds 80, conversion runs.
            If JinListCount <= CerListCount Then
                '자료변환이 완료된 이후에는 변환하지않는다.
                GoTo EndLine
            End If
        End If

        ' Attributes and attribute items are downloaded before any certificate converter runs.
        AttrDownLoad()
        AttrItemDownLoad()

        CertificateConv()   '제증명변환사용

EndLine:

        dt = Nothing

        Return True

    End Function


    Private Sub CertificateConv()

        ' Nothing is converted and no completion message appears unless the jinlist table exists.
        If TableExist(myCon, "", WSREC.DBDir, "jinlist", False) = True Then

            ' With chkAll, every converter runs in this fixed order. In the selective branch
            ' yyrequestConv runs earlier, before IlsuOrderConv.
            If chkAll.Checked = True Then
                IlbanConv()             '제증명 데이타 이관(일반검진) 2013-01-22
                EngJindanConv()         '제증명 데이타 이관(영문진단서);
                SangheiConv()           '제증명 데이타 이관(산업보건)
                ByongsaConv()           '제증명 데이타 이관(병사용)
                SamangConv()            '제증명 데이타 이관(사망진단서)
                JangConv()              '제증명 데이타 이관(장기기증)
                HilbanConv()            '제증명 데이타 이관(혈액반)
                JangJindanConv()        'A04-장애진단서
                GnroJindanConv()        'A05-근로능력평가소견서
                SogoenConv()            'A06-소견서(일반용)
                BSogoenConv()           'A07-보험계약용소견서
                JgSogoenConv()          'A08-정명용 소견서
                HSogoenConv()           'A09-병무용 소견서
                EyeConv()               'A10-안경처방전(track)
                SigagSogoenConv()       'A11-시각소견서(track)
                IbWhakinConv()          'A12-입원확인서
                JinWhakinConv()         'A13-진료확인서
                TongWhakinConv()        'A14-통원확인서
                SusulConv()             'A15-진료기록지
                BornConv()              'A16-출생증명서
                EngBornConv()           'A17-영문출생증명서
                JangsuConv()            'A18-사체검안서(장례용)
                SasanConv()             'A20-우체국보험양식(track)
                RequestConv()           '의뢰서
                UrClientConv()
                IlsuOrderConv()         '1일수진자명단(환자명단)
                AdoptConv()
                RecruitConv()
                Covid19sinsokConv()     '코로나 19자가진단결과
                Covid19PCRConv()        '코로나 19PCR 검사 결과 
                SoConv()                '센터(하위 조직)
                JinConv()               '진료과
                yyrequestConv()         '영유아(발달)

            Else

                If chkIlban.Checked = True Then IlbanConv()
                If chkEngJindan.Checked = True Then EngJindanConv()
                If chkSanghei.Checked = True Then SangheiConv()
                If chkByongsa.Checked = True Then ByongsaConv()
                If chkSamang.Checked = True Then SamangConv()
                If chkJang.Checked = True Then JangConv()
                If chkHilban.Checked = True Then HilbanConv()
                If chkJangJindan.Checked = True Then JangJindanConv()
                If chkGnroJindan.Checked = True Then GnroJindanConv()
                If chkSogoen.Checked = True Then SogoenConv()
                If chkBSogoen.Checked = True Then BSogoenConv()
                If chkJgSogoen.Checked = True Then JgSogoenConv()
                If chkHSogoen.Checked = True Then HSogoenConv()
                If chkEye.Checked = True Then EyeConv()
                If chkSigagSogoen.Checked = True Then SigagSogoenConv()
                If chkIbWhakin.Checked = True Then IbWhakinConv()
                If chkJinWhakin.Checked = True Then JinWhakinConv()
                If chkTongWhakin.Checked = True Then TongWhakinConv()
                If chkSusul.Checked = True Then SusulConv()
                If chkBorn.Checked = True Then BornConv()
                If chkEngBorn.Checked = True Then EngBornConv()
                If chkJangsu.Checked = True Then JangsuConv()
                If chkSasan.Checked = True Then SasanConv()
                If chkRequest.Checked = True Then RequestConv()
                If chkUrClient.Checked = True Then UrClientConv()
                If chkyyRequest.Checked = True Then yyrequestConv()
                If chkIlsuOrder.Checked = True Then IlsuOrderConv()
                If chkAdopt.Checked = True Then AdoptConv()
                If chkRecruit.Checked = True Then RecruitConv()
                If chkCovidsinsok.Checked = True Then Covid19sinsokConv()
                If chkCovidPCR.Checked = True Then Covid19PCRConv()

                ' One checkbox drives two converters, SoConv and then JinConv.
                If chkSo.Checked = True Then
                    SoConv()
                    JinConv()
                End If

            End If


            ' The message appears after either branch, even when no type was checked.
            Msg("변환이 완료되었습니다.", MessageBoxButtons.OK, 1, "")
        End If

    End Sub

    '********* Certificate Conv
    Private Sub CLDataConv(ByRef Auto As Double)
        ' Builds one REPLACE INTO statement from the shared clR record. In MySQL a row that
        ' clashes on a unique key is deleted and rewritten rather than raising an error. Auto
        ' supplies cl_auto and is then overwritten with FormListChk's result.
        Dim Sql As String = ""

        Try

            Sql = " REPLACE INTO certificatelist "
            Sql += " ( cl_auto, cl_saup, cl_form, cl_version, cl_formname, cl_num, cl_chart, cl_yuhyung, cl_suname, cl_jumin ,  "
            Sql += " cl_birth , cl_age, cl_sex, cl_tel, cl_post, cl_juso, cl_ymd, cl_balhang, cl_jinchal, cl_meonheo , "
            Sql += " cl_license, cl_doctorname, cl_kwamok, cl_kwamokname, cl_jinchal2, cl_meonheo2, cl_license2, cl_doctorname2, cl_kwamok2, cl_kwamokname2, "
            Sql += " cl_yoyangkiho, cl_saupno, cl_hosname, cl_daepyo, cl_hospost, cl_hosjuso, cl_hostel, cl_hosfax, cl_pagecnt, cl_certyn, "
            Sql += " cl_dc, cl_inuser, cl_upuser, cl_dcuser, cl_indate, cl_update, cl_dcdate, cl_insign, cl_upsign, cl_dcsign, "
            Sql += " cl_incert, cl_upcert, cl_dccert, cl_etc1, cl_etc2, cl_etc3, cl_etc4, cl_etc5, cl_etc6, cl_etc7, cl_etc8, cl_etc9, cl_etc10 ) "

            Sql += " VALUES ( "
            ' Auto goes in as an unquoted number. The text fields are passed through SqlText
            ' before they are put between quotes.
            Sql += " " & Auto & ", '" & SqlText(clR.Saup) & "' , '" & SqlText(clR.Form) & "' , '" & SqlText(clR.Version) & "' , '" & SqlText(clR.Formname) & "'  , "
            ' Num loses its hyphens here and again in the FormListChk call, so both see the same
            ' value. The Encryptsql result is inserted without quotes, so it must already be a
            ' complete SQL expression.
            Sql += "'" & SqlText(Replace(clR.Num, "-", "")) & "' , '" & SqlText(clR.Chart) & "' , '" & SqlText(clR.Yuhyung) & "' , '" & SqlText(clR.Suname) & "' , " & Encryptsql(Replace(clR.Jumin, "-", "")) & " , "

            ' Birth and Post are stored without hyphens, like Num.
            Sql += " '" & SqlText(Replace(clR.Birth, "-", "")) & "' , '" & SqlText(clR.Age) & "' , '" & SqlText(clR.Sex) & "' , '" & SqlText(clR.Tel) & "' , '" & SqlText(Replace(clR.Post, "-", "")) & "' , "
            ' Hyphens are removed before Val reads the digits, so "2013-01-22" is stored as
            ' "20130122". An empty value is stored as "00000000".
            Sql += "'" & SqlText(clR.Juso) & "' , '" & Format(Val(Replace(clR.Ymd, "-", "")), "00000000") & "' , '" & SqlText(clR.Balhang) & "' , '" & SqlText(clR.Jinchal) & "' , '" & SqlText(clR.Meonheo) & "' , "

            Sql += " '" & SqlText(clR.License) & "' , '" & SqlText(clR.DoctorName) & "' , '" & SqlText(clR.Kwamok) & "' , '" & SqlText(clR.KwamokName) & "' , '" & SqlText(clR.Jinchal2) & "' , "
            Sql += "'" & SqlText(clR.Meonheo2) & "'  , '" & SqlText(clR.License2) & "' , '" & SqlText(clR.DoctorName2) & "' , '" & SqlText(clR.Kwamok2) & "' , '" & SqlText(clR.KwamokName2) & "' , "

            Sql += " '" & SqlText(clR.Yoyangkiho) & "' , '" & SqlText(clR.SaupNo) & "' , '" & SqlText(clR.HosName) & "' , '" & SqlText(clR.Daepyo) & "' , '" & SqlText(clR.HosPost) & "' , "
            ' cl_pagecnt is fixed at '0' and cl_certyn is left empty.
            Sql += "'" & SqlText(clR.HosJuso) & "' , '" & SqlText(clR.HosTel) & "' , '" & SqlText(clR.HosFax) & "' , '0'  , '' , "

            ' cl_dc is fixed at '0'. cl_indate comes from the server clock as a 14-digit
            ' year-to-second string.
            Sql += " '0', '" & SqlText(clR.Username) & "' , '' , '' , DATE_FORMAT(now(),'%Y%m%d%H%i%s') , "
            ' The three sign columns are written as SQL NULL, not as empty strings.
            Sql += "'' , '' , NULL , NULL , NULL , "

            ' clR.Etc2 goes into cl_etc2. The certificate columns and the other etc columns are
            ' left empty.
            Sql += " '' , '' , '' , '' , '" & SqlText(clR.Etc2) & "' , "
            Sql += "'' , '' , '' , '' , '' , '' , '' , '' ) "

            My_EXECUTE(myCon, Sql, WSREC.DBDir)
            ' Auto changes only after the statement executes without throwing. On an error it
            ' keeps the value the caller passed in.
            Auto = FormListChk(clR.Form, clR.Version, Replace(clR.Num, "-", ""))

        Catch ex As Exception
            ' The SQL text built so far is logged, not the exception message, and the error is not
            ' rethrown to the caller.
            ErrLog("csp제증명Conv", "Frm제증명Conv.CLDateConv()", Sql, True)
        End Try

    End Sub

End Class
