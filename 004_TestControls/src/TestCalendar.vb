' Sets up RG with two columns and two colored resources, then fills dc with a 17:00 end of work
' hours, three appointments on one day, styling for the first one, a resource, and a FirstDate of
' that same day.
Imports BraraVo.Calendars

Public Class TestCalendar

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub TestCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.RG.Columns.Add(New ResourceColumn("任务", 0))
        Me.RG.Columns.Add(New ResourceColumn("说明", 1))

        Me.RG.Resources.Add(New BraraVo.Calendars.Resource("测试任务一", Color.Blue))
        Me.RG.Resources.Add(New BraraVo.Calendars.Resource("测试任务二", Color.Yellow))

        Me.dc.WorkHourEnd = New TimeSpan(17, 0, 0)

        ' The three appointments overlap, running 8:00 to 10:00, 9:00 to 11:00 and 9:30 to 12:00.
        Me.dc.Appointments.Add(New BraraVo.Calendars.Appointment(CDate("2005-7-15 8:00:00"), CDate("2005-7-15 10:00:00"), False, "测试", 0))

        Me.dc.Appointments.Add(New BraraVo.Calendars.Appointment(CDate("2005-7-15 9:00:00"), CDate("2005-7-15 11:00:00"), False, "打电话给李四", 0))
        Me.dc.Appointments.Add(New BraraVo.Calendars.Appointment(CDate("2005-7-15 9:30:00"), CDate("2005-7-15 12:00:00"), False, "准备约见客户", 0))
        ' Only the appointment at index 0 gets these colors and progress.
        Me.dc.Appointments(0).BackColor = Color.Yellow
        Me.dc.Appointments(0).Progress = 50
        Me.dc.Appointments(0).ProgressColor = Color.Red
        Me.dc.Appointments(0).BusyColor = Color.Blue
        Me.dc.Resources.Add(New Resource("王小明"))
        Me.dc.FirstDate = CDate("2005-7-15")
    End Sub
End Class
