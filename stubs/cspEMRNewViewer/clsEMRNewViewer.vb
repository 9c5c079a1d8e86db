' Stand-in for the maker's cspEMRNewViewer.dll (not served): elreNor creates clsEMRNewViewer by
' name through DllReflection and calls axSpreadConvert late-bound to turn a saved sheet file into a
' SheetView it can show and save again.

Imports FarPoint.Win.Spread

Namespace cspEMRNewViewer

    Public Class clsEMRNewViewer

        ''' <summary>
        ''' Opens the sheet file at filePath in a spread and returns the sheet it holds (the first
        ''' one).
        ''' </summary>
        Public Function axSpreadConvert(filePath As String) As SheetView
            Dim spread As New FpSpread()
            spread.OpenSpreadFile(filePath, 0)
            Return spread.Sheets(0)
        End Function

    End Class

End Namespace
