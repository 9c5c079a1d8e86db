Imports System.Data.Common
Imports System.IO
Imports System.Windows.Forms
Imports cspModCommon.modCommon

''' <summary>
''' Reads one emrf{code} row set for mrfConv and hands back each sheet-file blob in compressed
''' form. Reader is the open reader over the rows; FilePath is the scratch file (temp\F{code}.ss7)
''' the sheet file is written to before it is compressed.
''' </summary>
Public Class BlobReader

    ''' <summary>The form that runs the conversion.</summary>
    Public Property Owner As Form

    ''' <summary>Scratch file the blob is written to before compression.</summary>
    Public Property FilePath As String

    ''' <summary>The reader over the rows being converted.</summary>
    Public Property Reader As DbDataReader

    ''' <summary>
    ''' Only one reader can be open on a connection, so a reader the previous instance left open
    ''' is closed before this one is used.
    ''' </summary>
    Public Sub New(previous As BlobReader)
        If previous IsNot Nothing AndAlso previous.Reader IsNot Nothing AndAlso Not previous.Reader.IsClosed Then
            previous.Reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the current row's column as a compressed sheet file: the bytes are written to
    ''' FilePath and the file is compressed with CompressByte. A NULL column gives Nothing, which
    ''' mrfConv writes back as NULL.
    ''' </summary>
    Public Function ReadBlob(column As String) As Byte()
        Dim value As Object = Reader(column)
        If IsDBNull(value) Then Return Nothing

        File.WriteAllBytes(FilePath, CType(value, Byte()))
        Return CompressByte(FilePath)
    End Function

End Class
