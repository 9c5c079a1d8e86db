' Stand-in for the maker's cspModels library (not served): the rows of the clinic database's
' surgery tables. Operation is a row of `operation` (op_* columns), Ot a row of the legacy
' surgery-schedule table `ot` (ot_* columns). Columns map to properties by the name after the
' table prefix with the underscores removed (op_y_symd -> YSymd, ot_ymd -> Ymd); see
' cspModCommon.Bootstrapper.

Namespace cspModels.Cs2002

    ''' <summary>
    ''' One row of `operation`. Every property is named by a parameter of SaveOp; the texts start
    ''' as "" so that a REPLACE never writes NULL into a NOT NULL column.
    ''' </summary>
    Public Class Operation
        Public Property Auto As Long
        Public Property Saup As String = ""
        Public Property Chart As String = ""
        Public Property Yuhyung As String = ""
        Public Property Jinchal As String = ""
        Public Property Suname As String = ""
        Public Property Bohoja As String = ""
        Public Property Weibgu As String = ""
        Public Property Sex As String = ""
        Public Property Age As String = ""
        Public Property Birthday As String = ""
        Public Property Ibymd As String = ""
        Public Property Bscode As String = ""
        Public Property Gubun As String = ""
        Public Property Gubun2 As String = ""
        Public Property YSymd As String = ""
        Public Property YStime As String = ""
        Public Property YEymd As String = ""
        Public Property YEtime As String = ""
        Public Property YHour As String = ""
        Public Property YMin As String = ""
        Public Property Symd As String = ""
        Public Property Stime As String = ""
        Public Property Eymd As String = ""
        Public Property Etime As String = ""
        Public Property Doctor As String = ""
        Public Property DoctorName As String = ""
        Public Property Nurse As String = ""
        Public Property NurseName As String = ""
        Public Property Room As String = ""
        Public Property RoomName As String = ""
        Public Property JindanMyung As String = ""
        Public Property SusulMyung As String = ""
        Public Property SusulPosition As String = ""
        Public Property SusulPositionName As String = ""
        Public Property Memo As String = ""
        Public Property Dc As String = ""
        Public Property DcSayu As String = ""
        Public Property InUser As String = ""
        Public Property InDate As String = ""
        Public Property InSign As String = ""
        Public Property UpUser As String = ""
        Public Property Update As String = ""
        Public Property UpSign As String = ""
        Public Property DcUser As String = ""
        Public Property DcDate As String = ""
        Public Property DcSign As String = ""
        Public Property MSymd As String = ""
        Public Property MStime As String = ""
        Public Property MEymd As String = ""
        Public Property MEtime As String = ""
        Public Property MGubun As String = ""
        Public Property MDoctor As String = ""
        Public Property MDoctorName As String = ""
        Public Property MNurse As String = ""
        Public Property MNurseName As String = ""
        Public Property MAnesth As String = ""
        Public Property MAnesthName As String = ""
        Public Property MMemo As String = ""
        Public Property HSymd As String = ""
        Public Property HStime As String = ""
        Public Property HEymd As String = ""
        Public Property HEtime As String = ""
        Public Property HDoctor As String = ""
        Public Property HDoctorName As String = ""
        Public Property HNurse As String = ""
        Public Property HNurseName As String = ""
        Public Property Asst1 As String = ""
        Public Property Asst2 As String = ""
        Public Property ScrubNurse As String = ""
        Public Property CircNurse As String = ""
        Public Property Drains As String = ""
        Public Property SpongeCount As String = ""
        Public Property Biopsy As String = ""
        Public Property Conv As String = ""
    End Class

    ''' <summary>
    ''' One row of the legacy surgery-schedule table `ot`: ot_chart, ot_ymd (yyyyMMdd),
    ''' ot_yuhyung, ot_suname, ot_stime and ot_etime (HHmm), ot_doctor, ot_room, ot_susulmyung,
    ''' ot_memo.
    ''' </summary>
    Public Class Ot
        Public Property Chart As String
        Public Property Ymd As String
        Public Property Yuhyung As String
        Public Property Suname As String
        Public Property Stime As String
        Public Property Etime As String
        Public Property Doctor As String
        Public Property Room As String
        Public Property Susulmyung As String
        Public Property Memo As String

        ''' <summary>
        ''' The surgery as a new `operation` row: the scheduled times (op_y_*) and the surgery
        ''' times (op_symd.. op_etime) both take the ot date and times, as the surgery starts and
        ''' ends on the ot date. The row is marked live (op_dc '0'), converted (op_conv 'Y') and
        ''' stamped with the time of conversion (op_indate yyyyMMddHHmmss).
        ''' </summary>
        Public Function GetOperation() As Operation
            Dim day As String = Text(Me.Ymd)
            Return New Operation With {
                .Chart = Text(Me.Chart),
                .Yuhyung = Text(Me.Yuhyung),
                .Suname = Text(Me.Suname),
                .YSymd = day,
                .YStime = Text(Me.Stime),
                .YEymd = day,
                .YEtime = Text(Me.Etime),
                .Symd = day,
                .Stime = Text(Me.Stime),
                .Eymd = day,
                .Etime = Text(Me.Etime),
                .Doctor = Text(Me.Doctor),
                .Room = Text(Me.Room),
                .SusulMyung = Text(Me.Susulmyung),
                .Memo = Text(Me.Memo),
                .Dc = "0",
                .InDate = Date.Now.ToString("yyyyMMddHHmmss"),
                .Conv = "Y"
            }
        End Function

        Private Shared Function Text(value As String) As String
            Return If(value, "").Trim()
        End Function
    End Class

End Namespace
