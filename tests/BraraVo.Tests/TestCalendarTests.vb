Imports BraraVo.Calendars

Public Class TestCalendarTests

    <Fact>
    Public Sub FormShowsGridAndDayOfAppointments()
        Using f As New TestControls.TestCalendar
            f.Show()
            ' ToArray lets the arrays be compared element by element with the expected values.
            Assert.Equal({"任务", "说明"}, f.RG.Columns.Cast(Of ResourceColumn)().Select(Function(c) c.Caption).ToArray())
            Assert.Equal({"测试任务一", "测试任务二"}, f.RG.Resources.Cast(Of Resource)().Select(Function(r) r.Text).ToArray())
            Assert.Equal("王小明", f.dc.Resources(0).Text)
            Assert.Equal(#7/15/2005#, f.dc.FirstDate)
            Assert.Equal(3, f.dc.Appointments.Count)
            Dim first As Appointment = f.dc.Appointments(0)
            Assert.Equal(Color.Yellow, first.BackColor)
            Assert.Equal(50, first.Progress)
            ' The three overlapping appointments stand side by side in the view.
            Dim xs = f.dc.Appointments.Cast(Of Appointment)().Select(Function(a) f.dc.GetAppointmentRectangles(a)(0).X).ToArray()
            Assert.True(xs(0) < xs(1) AndAlso xs(1) < xs(2))
        End Using
    End Sub
End Class
