' Stand-in for the maker's cspModCommon library (not served): writing a setup value of the
' local clinic database.
Imports cspModCommon.modCommon

Namespace cspModCommon

    Public Class SetupData

        ''' <summary>
        ''' Sets su_value of setup row (su_kwamok = kwamok, su_no = no) in the local clinic
        ''' database, adding the row when there is none. A failure (e.g. no setup table) is logged.
        ''' </summary>
        Public Shared Sub Update(kwamok As String, no As String, value As String)
            Dim where As String = " WHERE su_kwamok = '" & SqlString(kwamok) & "' AND su_no = '" & SqlString(no) & "'"
            Dim sql As String = "UPDATE setup SET su_value = '" & SqlString(value) & "'" & where
            Try
                ' MySql.Data counts the rows matched, so a row that already holds value counts too.
                If My_EXECUTE(myCon, sql, WSREC.DBDir) = 0 Then
                    sql = "INSERT INTO setup (su_kwamok, su_no, su_value) VALUES ('" & SqlString(kwamok) & "', '" &
                          SqlString(no) & "', '" & SqlString(value) & "')"
                    My_EXECUTE(myCon, sql, WSREC.DBDir)
                End If
            Catch ex As Exception
                ErrLog2("SetupData.Update: " & ex.Message & vbCrLf & sql, True)
            End Try
        End Sub

    End Class

End Namespace
