Imports System.Math
Public Class frmSECalendar
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Private Sub frmCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' set the date first when initializing the calender control.
        ' otherwise it will initialize to today's (wrong) date.
        ' (problem occurs only in Windows 98)
        Dim myDate As New DateTime(1942, 9, 1)

        contMonthCalendar.SetDate(myDate)
        ' Keep the calendar's "today" inside its 1903 to 1960 range instead of the system date.
        contMonthCalendar.TodayDate = myDate
        ' MaxSelectionCount is 1, so the selection stays on this single day.
        contMonthCalendar.SelectionStart = myDate

    End Sub

End Class
