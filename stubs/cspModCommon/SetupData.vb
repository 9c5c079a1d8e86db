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
            Dim sql As String = "SELECT COUNT(*) FROM setup WHERE su_kwamok = @p0 AND su_no = @p1"
            Try
                If CLng(Rows(myCon, sql, WSREC.DBDir, kwamok, no).Rows(0)(0)) > 0 Then
                    sql = "UPDATE setup SET su_value = @p2 WHERE su_kwamok = @p0 AND su_no = @p1"
                Else
                    sql = "INSERT INTO setup (su_kwamok, su_no, su_value) VALUES (@p0, @p1, @p2)"
                End If
                Rows(myCon, sql, WSREC.DBDir, kwamok, no, value)
            Catch ex As Exception
                ErrLog2("SetupData.Update: " & ex.Message & vbCrLf & sql, True)
            End Try
        End Sub

    End Class

End Namespace
