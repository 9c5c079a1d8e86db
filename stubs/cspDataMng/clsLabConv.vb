' Stand-in for the maker's cspDataMng.exe (not served): elreNor creates clsLabConv by name through
' DllReflection and calls LabConv late-bound. No lab data is converted here; it only shows on the
' given progress bar that the step ran.

Namespace cspDataMng

    Public Module Program
        ''' <summary>The program does nothing on its own; elreNor only loads its class.</summary>
        Public Sub Main()
        End Sub
    End Module

    Public Class clsLabConv

        ''' <summary>
        ''' Shows the lab conversion of startDate to endDate on bar (a progress bar, reached
        ''' late-bound through Text and Value). done tells that the clinic finished the change
        ''' already; the stand-in converts nothing either way.
        ''' </summary>
        Public Sub LabConv(startDate As Date, endDate As Date, bar As Object, done As Boolean)
            bar.Value = 0
            bar.Text = "신검사실 변환중... (" & startDate.ToString("yyyy-MM-dd") & " ~ " & endDate.ToString("yyyy-MM-dd") & ")"
            bar.Value = 100
            bar.Text = "신검사실 변환이 완료되었습니다."
        End Sub

    End Class

End Namespace
