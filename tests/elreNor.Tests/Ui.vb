Imports System.Reflection
Imports System.Threading

' Runs the program's form on one UI thread with its own message loop, as the program does, and
' answers each message box the program shows, as a user would.
Public Module Ui
    Private host As Control

    Private Sub EnsureThread()
        If host IsNot Nothing Then Return
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                Dim c As New Control()
                                c.CreateControl()
                                host = c
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>Runs action on the UI thread; each message box shown meanwhile is answered with answer, and each other
    ''' dialog is handed to dialog (on the UI thread). Returns the boxes' texts.</summary>
    Public Function Run(action As Action, Optional answer As DialogResult = DialogResult.Yes, Optional dialog As Action(Of Form) = Nothing) As List(Of String)
        EnsureThread()
        Dim texts As New List(Of String)
        Dim failure As Exception = Nothing
        Dim done = host.BeginInvoke(New Action(Sub()
                                                    Try
                                                        action()
                                                    Catch ex As Exception
                                                        failure = ex
                                                    End Try
                                                End Sub))
        Dim answered As New HashSet(Of Form)
        Dim deadline = Date.Now.AddMinutes(5)
        While Not done.IsCompleted
            If Date.Now > deadline Then Throw New TimeoutException("UI action did not finish")
            Dim forms As List(Of Form)
            Try
                forms = Application.OpenForms.Cast(Of Form)().ToList()
            Catch ex As Exception ' the UI thread changed the list meanwhile: look again
                Continue While
            End Try
            For Each f In forms
                If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso answered.Add(f) Then
                    texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    f.BeginInvoke(New Action(Sub() f.DialogResult = answer))
                ElseIf dialog IsNot Nothing AndAlso f.Modal AndAlso f.Visible AndAlso answered.Add(f) Then
                    f.BeginInvoke(New Action(Sub() dialog(f)))
                End If
            Next
            Thread.Sleep(50)
        End While
        If failure IsNot Nothing Then Throw New Exception("UI action failed", failure)
        Return texts
    End Function

    ''' <summary>Opens frmConv as the program does and returns it.</summary>
    Public Function Open() As frmConv
        Dim frm As frmConv = Nothing
        Run(Sub()
                frm = New frmConv()
                frm.Show()
            End Sub)
        Return frm
    End Function

    ''' <summary>Hides and disposes the form without closing it (closing ends the process).</summary>
    Public Sub Dispose(frm As frmConv)
        Run(Sub()
                frm.Hide()
                frm.Dispose()
            End Sub)
    End Sub

    Public Function Find(Of T As Control)(frm As Form, name As String) As T
        Return CType(frm.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Unticks the 기본 tab's boxes that the designer ticks, so that a job runs alone.</summary>
    Public Sub Untick(frm As frmConv)
        Run(Sub()
                For Each b In {"chkTblConv", "chkBaseList", "chkCashYong", "chkSelfChart", "chkLtcConv", "chkConvJegoSetup"}
                    Find(Of CheckBox)(frm, b).Checked = False
                Next
            End Sub)
    End Sub

    ''' <summary>Ticks the named boxes on tab tabIndex, presses 변환 and returns the message boxes shown.</summary>
    Public Function Convert(frm As frmConv, tabIndex As Integer, ParamArray boxes As String()) As List(Of String)
        Return Run(Sub()
                       Dim tabs As Object = frm.Controls.Find("sTabConv", True)(0)
                       tabs.SelectedTabIndex = tabIndex
                       For Each b In boxes
                           Find(Of CheckBox)(frm, b).Checked = True
                       Next
                       Find(Of Button)(frm, "cmdConv").PerformClick()
                   End Sub)
    End Function
End Module
