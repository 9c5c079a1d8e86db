Imports System.IO
Imports MySql.Data.MySqlClient

' The test's own view of the clinic database (127.0.0.1:3306) and of the central-server stand-in
' (127.0.0.1:3108), both started by .ci/db. Each test starts from empty databases.
Public Module Db
    Public Const Local As String = "Server=127.0.0.1;Port=3306;Uid=elrenor;Pwd=elrenor;CharSet=utf8mb4;Allow User Variables=True"
    Public Const Clinic As String = Local & ";Database=cs2002"
    Public Const Emr As String = Local & ";Database=emr"
    Public Const Central As String = "Server=127.0.0.1;Port=3108;Uid=root;Pwd=<db-password>;CharSet=utf8mb4;Allow User Variables=True"
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>Empties cs2002, emr and the server's tables, and writes eSetup.ini with BasePath set.</summary>
    Public Sub Reset()
        Exec(Local, "DROP DATABASE IF EXISTS cs2002; CREATE DATABASE cs2002; DROP DATABASE IF EXISTS emr; CREATE DATABASE emr")
        For Each t In {"certification.certificateattr", "certification.certificateattrsitem", "certification.certificateform",
                       "certification.certificateformattr", "cpm.versionlist", "test.pronew"}
            Exec(Central, "DELETE FROM " & t)
        Next
        Dim ini = File.ReadAllText(Path.Combine(Folder, "eSetup.ini"))
        File.WriteAllText(Path.Combine(Folder, "eSetup.ini"), System.Text.RegularExpressions.Regex.Replace(ini, "BasePath=.*", "BasePath=" & Folder.TrimEnd("/"c)))
    End Sub

    ''' <summary>Runs sql with the values bound to ?p0, ?p1, ...</summary>
    Public Sub Exec(cs As String, sql As String, ParamArray values As Object())
        Rows(cs, sql, values)
    End Sub

    Public Function Rows(cs As String, sql As String, ParamArray values As Object()) As DataTable
        Using con As New MySqlConnection(cs)
            con.Open()
            Using cmd As New MySqlCommand(sql, con)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("?p" & i, values(i))
                Next
                Dim dt As New DataTable()
                dt.Load(cmd.ExecuteReader())
                Return dt
            End Using
        End Using
    End Function

    Public Function Scalar(sql As String, ParamArray values As Object()) As String
        Dim dt = Rows(Clinic, sql, values)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0).ToString())
    End Function

    ''' <summary>Creates table (db.name) with text columns; a column written "name TYPE" keeps its type.</summary>
    Public Sub Table(cs As String, name As String, ParamArray cols As String())
        Exec(cs, "CREATE TABLE " & name & " (" & String.Join(",", cols.Select(Function(c) If(c.Contains(" "), c, c & " VARCHAR(255) NOT NULL DEFAULT ''"))) & ")")
    End Sub

    ''' <summary>Creates clinic tables (cs2002) with the text columns that data/legacy.txt lists for each.</summary>
    Public Sub Legacy(ParamArray names As String())
        Dim lines = File.ReadAllLines(Path.Combine(Folder, "data", "legacy.txt"))
        For Each name In names
            Dim cols = lines.First(Function(l) l.StartsWith(name & ":")).Substring(name.Length + 1).Split(" "c).Where(Function(c) c <> "")
            Table(Clinic, name, cols.Select(Function(c) c & " TEXT NOT NULL DEFAULT ''").ToArray())
        Next
    End Sub

    ''' <summary>Inserts one row: pairs are column, value, column, value, ...</summary>
    Public Sub Insert(cs As String, name As String, ParamArray pairs As Object())
        Dim cols = Enumerable.Range(0, pairs.Length \ 2).Select(Function(i) CStr(pairs(2 * i))).ToList()
        Dim vals = Enumerable.Range(0, pairs.Length \ 2).Select(Function(i) pairs(2 * i + 1)).ToArray()
        Exec(cs, "INSERT INTO " & name & " (" & String.Join(",", cols) & ") VALUES (" &
             String.Join(",", Enumerable.Range(0, cols.Count).Select(Function(i) "?p" & i)) & ")", vals)
    End Sub
End Module
