' Helpers for converting certificate records into the database. It holds record structures with
' routines to clear them, lookups and existence checks, and small date, age, folder and table-name
' utilities. Most lookups build a SQL string, run it on myCon through My_SELECT or My_EXECUTE, and
' return the first row's value or a fallback when there is no row or the query fails. Text placed
' inside quoted SQL literals goes through SqlStr first. CertificateListExist decides whether an
' entry may be converted, and MaxSeqSeek gives the next attribute sequence for it, while the
' operation table is read and written through parameterised Dp calls.
Imports cspModels.Cs2002
Imports System.Text
Imports cspModCommon.modCommon
Imports cspModels
Imports MySql.Data.MySqlClient

Module modConv
    ''' <summary>
    ''' Receives the connection when ServerConnectMariaDB is called with it; the lookups in this
    ''' module query myCon, not this connection.
    ''' </summary>
    Public svCon As MySqlConnection

    ''' <summary>
    ''' Header data of one converted certificate: patient, main and secondary doctor, and hospital
    ''' details. The shared instance is clR, reset by CertificateListRecordClear.
    ''' </summary>
    Public Structure CertificateListRecord
        Public Saup As String '사업자번호
        Public Form As String '서식종류
        Public Version As String '버전
        Public Formname As String '서식명
        Public Num As String '번호
        Public Chart As String '차트번호
        Public Yuhyung As String '유형
        Public Suname As String '수진자명
        Public piboName As String '피보험자명
        Public Jumin As String '주민등록번호
        Public piboJumin As String '피보험자주민번호
        Public Birth As String '생년월일
        Public Age As String '나이
        Public Sex As String '성별
        Public Tel As String '전화번호
        Public Post As String '우편번호
        Public Juso As String '주소
        Public Ymd As String '년월일
        Public Balhang As String '발행일
        Public Jinchal As String '주진료
        Public Meonheo As String '주진료면허
        Public License As String '주진료면허번호
        Public DoctorName As String '주진료의사명
        Public Kwamok As String '주진료과목
        Public KwamokName As String '주진료과목명
        Public Jongbl As String '진료의 종별
        Public Jinchal2 As String '부진료
        Public Meonheo2 As String '부진료면허
        Public License2 As String '부진료면허번호
        Public DoctorName2 As String '부진료의사명
        Public Kwamok2 As String '부진료과목
        Public KwamokName2 As String '부진료과목명
        Public Yoyangkiho As String '요양기관기호
        Public SaupNo As String '국세청사업자번호
        Public HosName As String '병의원명
        Public Daepyo As String '대표자
        Public HosPost As String '우편번호
        Public HosJuso As String '주소
        Public HosTel As String '전화번호
        Public HosFax As String '팩스번호
        Public HosKiho As String '병원기호
        Public Username As String '사용자이름
        Public Jungno As String
        Public Symd As String '입원일자
        Public Eymd As String '퇴원일자
        Public skCode As String
        Public skName As String
        Public Opinion As String
        Public Weibgu As String
        Public Etc2 As String
    End Structure

    Public clR As CertificateListRecord
    ''' <summary>
    ''' One entered value of a certificate. clAuto is the same kind of number CertificateListExist
    ''' returns and MaxSeqSeek takes, so an attribute is tied to its certificatelist entry that way.
    ''' </summary>
    Public Structure CertificateListAttrRecord
        Public clAuto As Double '자동번호
        Public Row As Integer '행
        Public Col As Integer '열
        Public Seq As Integer '순서 Col Seq 를 조합하여 순서를 부여한다.
        Public AttrCode As String '속성코드
        Public AttrName As String '속성명칭
        Public AttrSeq As String '속성순번
        Public Value As String '입력값
        Public UserName As String
    End Structure

    Public claR As CertificateListAttrRecord

    ''' <summary>
    ''' One row of the certificate issue list; CerListExist looks such rows up in cerlist by form,
    ''' number and date.
    ''' </summary>
    Public Structure CerListRecord
        Public Form As String '서식
        Public Num As String '연번
        Public Ymd As String '작성일자
        Public Chart As String '차트번호
        Public SuName As String '수진자명
        Public Maesu As String '매수
        Public Jinchal As String '주진의사
        Public Saup As String '사업자번호
        Public Id As String '사용자ID
        Public UserName As String '사용자명
        Public Yongdo As String
    End Structure
    Public cerlR As CerListRecord
    Public Structure SoRecord
        Public SoCode As String '소견서코드
        Public SoGubun As String '소견서구분
        Public SoName As String '소견서양식명
        Public SoMyung As String '소견서양식설명
        Public SoEtc1 As String
    End Structure

    Public sR As SoRecord
    ''' <summary>
    ''' One input item of a form with its grid position, size and option items; FormAttributeClear
    ''' resets it.
    ''' </summary>
    Public Structure FormAttribute
        Public mraCode As String
        Public mrdName As String
        Public Name As String
        Public Type As String
        Public inputType As String
        Public Value As String
        Public Row As Long
        Public Col As Long
        Public Size As Long
        Public xmlIndex As Long
        Public MultiLine As String
        Public Items As String
    End Structure

    ''' <summary>
    ''' Answers of a multi-section opinion form. Each field name joins a prefix, a section number
    ''' and the item label from the comment above it. The array fields hold several entries for one
    ''' item.
    ''' </summary>
    Public Structure JgSogoenSubRecord
        Public Over65 As String
        Public Disease() As String
        Public Subject() As String
        Public hSubject As String
        Public eSubject As String
        Public Chojae As String
        Public Term As String
        Public Jymd As String
        Public Ins As String

        '가-1 질병과 상해에 의한 진단
        Public T1_가_Disease() As String
        Public T1_가_Date() As String

        '나-1 재진단을 원하는 질병과 상해
        Public T1_나_Disease() As String
        Public T1_나_Date() As String

        '다.치료 요양중 또는 치료가 필요하다고 인정되는 경우((사전보상 및 기타))
        '다-1
        Public O1_다_1 As String
        Public T1_다_1_Date As String
        Public T1_다_1_Ilsu As String
        Public T1_다_1_Disease As String
        '다-2
        Public O1_다_2 As String
        '다-3
        Public O1_다_3 As String
        Public T1_다_3_MedName() As String

        '라. 지급대상에 대한 통원치료 필요 여부
        '라-1
        Public O1_라_1 As String
        '라-2
        Public O1_라_2 As String

        '마. 치명적 질병등과 관련한 추가적인 검사와 치료의 필요 여부
        '마-1
        Public O1_마_1 As String
        Public C1_마_1_Disease() As String
        Public T1_마_1_Disease As String
        '마-2
        Public O1_마_2 As String
        Public C1_마_2_Disease() As String
        Public T1_마_2_Etc As String
        Public T1_마_2_Disease As String
        '마-3
        Public O1_마_3 As String
        Public C1_마_3_입원() As String
        Public C1_마_3_외래() As String

        '가. 치매(인터뷰)
        '가-1 치매를 의심하는 이유
        Public O2_가_1_가 As String
        Public C2_가_1_가_사용() As String
        Public C2_가_1_가_미사용() As String
        Public O2_가_1_나 As String
        Public C2_가_1_나_사용() As String
        Public O2_가_1_다 As String
        Public C2_가_1_다_사용() As String
        Public O2_가_1_라 As String
        Public C2_가_1_라_사용() As String
        Public O2_가_1_마 As String
        '가-2 병력
        Public C2_가_2_가 As String
        Public T2_가_2_가_Height As String
        Public T2_가_2_가_Weight As String
        Public O2_가_2_나 As String
        Public O2_가_2_다 As String
        Public C2_가_2_다_사용() As String
        Public O2_가_2_라 As String
        Public C2_가_2_라_사용 As String
        Public C2_가_2_라_미사용() As String

        '나. 간이정신상태검사(MMSE) 결과
        '나-1 관련 검사
        Public O2_나_1 As String
        Public T2_나_1_Date As String
        Public C2_나_1_미사용() As String
        '나-2 혈액검사
        Public O2_나_2 As String
        '나-3 뇌영상 소견
        Public C2_나_3 As String
        Public T2_나_3_Date As String
        Public T2_나_3_MMSE As String
        Public T2_나_3_GDS As String
        Public T2_나_3_CDR As String
        '나-4 관련 질문
        Public C2_나_4() As String
        Public T2_나_4_Etc As String

        '가. 반신마비 등 기능회복 훈련이 필요한 경우
        Public O3_가 As String
        '나. 관절운동장애와 근력약화
        Public O3_나 As String
        Public O3_나_미사용 As String
        '다. 한 팔과 한 다리에서 증상이 더 자주 나타남
        Public O3_다 As String
        Public O3_다_미사용 As String

        '기타
        Public O4 As String
        Public C4_미사용() As String
        Public T4_Etc As String
        Public Reason As String
    End Structure


    ''' <summary>
    ''' Permission data of one user for one program (ProCode), with a separate field for each kind
    ''' of action and an array form in proAuth.
    ''' </summary>
    Public Structure userAuthRecord
        Public Index As String
        Public User As String
        Public ProCode As String
        Public ProMyung As String
        Public ProSeq As Integer
        Public Auth As String
        Public Search As String
        Public Insert As String
        Public Update As String
        Public Delete As String
        Public Printed As String
        Public Etc1 As String
        Public Etc2 As String
        Public Etc3 As String
        Public proAuth() As String
        Public newAuth As String
        Public oldAuth As String
        Public Ymd As String
        Public Gubun As String
        Public InUser As String
    End Structure

    ''' <summary>
    ''' Win32 ANSI INI reader: it copies the value of a section and key into the buffer, or
    ''' lpDefault when the key is absent, and returns the number of characters copied.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" _
        Alias "GetPrivateProfileStringA" _
        (ByVal lpApplicationName As String, ByVal lpKeyName As String,
        ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder,
        ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Prepares text for a single-quoted MySQL literal. Backslashes are doubled before quotes so
    ''' the added characters are not escaped again. Nothing becomes "" through the &amp; "".
    ''' Example: O'Brien\ becomes O''Brien\\.
    ''' </summary>
    Private Function SqlStr(ByVal value As String) As String
        Return Replace(Replace(value & "", "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Each converter empties the shared record before it sets its form. piboName, piboJumin,
    ''' HosKiho and the fields from Jungno to Weibgu are left as they are: only 요양급여의뢰서 reads
    ''' them, and it sets them for every entry.
    ''' </summary>
    Public Sub CertificateListRecordClear(ByRef clR As CertificateListRecord)
        clR.Saup = "" '사업자번호
        clR.Form = "" '서식종류
        clR.Version = "" '버전
        clR.Formname = "" '서식명
        clR.Num = "" '번호
        clR.Chart = "" '차트번호
        clR.Yuhyung = "" '유형
        clR.Suname = "" '수진자명
        clR.Jumin = "" '주민등록번호
        clR.Birth = "" '생년월일
        clR.Age = "" '나이
        clR.Sex = "" '성별
        clR.Tel = "" '전화번호
        clR.Post = "" '우편번호
        clR.Juso = "" '주소
        clR.Ymd = "" '년월일
        clR.Balhang = "" '발행일
        clR.Jinchal = "" '주진료
        clR.Meonheo = "" '주진료면허
        clR.License = "" '주진료면허번호
        clR.DoctorName = "" '주진료의사명
        clR.Kwamok = "" '주진료과목
        clR.KwamokName = "" '주진료과목명
        clR.Jongbl = "" '진료의 종별
        clR.Jinchal2 = "" '부진료
        clR.Meonheo2 = "" '부진료면허
        clR.License2 = "" '부진료면허번호
        clR.DoctorName2 = "" '부진료의사명
        clR.Kwamok2 = "" '부진료과목
        clR.KwamokName2 = "" '부진료과목명
        clR.Yoyangkiho = "" '요양기관기호
        clR.SaupNo = "" '국세청사업자번호
        clR.HosName = "" '병의원명
        clR.Daepyo = "" '대표자
        clR.HosPost = "" '병의원우편번호
        clR.HosJuso = "" '주소
        clR.HosTel = "" '전화번호
        clR.HosFax = "" '팩스번호
        clR.Username = "" '사용자 이름
        clR.Etc2 = ""
    End Sub

    ''' <summary>
    ''' Numeric fields go back to 0 and text fields to "".
    ''' </summary>
    Public Sub CertificateListAttrRecordClear(ByRef claR As CertificateListAttrRecord)
        claR.clAuto = 0 '자동번호
        claR.Row = 0 '행
        claR.Col = 0 '열
        claR.Seq = 0 '순서 Col Seq 를 조합하여 순서를 부여한다.
        claR.AttrCode = "" '속성코드( 속성코드와 순번을 결합하여 속성 Value를 구한다.)
        claR.AttrName = "" '속성명칭
        claR.AttrSeq = "" '속성순번
        claR.Value = "" '입력값
        claR.UserName = "" '사용자명
    End Sub

    Public Sub CerListRecordClear(ByRef cerlR As CerListRecord)
        cerlR.Form = "" '서식
        cerlR.Num = "" '번호
        cerlR.Ymd = "" '년월일
        cerlR.Chart = "" '차트번호
        cerlR.SuName = "" '수진자명
        cerlR.Maesu = "" '매수
        cerlR.Jinchal = "" '주진의사
        cerlR.Saup = "" '사업자등록번호
        cerlR.Id = "" '사용자ID
        cerlR.UserName = "" '사용자명
        cerlR.Yongdo = ""
    End Sub

    Public Sub SoRecordClear(ByRef sR As SoRecord)
        sR.SoCode = "" '소견서코드
        sR.SoGubun = "" '소견서구분
        sR.SoName = "" '소견서양식명
        sR.SoMyung = "" '소견서양식설명
        sR.SoEtc1 = "" '참고사항
    End Sub

    Public Sub FormAttributeClear(ByRef mAttr As FormAttribute)
        mAttr.mraCode = ""
        mAttr.mrdName = ""
        mAttr.Name = ""
        mAttr.Type = ""
        mAttr.inputType = ""
        mAttr.Value = ""
        mAttr.Row = 0
        mAttr.Col = 0
        mAttr.Size = 0
        mAttr.xmlIndex = 0
        mAttr.Items = ""
    End Sub

    ''' <summary>
    ''' Returns the trimmed su_value of the setup row matching the business number (su_kwamok) and
    ''' item number (su_no). It returns "" when there is no row, or when the query fails, which is
    ''' logged. SuNo is only read.
    ''' </summary>
    Public Function HosInfoSeek(Saup As String, ByRef SuNo As String) As String
        Dim DT As DataTable = Nothing
        Dim query As String = ""
        Try
            query = " SELECT su_value FROM setup "
            ' Both keys pass through SqlStr because they are spliced into the query text.
            query = query & " WHERE su_kwamok = '" & SqlStr(Saup) & "' "
            query = query & " AND su_no = '" & SqlStr(SuNo) & "' "
            DT = My_SELECT(myCon, query, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "mod제증명Conv.HosInfoSeek()", query, True)
        End Try

        If DT Is Nothing OrElse DT.Rows.Count = 0 Then
            HosInfoSeek = ""
        Else
            HosInfoSeek = Trim(DT.Rows(0)("su_value") & "")
        End If
        DT = Nothing
    End Function

    ''' <summary>
    ''' Finds the doctor with license MeonHeo who was active on the issue date Balhang and fills the
    ''' ByRef outputs. It returns True on a hit. On False the outputs keep their incoming values.
    ''' </summary>
    Public Function DocInfoSeek(ByVal MeonHeo As String, ByVal Balhang As String, ByRef Saup As String,
                                ByRef DoctorName As String, ByRef Kwamok As String,
                                ByRef License As String, ByRef Jongbl As String)
        Dim DT As DataTable = Nothing
        Dim query As String = ""
        Try
            query = " SELECT doctor_saup, doctor_name, doctor_kwamok, doctor_etc4, doctor_kind FROM doctor "
            query = query & " WHERE doctor_meonheo='" & SqlStr(MeonHeo) & "'"
            ' A doctor counts as active when no stop date (doctor_jungji) is stored and the start
            ' date is not after Balhang. With a stop date, Balhang must also be no later than that
            ' stop date, inclusive. The values are compared as strings, so this holds only when
            ' all dates share one fixed-width digit form. Example: start 20200101 and stop
            ' 20221231 match Balhang 20221231 but not 20230105.
            query = query & " AND (( doctor_jungji = '' AND doctor_ymd <= '" & SqlStr(Balhang) & "' ) "
            query = query & " OR ( doctor_jungji <> '' AND doctor_ymd <= '" & SqlStr(Balhang) & "' AND doctor_jungji >= '" & SqlStr(Balhang) & "' )) "
            ' When several registrations qualify, the newest start date comes first, and only row
            ' 0 is used.
            query = query & " ORDER BY doctor_ymd DESC "
            DT = My_SELECT(myCon, query, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "mod제증명Conv.DocInfoSeek()", query, True)
        End Try

        If DT Is Nothing OrElse DT.Rows.Count = 0 Then
            DT = Nothing
            DocInfoSeek = False
        Else
            Dim DR As DataRow = DT.Rows(0)
            DocInfoSeek = True
            Saup = Trim(DR("doctor_saup") & "")
            DoctorName = Trim(DR("doctor_name") & "")
            Kwamok = Trim(DR("doctor_kwamok") & "")
            License = Trim(DR("doctor_etc4") & "")
            Jongbl = Trim(DR("doctor_kind") & "")
            DT = Nothing
        End If
    End Function

    ''' <summary>
    ''' Decides whether entry (Saup, Gubun, YeonNo) may be converted. It returns False when no entry
    ''' exists, or on reconversion after deleting the entry's old attributes. It returns True
    ''' otherwise, including when the query fails. clAuto receives the entry's cl_auto when one is
    ''' found.
    ''' </summary>
    Public Function CertificateListExist(ByVal Saup As String, ByVal Gubun As String, ByVal YeonNo As String,
                                         ByVal ReConv As Boolean, ByRef clAuto As Integer, ByVal AddConv As Boolean) As Boolean    '제증명 리스트 자료 존재 여부
        Dim DT As DataTable = Nothing
        Dim query As String = ""
        ' Reset first, so clAuto is 0 whenever no entry was found.
        clAuto = 0
        Try
            query = " SELECT cl_auto FROM certificatelist "
            query = query & " WHERE cl_saup = '" & SqlStr(Saup) & "' "
            query = query & " AND cl_form = '" & SqlStr(Gubun) & "' "
            query = query & " AND cl_num = '" & SqlStr(YeonNo) & "' "
            DT = My_SELECT(myCon, query, WSREC.DBDir)
            If DT.Rows.Count = 0 Then   '데이터 없음
                DT = Nothing
                CertificateListExist = False
                Exit Function
            End If
            clAuto = DT.Rows(0)("cl_auto")
            ' Only the attribute rows are deleted. The header row and clAuto stay, so new
            ' attributes are written under the same number.
            If ReConv Then  '다시 변환
                query = " DELETE FROM certificatelistattr WHERE cla_clauto =" & clAuto
                My_EXECUTE(myCon, query, WSREC.DBDir)
                DT = Nothing
                CertificateListExist = False    '변환가능
                Exit Function
            End If
            ' Returns the same True as the fall-through below and only frees the table earlier.
            If AddConv Then '추가 변환
                If clAuto > 0 Then
                    DT.Dispose()
                    CertificateListExist = True
                    Exit Function
                End If
            End If
        Catch ex As Exception
            ErrLog2(ex.Message, True)
        End Try
        DT = Nothing
        CertificateListExist = True
    End Function

    ''' <summary>
    ''' True when cerlist already has a row with this form, number and date, in any other column;
    ''' False when there is none or the query fails.
    ''' </summary>
    Public Function CerListExist(ByVal Gubun As String, ByVal YeonNo As String, ByVal Ymd As String)
        Dim DT As DataTable = Nothing
        Dim query As String = ""
        Try
            query = " SELECT * FROM cerlist "
            query = query & " WHERE cer_form = '" & SqlStr(Gubun) & "' "
            query = query & " AND cer_num = '" & SqlStr(YeonNo) & "' "
            query = query & " AND cer_ymd = '" & SqlStr(Ymd) & "' "
            DT = My_SELECT(myCon, query, WSREC.DBDir)

        Catch ex As Exception
            ErrLog2(query, True)
        End Try
        If DT Is Nothing OrElse DT.Rows.Count = 0 Then   '데이터 없음
            CerListExist = False
            DT = Nothing
        Else
            CerListExist = True
            DT = Nothing
        End If
    End Function

    ''' <summary>
    ''' Next free attribute sequence for certificate entry Auto: the highest cla_seq plus one.
    ''' Example: no rows gives IFNULL 0, so 1; a highest value of 7 gives 8. A failed query returns
    ''' 0.
    ''' </summary>
    Public Function MaxSeqSeek(ByVal Auto As Double) As Integer
        Dim DT As DataTable = Nothing
        Dim query As String = ""
        Try
            query = " SELECT IFNULL(MAX(cla_seq), 0) AS seq FROM certificatelistattr "
            query = query & " WHERE cla_clauto = " & Auto & " "
            DT = My_SELECT(myCon, query, WSREC.DBDir)
        Catch ex As Exception
            ErrLog("csp제증명Conv", "mod제증명Conv.MaxSeqSeek()", query, True)
        End Try

        If DT Is Nothing OrElse DT.Rows.Count = 0 Then
            MaxSeqSeek = 0
        Else
            ' The +1 happens here and not in SQL, so an entry without attributes still starts at
            ' 1.
            MaxSeqSeek = DT.Rows(0)("seq") + 1
        End If
        DT = Nothing
    End Function

    ''' <summary>
    ''' Returns the trimmed jh_saupmyung for the given jh_saupkiho, or "" when there is no row or
    ''' the query fails.
    ''' </summary>
    Public Function BoMyungSeek(ByVal Bokiho As String) As String
        Dim query As String = ""
        Dim DT As DataTable = Nothing
        Try
            query = " SELECT jh_saupmyung FROM jh "
            query = query & " WHERE jh_saupkiho = '" & SqlStr(Bokiho) & "' "
            DT = My_SELECT(myCon, query, WSREC.DBDir)

        Catch ex As Exception
            ErrLog("csp제증명Conv", "mod제증명Conv.BoMyungSeek()", query, True)
        End Try
        If DT Is Nothing OrElse DT.Rows.Count = 0 Then
            BoMyungSeek = ""
        Else
            BoMyungSeek = Trim(DT.Rows(0)("jh_saupmyung") & "")
        End If
        DT = Nothing
    End Function

    ''' <summary>
    ''' Full years of age from an 8-digit yyyyMMdd birth date. It starts from the year difference
    ''' plus one and subtracts 2 up to the birthday in the current year and 1 after it. Example with
    ''' birth 19800315: on 2024-06-01 it gives 45 - 1 = 44; on 2024-01-10 it gives 45 - 2 = 43.
    ''' </summary>
    Public Function NaiSeek(ByVal FatherBirth As String) As String
        Dim BirthYmd As String = Format(Val(FatherBirth), "0000-00-00")
        Dim TodayMMdd As String = Format(Date.Now, "MMdd")
        ' Mid from position 5 takes the month and day digits, e.g. "0315", so the input must have
        ' no separators.
        Dim BirthMMdd As String = Mid(FatherBirth, 5)
        ' The numeric format inserts hyphens, 19800315 becoming "1980-03-15", so the first four
        ' characters are the birth year.
        Dim Age As String = Format(Date.Now, "yyyy") - Microsoft.VisualBasic.Left(BirthYmd, 4) + 1
        ' MMdd values compare as four-digit numbers, e.g. 601 > 315, which orders dates within one
        ' year.
        If Val(TodayMMdd) <= Val(BirthMMdd) Then
            Age = Val(Age) - 2
        Else
            Age = Val(Age) - 1
        End If
        NaiSeek = Age
    End Function

    ''' <summary>
    ''' Creates Log, a Log\yyyyMM folder for the current month, temp and tmp under the program
    ''' folder when missing. Dir returns "" for a missing folder.
    ''' </summary>
    Public Sub MakeDirectory()
        If Dir(Application.StartupPath & "\Log", FileAttribute.Directory) = "" Then
            MkDir(Application.StartupPath & "\Log")
        End If
        ' MkDir creates one level only, so this check must follow the one that creates Log.
        If Dir(Application.StartupPath & "\Log\" & Date.Now.ToString("yyyyMM"), FileAttribute.Directory) = "" Then
            MkDir(Application.StartupPath & "\Log\" & Date.Now.ToString("yyyyMM"))
        End If
        If Dir(Application.StartupPath & "\temp", FileAttribute.Directory) = "" Then
            MkDir(Application.StartupPath & "\temp")
        End If
        If Dir(Application.StartupPath & "\tmp", FileAttribute.Directory) = "" Then
            MkDir(Application.StartupPath & "\tmp")
        End If
    End Sub

    ''' <summary>
    ''' Returns the lowest business number among doctors active on Ymd, using the same active rule
    ''' as DocInfoSeek. DISTINCT with ascending order makes row 0 the smallest.
    ''' </summary>
    Public Function DoctorSaupSeek(ByVal Ymd As String)
        Dim query As String = ""
        Dim DT As DataTable = Nothing
        Try
            query = " SELECT DISTINCT doctor_saup FROM doctor "
            query = query & " WHERE (( doctor_jungji = '' AND doctor_ymd <= '" & SqlStr(Ymd) & "' ) "
            query = query & " OR ( doctor_jungji <> '' AND doctor_ymd <= '" & SqlStr(Ymd) & "' AND doctor_jungji >= '" & SqlStr(Ymd) & "' )) "
            query = query & " ORDER BY doctor_saup ASC "
            DT = My_SELECT(myCon, query, WSREC.DBDir)
        Catch ex As Exception
            ErrLog2(query, True)
        End Try
        If DT Is Nothing OrElse DT.Rows.Count = 0 Then
            ' "01" is the result both when no doctor is active and when the query fails.
            DoctorSaupSeek = "01"
        Else
            DoctorSaupSeek = Trim(DT.Rows(0)("doctor_saup") & "")
        End If
        DT = Nothing
    End Function

    ''' <summary>
    ''' Builds the connection string from the Server section of eSetup.ini in the program folder
    ''' (Address, User, Password), with port 3108 and database certification, and opens it. On
    ''' failure it shows a message box. The connection object is still handed to svCon in Finally,
    ''' and the result is "Y" in every case.
    ''' </summary>
    Public Function ServerConnectMariaDB(ByRef svCon As MySqlConnection, Optional dbIP As String = "", Optional dbPort As String = "3306", Optional dbName As String = "") As String
        Dim con = New MySqlConnection
        Dim server As String
        Try
            server = "SERVER=" & IniFile_Read(Application.StartupPath & "\eSetup.ini", "Server", "Address") & ";"
            server = server & "PORT=3108;"
            server = server & "UID=" & IniFile_Read(Application.StartupPath & "\eSetup.ini", "Server", "User") & ";"
            server = server & "PWD=" & IniFile_Read(Application.StartupPath & "\eSetup.ini", "Server", "Password") & ";"
            server = server & "DATABASE=certification;"
            ' Lets statements use MySQL @variables without MySql.Data treating each @name as a
            ' missing command parameter.
            server = server & "ALLOW USER VARIABLES=TRUE;"
            con.ConnectionString = server

            con.Open()

        Catch ex As Exception
            Msg("서버데이터베이스와 연결하지 못했습니다." & vbCrLf & "환경설정(Sever Setup 83~86번)이나 인터넷(네트워크)을 확인하세요.!!", MessageBoxButtons.OK, 1, "")
        Finally
            ' Runs whether Open succeeded or not, so callers may get a connection that is not
            ' open.
            svCon = con
            con = Nothing
            ServerConnectMariaDB = "Y"
        End Try
    End Function

    ''' <summary>
    ''' Maps a table name to the name of the database holding it. The name is matched by a
    ''' case-insensitive prefix and a numeric part after it. Checks go from 7-character prefixes
    ''' down to 1, and the first match returns. The result is "" when nothing matches. Mid past the
    ''' end yields "", which IsNumeric rejects.
    ''' </summary>
    Friend Function ReturnDataDir(ByVal dbName As String, ByVal tblName As String) As String
        Dim rtn As String = ""
        ' Example: "durmedi2024" has prefix DURMEDI and "2024" at positions 8 to 11, giving "dur".
        Select Case UCase(Mid(tblName, 1, 7))
            Case "DURMEDI"
                If IsNumeric(Mid(tblName, 8, 4)) Then  'durmedi + 0000
                    rtn = "dur"
                End If
            Case "EMRCERT"
                If IsNumeric(Mid(tblName, 8, 4)) Then
                    rtn = "emrcert"
                End If
            Case "EMRSIGN"
                If IsNumeric(Mid(tblName, 8, 4)) Then
                    rtn = "emrsign"
                End If
            Case "PHAMSUB"
                If IsNumeric(Mid(tblName, 8, 4)) Then
                    rtn = "pham"
                End If
        End Select
        If rtn <> "" Then
            Return rtn
        End If


        ' Example: "EMRF20240100" has "20240100" from position 5 (Mid takes only what exists),
        ' giving "emrform".
        Select Case UCase(Mid(tblName, 1, 4))
            Case "EMRF"
                If IsNumeric(Mid(tblName, 5, 10)) Then      'formYYYYMM00
                    rtn = "emrform"
                End If
        End Select
        If rtn <> "" Then
            Return rtn
        End If

        ' Three-letter prefixes are tested before the two-letter group, so "CJR202401" resolves
        ' here and never reaches the CJ case.
        Select Case UCase(Mid(tblName, 1, 3))
            Case "HCH"
                If IsNumeric(Mid(tblName, 4, 6)) Then   'HCHYYYYMM / HCHYYMMDD
                    rtn = "hsupport"
                End If
            Case "HCJ",
                 "HKJ",
                 "HCP"
                If IsNumeric(Mid(tblName, 4, 4)) Then   'HCJYYYY
                    rtn = "hjego"
                End If
            Case "CJR",
                 "CJN",
                 "CJS",
                 "CJC",
                 "CKB",
                 "CJY"
                If IsNumeric(Mid(tblName, 4, 6)) Then
                    ' A database name starting with HAN, in any case, picks the h-prefixed
                    ' database; for example "CJR202401" gives "hchung" there and "chung"
                    ' otherwise.
                    If UCase(Mid(dbName, 1, 3)) = "HAN" Then
                        rtn = "hchung"
                    Else
                        rtn = "chung"
                    End If
                End If
        End Select
        If rtn <> "" Then
            Return rtn
        End If

        ' Example: "JR202401" has "202401" at positions 3 to 8, giving "jinryo", or "hjinryo" for
        ' a HAN database.
        Select Case UCase(Mid(tblName, 1, 2))
            Case "CH",
                 "LA",
                 "LS",
                 "LV"
                If IsNumeric(Mid(tblName, 3, 6)) Then 'YYYYMM / YYMMDD
                    rtn = "support"
                End If
            Case "CJ",
                 "KJ",
                 "CP"
                If IsNumeric(Mid(tblName, 3, 4)) Then    'CJYYYY
                    rtn = "jego"
                End If
            Case "JR",
                "JN",
                "JS",
                "JC",
                "KB",
                "JY",
                "SY",
                "JI"
                If IsNumeric(Mid(tblName, 3, 6)) Then
                    If UCase(Mid(dbName, 1, 3)) = "HAN" Then
                        rtn = "hjinryo"
                    Else
                        rtn = "jinryo"
                    End If
                End If
            Case "SN",
                "ST",
                "SL"
                ' Accepts digits either right after the prefix or from position 6. Or evaluates
                ' both sides.
                If IsNumeric(Mid(tblName, 3, 4)) Or IsNumeric(Mid(tblName, 6, 4)) Then  'SNYYYY, SLYYYY, STYYYYMM
                    rtn = "sunap"
                End If
            Case "GI",
                "GE",
                "GC",
                "GT",
                "GS",
                "GN",
                "GY"
                ' Everything from position 6 to the end must be numeric.
                If IsNumeric(Mid(tblName, 6)) Then
                    rtn = "gumsaek"
                End If
        End Select

        If rtn <> "" Then
            Return rtn
        End If

        ' Example: "D20240101" gives "history" and "HD20240101" gives "hhistory". The two tests
        ' cannot both match because the first letters differ.
        If UCase(Mid(tblName, 1, 1)) = "D" And IsNumeric(Mid(tblName, 2, 8)) Then
            rtn = "history"
        End If
        If UCase(Mid(tblName, 1, 2)) = "HD" And IsNumeric(Mid(tblName, 3, 8)) Then
            rtn = "hhistory"
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' Joins the arguments with ", ", skipping Nothing and "". Example: ("A", "", Nothing, "B")
    ''' gives "A, B"; whitespace-only values are kept, and no usable values give "".
    ''' </summary>
    Friend Function ConcatenateValues(ParamArray values As String()) As String
        Dim validValues As New List(Of String)()

        For Each value As String In values
            If Not String.IsNullOrEmpty(value) Then
                validValues.Add(value)
            End If
        Next

        Return String.Join(", ", validValues)
    End Function

    ''' <summary>
    ''' Splits an 8-character yyyyMMdd string into year, month and day. Any other length returns
    ''' False and leaves the outputs unchanged. The characters are not checked for digits.
    ''' </summary>
    Friend Function SplitString(ByVal dtStr As String, ByRef yy As String, ByRef MM As String, ByRef dd As String) As Boolean
        If dtStr.Length <> 8 Then
            Return False
        End If

        yy = dtStr.Substring(0, 4)
        MM = dtStr.Substring(4, 2)
        dd = dtStr.Substring(6, 2)

        Return True
    End Function

    Friend Function ExistOp(chart As String, ymd As String) As Boolean
        Dim query = " 
SELECT op_auto FROM operation
WHERE op_chart = @Chart
AND op_symd = @Ymd
"
        ' The anonymous object supplies the values for @Chart and @Ymd. The result is True only
        ' when a row exists and its Auto is above 0.
        Dim op = DpQueryFirst(Of Operation)(myCon, query, New With {chart, ymd}, "cs2002")
        If Not IsNothing(op) Then
            Return op.Auto > 0
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the operation record op, binding each @ name in the statement to a value taken from
    ''' op by DpExecute.
    ''' </summary>
    Friend Sub SaveOp(op As Operation)
        ' MySQL REPLACE deletes any row with the same primary or unique key before inserting, so
        ' saving an existing operation replaces it whole rather than updating single columns.
        Dim query As String = "
REPLACE INTO operation (
op_saup, op_chart, op_yuhyung, op_jinchal,
op_suname, op_bohoja, op_weibgu, op_sex, op_age, op_birthday, 
op_ibymd, op_bscode, op_gubun, op_gubun2, op_y_symd, op_y_stime, 
op_y_eymd, op_y_etime, op_y_hour, op_y_min, op_symd, op_stime, 
op_eymd, op_etime, op_doctor, op_doctorname, op_nurse, op_nursename, 
op_room, op_roomname, op_jindanmyung, op_susulmyung, op_susulposition, 
op_susulpositionname, op_memo, op_dc, op_dcsayu, op_inuser, op_indate, 
op_insign, op_upuser, op_update, op_upsign, op_dcuser, op_dcdate, 
op_dcsign, op_m_symd, op_m_stime, op_m_eymd, op_m_etime, op_m_gubun, 
op_m_doctor, op_m_doctorname, op_m_nurse, op_m_nursename, op_m_anesth, 
op_m_anesthname, op_m_memo, op_h_symd, op_h_stime, op_h_eymd, op_h_etime, 
op_h_doctor, op_h_doctorname, op_h_nurse, op_h_nursename, op_asst1, 
op_asst2, op_scrubnurse, op_circnurse, op_drains, op_spongecount, op_biopsy, 
op_conv
) VALUES (
@Saup, @Chart, @Yuhyung, @Jinchal, 
@Suname, @Bohoja, @Weibgu, @Sex, @Age, @Birthday, 
@Ibymd, @Bscode, @Gubun, @Gubun2, @YSymd, @YStime, 
@YEymd, @YEtime, @YHour, @YMin, @Symd, @Stime, 
@Eymd, @Etime, @Doctor, @DoctorName, @Nurse, @NurseName, 
@Room, @RoomName, @JindanMyung, @SusulMyung, @SusulPosition, 
@SusulPositionName, @Memo, @Dc, @DcSayu, @InUser, @InDate, 
@InSign, @UpUser, @Update, @UpSign, @DcUser, @DcDate, 
@DcSign, @MSymd, @MStime, @MEymd, @MEtime, @MGubun, 
@MDoctor, @MDoctorName, @MNurse, @MNurseName, @MAnesth, 
@MAnesthName, @MMemo, @HSymd, @HStime, @HEymd, @HEtime, 
@HDoctor, @HDoctorName, @HNurse, @HNurseName, @Asst1, 
@Asst2, @ScrubNurse, @CircNurse, @Drains, @SpongeCount, @Biopsy, @Conv)"
        DpExecute(myCon, query, op, "cs2002")
    End Sub

End Module
