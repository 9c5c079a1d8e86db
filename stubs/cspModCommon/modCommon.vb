' Stand-in for the maker's cspModCommon library (not served): the common module of the clinic
' programs, written from its callers in elreNor. It opens the local clinic database from
' eSetup.ini, runs SQL on MariaDB through MySql.Data and Dapper, creates tables from the Schema
' folder, reads and writes ini files and logs, encrypts resident numbers with MariaDB's
' AES_ENCRYPT, and compresses blobs with GZip.
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Dapper
Imports MySql.Data.MySqlClient

Namespace cspModCommon

    ''' <summary>
    ''' The clinic's settings that the programs read once at start (WSREC): database name and kind,
    ''' the capture folder from eSetup.ini [Database], and setup values (su_kwamok '00') by number.
    ''' </summary>
    Public Class SetupRecord
        Public DBDir As String = ""
        Public DBEtc As String = ""
        Public CapDir As String = ""
        Public Setup59 As String = ""
        Public Setup137 As String = ""
        Public Setup153 As String = ""
        Public Setup205 As String = ""
        Public Setup237 As String = ""
        Public Setup244 As String = ""
    End Class

    Public Module modCommon

        ''' <summary>The connection to the local clinic database, opened by DbConLoad.</summary>
        Public myCon As MySqlConnection

        ''' <summary>The settings loaded by DbConLoad.</summary>
        Public WSREC As New SetupRecord

        ''' <summary>The program's base folder.</summary>
        Public BasePath As String = ""

        ' Key of the resident-number encryption, [Database] CryptKey; read on first use.
        Private mCryptKey As String

#Region "Connection and settings"

        ''' <summary>
        ''' Opens myCon on the local clinic database named in eSetup.ini [Database] (Server, Port,
        ''' User, Password, Name) and loads WSREC: DBDir = Name, DBEtc = Kind, CapDir = CapDir, and
        ''' Setup59/137/153/205/237/244 = su_value of the setup rows su_kwamok '00', su_no '059',
        ''' '137', ... ("" when the row or the table is missing). When the database cannot be
        ''' opened the error is logged, and shown as a message when showError is True.
        ''' </summary>
        Public Sub DbConLoad(showError As Boolean)
            Dim ini As String = Path.Combine(Application.StartupPath, "eSetup.ini")

            WSREC = New SetupRecord With {
                .DBDir = IniFile_Read(ini, "Database", "Name"),
                .DBEtc = IniFile_Read(ini, "Database", "Kind"),
                .CapDir = IniFile_Read(ini, "Database", "CapDir")
            }
            mCryptKey = IniFile_Read(ini, "Database", "CryptKey")

            Dim csb As New MySqlConnectionStringBuilder With {
                .Server = IniFile_Read(ini, "Database", "Server"),
                .UserID = IniFile_Read(ini, "Database", "User"),
                .Password = IniFile_Read(ini, "Database", "Password"),
                .Database = WSREC.DBDir,
                .CharacterSet = "utf8mb4",
                .AllowUserVariables = True,
                .ConvertZeroDateTime = True,
                .SslMode = MySqlSslMode.None
            }
            Dim port As String = IniFile_Read(ini, "Database", "Port")
            If port <> "" Then csb.Port = CUInt(port)

            Try
                If myCon IsNot Nothing Then myCon.Dispose()
                myCon = New MySqlConnection(csb.ConnectionString)
                myCon.Open()
            Catch ex As Exception
                ErrLog2("DbConLoad: " & ex.Message, True)
                If showError Then
                    Msg("데이터베이스와 연결하지 못했습니다." & vbCrLf & ex.Message, MessageBoxButtons.OK, 1, "")
                End If
                Exit Sub
            End Try

            WSREC.Setup59 = SetupValue("059")
            WSREC.Setup137 = SetupValue("137")
            WSREC.Setup153 = SetupValue("153")
            WSREC.Setup205 = SetupValue("205")
            WSREC.Setup237 = SetupValue("237")
            WSREC.Setup244 = SetupValue("244")
        End Sub

        Private Function SetupValue(no As String) As String
            Return If(ServerSetupRead("00", no), "")
        End Function

        ''' <summary>
        ''' The value of setup row (su_kwamok, su_no) in the local clinic database, trimmed; Nothing
        ''' when there is no such row (or no setup table, which is logged).
        ''' </summary>
        Public Function ServerSetupRead(kwamok As String, no As String) As String
            Dim sql As String = "SELECT su_value FROM setup WHERE su_kwamok = @p0 AND su_no = @p1"
            Try
                Dim dt As DataTable = Rows(myCon, sql, WSREC.DBDir, kwamok, no)
                If dt.Rows.Count = 0 Then Return Nothing
                Return Trim(dt.Rows(0)("su_value") & "")
            Catch ex As Exception
                ErrLog2("ServerSetupRead: " & ex.Message & vbCrLf & sql, True)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The clinic's business codes: the distinct su_kwamok of the setup rows other than the
        ''' common '00', in order. An empty list when there are none (or no setup table, which is
        ''' logged). The flag the caller passes has no effect here.
        ''' </summary>
        Public Function GetSaups(flag As Boolean) As List(Of String)
            Dim saups As New List(Of String)
            Dim sql As String = "SELECT DISTINCT su_kwamok FROM setup WHERE su_kwamok <> '00' ORDER BY su_kwamok"
            Try
                For Each row As DataRow In My_SELECT(myCon, sql, WSREC.DBDir).Rows
                    saups.Add(Trim(row("su_kwamok") & ""))
                Next
            Catch ex As Exception
                ErrLog2("GetSaups: " & ex.Message, True)
            End Try
            Return saups
        End Function

        ''' <summary>
        ''' The name of a code from the clinic's code table codemyung (cm_code, cm_myung); the
        ''' callers build the code as "16" + subject or "42" + use. "" when the code is unknown (or
        ''' the table is missing, which is logged).
        ''' </summary>
        Public Function ktMyungSeek(code As String) As String
            Dim sql As String = "SELECT cm_myung FROM codemyung WHERE cm_code = @p0"
            Try
                Dim dt As DataTable = Rows(myCon, sql, WSREC.DBDir, code & "")
                If dt.Rows.Count = 0 Then Return ""
                Return Trim(dt.Rows(0)("cm_myung") & "")
            Catch ex As Exception
                ErrLog2("ktMyungSeek: " & ex.Message, True)
                Return ""
            End Try
        End Function

#End Region

#Region "SQL"

        ' Opens the connection when it is closed and makes db its current database.
        Private Sub UseDatabase(con As MySqlConnection, db As String)
            If con.State <> ConnectionState.Open Then con.Open()
            If Not String.IsNullOrEmpty(db) AndAlso con.Database <> db Then con.ChangeDatabase(db)
        End Sub

        ''' <summary>Runs a query on con in database db and returns its rows. Throws on SQL errors.</summary>
        Public Function My_SELECT(con As MySqlConnection, sql As String, db As String) As DataTable
            UseDatabase(con, db)
            Dim dt As New DataTable
            Using da As New MySqlDataAdapter(New MySqlCommand(sql, con))
                da.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Runs one or more statements on con in database db and returns the rows they matched.
        ''' Throws on SQL errors.
        ''' </summary>
        Public Function My_EXECUTE(con As MySqlConnection, sql As String, db As String) As Integer
            UseDatabase(con, db)
            Using cmd As New MySqlCommand(sql, con)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>As My_SELECT, with values(i) bound to @p{i}.</summary>
        Friend Function Rows(con As MySqlConnection, sql As String, db As String, ParamArray values As Object()) As DataTable
            UseDatabase(con, db)
            Dim cmd As New MySqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dt As New DataTable
            Using da As New MySqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>Runs a query on con in database db and returns the open reader over its rows.</summary>
        Public Function MyReader(con As MySqlConnection, sql As String, db As String) As MySqlDataReader
            UseDatabase(con, db)
            Return New MySqlCommand(sql, con).ExecuteReader()
        End Function

        ''' <summary>
        ''' Runs a query with Dapper and maps each row onto a T. param holds the @name values (an
        ''' object whose properties are named like them), or Nothing.
        ''' </summary>
        Public Function DpQuery(Of T)(con As MySqlConnection, sql As String, param As Object, db As String) As List(Of T)
            UseDatabase(con, db)
            Return con.Query(Of T)(sql, param).ToList()
        End Function

        ''' <summary>As DpQuery, the first row only; Nothing (the default of T) when there is no row.</summary>
        Public Function DpQueryFirst(Of T)(con As MySqlConnection, sql As String, param As Object, db As String) As T
            UseDatabase(con, db)
            Return con.QueryFirstOrDefault(Of T)(sql, param)
        End Function

        ''' <summary>Runs statements with Dapper, the @name values taken from param; returns the rows matched.</summary>
        Public Function DpExecute(con As MySqlConnection, sql As String, param As Object, db As String) As Integer
            UseDatabase(con, db)
            Return con.Execute(sql, param)
        End Function

        ''' <summary>
        ''' Runs a statement whose placeholders ?1 and ?2 stand for two blobs, binding them to
        ''' bytes1 and bytes2 (Nothing writes NULL). Throws on SQL errors.
        ''' </summary>
        Public Sub byteToBlobField(con As MySqlConnection, sql As String, db As String, bytes1 As Byte(), bytes2 As Byte())
            UseDatabase(con, db)
            ' MySql.Data reads parameter names as identifiers, so ?1 and ?2 become @blob1 and @blob2.
            sql = sql.Replace("?1", "@blob1").Replace("?2", "@blob2")
            Using cmd As New MySqlCommand(sql, con)
                cmd.Parameters.Add("@blob1", MySqlDbType.LongBlob).Value = If(bytes1 Is Nothing, DBNull.Value, CObj(bytes1))
                cmd.Parameters.Add("@blob2", MySqlDbType.LongBlob).Value = If(bytes2 Is Nothing, DBNull.Value, CObj(bytes2))
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' True when table exists in database db (information_schema.TABLES). dataDir and the flag
        ''' are not used: the tables of a MariaDB database are not kept in folders of their own.
        ''' </summary>
        Public Function TableExist(con As MySqlConnection, dataDir As String, db As String, table As String, flag As Boolean) As Boolean
            Dim sql As String = "SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = @p0 AND TABLE_NAME = @p1"
            Return CLng(Rows(con, sql, db, db, table).Rows(0)(0)) > 0
        End Function

        ''' <summary>True when table exists in database db of the local clinic server.</summary>
        Public Function TableExists(db As String, table As String) As Boolean
            Return TableExist(myCon, "", db, table, False)
        End Function

        ''' <summary>
        ''' Creates table name (in lower case) in database db from its DDL in the Schema folder
        ''' beside the program: Schema\name.sql, or else Schema\name-without-trailing-digits.sql,
        ''' whose token @table stands for the table. When the table already exists, the columns
        ''' that the DDL has and the table lacks are added to it. dataDir is not used.
        ''' Throws when no schema file is found or the SQL fails.
        ''' </summary>
        Public Sub TableCreate(con As MySqlConnection, dataDir As String, db As String, name As String)
            Dim table As String = name.ToLowerInvariant()
            Dim folder As String = Path.Combine(Application.StartupPath, "Schema")
            Dim file As String = Path.Combine(folder, table & ".sql")
            If Not IO.File.Exists(file) Then file = Path.Combine(folder, table.TrimEnd("0123456789".ToCharArray()) & ".sql")
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException("No schema for table " & name, file)
            Dim ddl As String = IO.File.ReadAllText(file)

            If Not TableExist(con, dataDir, db, table, False) Then
                My_EXECUTE(con, ddl.Replace("@table", QName(db, table)), db)
                Exit Sub
            End If

            ' The table exists: build the schema under a scratch name and add what is missing.
            Dim scratch As String = "tc_" & table
            My_EXECUTE(con, "DROP TABLE IF EXISTS " & QName(db, scratch), db)
            My_EXECUTE(con, ddl.Replace("@table", QName(db, scratch)), db)
            Try
                Dim sql As String = "SELECT COLUMN_NAME, COLUMN_TYPE, IS_NULLABLE, COLUMN_DEFAULT, TABLE_NAME " &
                                    "FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = @p0 AND TABLE_NAME IN (@p1, @p2) " &
                                    "ORDER BY ORDINAL_POSITION"
                Dim cols As DataTable = Rows(con, sql, db, db, table, scratch)
                Dim have As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                For Each c As DataRow In cols.Rows
                    If CStr(c("TABLE_NAME")) = table Then have.Add(CStr(c("COLUMN_NAME")))
                Next

                Dim previous As String = Nothing
                For Each c As DataRow In cols.Rows
                    If CStr(c("TABLE_NAME")) <> scratch Then Continue For
                    Dim column As String = CStr(c("COLUMN_NAME"))
                    If Not have.Contains(column) Then
                        ' MariaDB shows COLUMN_DEFAULT as an SQL expression ('' or NULL or 0), so it
                        ' goes into the DEFAULT clause as it is.
                        Dim alter As String = "ALTER TABLE " & QName(db, table) & " ADD COLUMN `" & column & "` " & CStr(c("COLUMN_TYPE")) &
                                              If(CStr(c("IS_NULLABLE")) = "NO", " NOT NULL", " NULL")
                        If Not IsDBNull(c("COLUMN_DEFAULT")) Then alter &= " DEFAULT " & CStr(c("COLUMN_DEFAULT"))
                        alter &= If(previous Is Nothing, " FIRST", " AFTER `" & previous & "`")
                        My_EXECUTE(con, alter, db)
                    End If
                    previous = column
                Next
            Finally
                My_EXECUTE(con, "DROP TABLE IF EXISTS " & QName(db, scratch), db)
            End Try
        End Sub

        Private Function QName(db As String, table As String) As String
            Return "`" & db & "`.`" & table & "`"
        End Function

        ''' <summary>
        ''' The update list "`col` = VALUES(`col`), ..." over the columns of table in database db,
        ''' for INSERT ... ON DUPLICATE KEY UPDATE. AUTO_INCREMENT columns are left out, so that an
        ''' updated row keeps its number.
        ''' </summary>
        Public Function DuplicateStringSeek(con As MySqlConnection, db As String, table As String) As String
            Dim sql As String = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = @p0 AND TABLE_NAME = @p1 " &
                                "AND EXTRA NOT LIKE '%auto_increment%' ORDER BY ORDINAL_POSITION"
            Dim parts As New List(Of String)
            For Each row As DataRow In Rows(con, sql, db, db, table).Rows
                Dim column As String = CStr(row("COLUMN_NAME"))
                parts.Add("`" & column & "` = VALUES(`" & column & "`)")
            Next
            Return String.Join(", ", parts)
        End Function

#End Region

#Region "Text and values"

        ''' <summary>value escaped for a quoted SQL literal; Nothing gives "".</summary>
        Public Function SqlString(value As String) As String
            Return MySqlHelper.EscapeString(value & "")
        End Function

        ''' <summary>
        ''' value escaped for a quoted SQL literal, cut to its first length characters when length
        ''' is above 0 (0 keeps the whole text).
        ''' </summary>
        Public Function GetStr(value As String, length As Integer) As String
            value = value & ""
            If length > 0 AndAlso value.Length > length Then value = value.Substring(0, length)
            Return SqlString(value)
        End Function

        ''' <summary>
        ''' A number formatted with a mask: sFormat("403", "0000000000") gives "0000000403". A
        ''' value that is not a number is returned as it is.
        ''' </summary>
        Public Function sFormat(value As String, mask As String) As String
            If IsNumeric(value) Then Return Format(CDec(value), mask)
            Return value & ""
        End Function

        ''' <summary>
        ''' Age in full years on the date ymd (yyyyMMdd) of the holder of resident number jumin
        ''' (13 digits, a hyphen allowed): the 7th digit gives the century (1, 2, 5, 6: 1900s; 3, 4,
        ''' 7, 8: 2000s; 9, 0: 1800s), the first six the birth date. "" when either is not usable.
        ''' </summary>
        Public Function NaiGaesan(ymd As String, jumin As String) As String
            Dim no As String = Trim(jumin & "").Replace("-", "")
            ymd = Trim(ymd & "")
            If no.Length < 7 OrElse Not IsNumeric(no.Substring(0, 7)) Then Return ""
            If ymd.Length < 8 OrElse Not IsNumeric(ymd.Substring(0, 8)) Then Return ""

            Dim century As Integer
            Select Case no(6)
                Case "1"c, "2"c, "5"c, "6"c : century = 1900
                Case "3"c, "4"c, "7"c, "8"c : century = 2000
                Case Else : century = 1800
            End Select
            Dim age As Integer = CInt(ymd.Substring(0, 4)) - (century + CInt(no.Substring(0, 2)))
            If String.CompareOrdinal(ymd.Substring(4, 4), no.Substring(2, 4)) < 0 Then age -= 1
            Return age.ToString()
        End Function

#End Region

#Region "Resident numbers"

        Private Function CryptKey() As String
            If mCryptKey Is Nothing Then
                mCryptKey = IniFile_Read(Path.Combine(Application.StartupPath, "eSetup.ini"), "Database", "CryptKey")
            End If
            Return mCryptKey
        End Function

        ''' <summary>
        ''' The SQL expression that stores value encrypted: HEX(AES_ENCRYPT('value', key)) with the
        ''' key of eSetup.ini [Database] CryptKey. Goes into the SQL unquoted.
        ''' </summary>
        Public Function Encryptsql(value As String) As String
            Return "HEX(AES_ENCRYPT('" & SqlString(value) & "', '" & SqlString(CryptKey()) & "'))"
        End Function

        ''' <summary>
        ''' The select-list item that reads a column written by Encryptsql back as plain text under
        ''' the name alias (NULL when the column does not hold such a value).
        ''' </summary>
        Public Function Decryptsql(column As String, [alias] As String) As String
            Return "CAST(AES_DECRYPT(UNHEX(" & column & "), '" & SqlString(CryptKey()) & "') AS CHAR) AS " & [alias]
        End Function

        ''' <summary>
        ''' A resident number as read through Decryptsql. The database has already decrypted it,
        ''' so the value is returned as it is (Nothing gives ""); key is not needed for that.
        ''' </summary>
        Public Function DecryptValue(value As String, Optional key As String = "") As String
            Return value & ""
        End Function

#End Region

#Region "Files and blobs"

        ''' <summary>bytes compressed with GZip; Nothing gives Nothing.</summary>
        Public Function CompressByte(bytes As Byte()) As Byte()
            If bytes Is Nothing Then Return Nothing
            Using ms As New MemoryStream()
                Using gz As New GZipStream(ms, CompressionMode.Compress)
                    gz.Write(bytes, 0, bytes.Length)
                End Using
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>The content of the file at filePath compressed with GZip.</summary>
        Public Function CompressByte(filePath As String) As Byte()
            Return CompressByte(File.ReadAllBytes(filePath))
        End Function

        ''' <summary>
        ''' The SQL literal of a byte array, X'0A1B..', to be put into SQL unquoted; Nothing gives
        ''' NULL.
        ''' </summary>
        Public Function Blob_To_Str(bytes As Byte()) As String
            If bytes Is Nothing Then Return "NULL"
            Dim sb As New StringBuilder(bytes.Length * 2 + 3)
            sb.Append("X'")
            For Each b As Byte In bytes
                sb.Append(b.ToString("X2"))
            Next
            sb.Append("'")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The value of key in [section] of an ini file, trimmed; "" when the file, the section or
        ''' the key is missing. Section and key names ignore case.
        ''' </summary>
        Public Function IniFile_Read(file As String, section As String, key As String) As String
            If Not IO.File.Exists(file) Then Return ""
            Dim inSection As Boolean = False
            For Each line As String In IO.File.ReadAllLines(file)
                Dim t As String = line.Trim()
                If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                    inSection = String.Equals(t.Substring(1, t.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso t.Contains("=") Then
                    Dim eq As Integer = t.IndexOf("="c)
                    If String.Equals(t.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                        Return t.Substring(eq + 1).Trim()
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Sets key=value in [section] of an ini file: replaces the key's line, or adds it at the
        ''' end of the section, or adds the section at the end of the file; creates the file when
        ''' it is missing. Every other line stays as it was.
        ''' </summary>
        Public Sub IniFile_Write(file As String, section As String, key As String, value As String)
            Dim lines As New List(Of String)
            If IO.File.Exists(file) Then lines.AddRange(IO.File.ReadAllLines(file))

            Dim inSection As Boolean = False
            Dim lastInSection As Integer = -1   ' last non-blank line of the section, or its header
            For i As Integer = 0 To lines.Count - 1
                Dim t As String = lines(i).Trim()
                If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                    If inSection Then Exit For
                    inSection = String.Equals(t.Substring(1, t.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                    If inSection Then lastInSection = i
                ElseIf inSection Then
                    If t.Contains("=") AndAlso
                       String.Equals(t.Substring(0, t.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                        lines(i) = key & "=" & value
                        IO.File.WriteAllLines(file, lines)
                        Exit Sub
                    End If
                    If t <> "" Then lastInSection = i
                End If
            Next

            If lastInSection >= 0 Then
                lines.Insert(lastInSection + 1, key & "=" & value)
            Else
                If lines.Count > 0 AndAlso lines(lines.Count - 1).Trim() <> "" Then lines.Add("")
                lines.Add("[" & section & "]")
                lines.Add(key & "=" & value)
            End If
            IO.File.WriteAllLines(file, lines)
        End Sub

        ''' <summary>
        ''' Appends "time  where  text" to Log\yyyyMM\name.log under the program's folder. Never
        ''' throws. The flag (True for errors, False for traces) does not change what is written.
        ''' </summary>
        Public Sub ErrLog(name As String, where As String, text As String, flag As Boolean)
            WriteLog(name, where & vbTab & text)
        End Sub

        ''' <summary>
        ''' Appends "time  text" to the day's log Log\yyyyMM\yyyyMMdd.log under the program's
        ''' folder. Never throws. The flag does not change what is written.
        ''' </summary>
        Public Sub ErrLog2(text As String, flag As Boolean)
            WriteLog(Date.Now.ToString("yyyyMMdd"), text)
        End Sub

        Private Sub WriteLog(name As String, text As String)
            Try
                Dim folder As String = Path.Combine(Application.StartupPath, "Log", Date.Now.ToString("yyyyMM"))
                Directory.CreateDirectory(folder)
                IO.File.AppendAllText(Path.Combine(folder, name & ".log"),
                                      Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & text & vbCrLf)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Shows a message box and returns the button pressed. icon 1 is the information icon, any
        ''' other number none.
        ''' </summary>
        Public Function Msg(text As String, buttons As MessageBoxButtons, icon As Integer, caption As String) As DialogResult
            Dim boxIcon As MessageBoxIcon = If(icon = 1, MessageBoxIcon.Information, MessageBoxIcon.None)
            Return MessageBox.Show(text, caption, buttons, boxIcon)
        End Function

        ''' <summary>
        ''' A new instance of the class named className from the assembly fileName in the program's
        ''' folder; Nothing when the file or the class is not there.
        ''' </summary>
        Public Function DllReflection(fileName As String, className As String) As Object
            Dim file As String = Path.Combine(Application.StartupPath, fileName)
            If Not IO.File.Exists(file) Then Return Nothing
            Dim type As Type = Assembly.LoadFrom(file).GetTypes().FirstOrDefault(Function(t) t.Name = className)
            If type Is Nothing Then Return Nothing
            Return Activator.CreateInstance(type)
        End Function

#End Region

    End Module

End Namespace
