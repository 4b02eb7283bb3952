#region using
using System;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Runtime.InteropServices;
#endregion

namespace BraraVo.Calendars
{
#region IResyncable
internal interface IResyncable
{
	void Resync(bool reload);
}
#endregion

#region ResourceSchedulerHeaderStyle
/// <summary>
/// specifies the style of the Header, or better the header of the ResourceScheduler view
/// </summary>
[ComVisible(true)]
public enum ResourceSchedulerHeaderStyle
{
	/// <summary>
	/// display a ruler only (to select a given day)
	/// </summary>
	Ruler,
	/// <summary>
	/// display resourece cells (to select the resource)
	/// </summary>
	Cells
}
#endregion
#region BraraVo.Calendars.ResourceScheduler.QueryAppointmentDragEventHandler

/// <summary>
/// delegate definition for the QueryAppointmentDrag event handler
/// </summary>
[ComVisible(true)]
public delegate void QueryAppointmentDragEventHandler(object sender, QueryAppointmentDragEventArgs args);

#endregion

#region BraraVo.Calendars.EventCalendar.ToolTipMode

/// <summary>
/// Specifies the tooltip mode to be displayed when the mouse cursor hovers over an appointment
/// </summary>
public enum ToolTipMode
{
	/// <summary>
	/// no tooltip will be shown
	/// </summary>
	Hidden,
	
	/// <summary>
	/// the appointment's Text property is shwon in the tooltip
	/// </summary>
	Text,

	/// <summary>
	/// the appointment's Start and End date is shown in the tooltip
	/// </summary>
	FromToText
}

#endregion
#region BraraVo.Calendars.EventCalendar.FreeDays

/// <summary>
/// specifies the days that are to be displayed as 'free'
/// </summary>
[ComVisible(true)]
public enum FreeDays
{
	/// <summary>
	/// co free days are distinguished
	/// </summary>
	None,

	/// <summary>
	/// Sunday only is displayed as free
	/// </summary>
	Sunday,

	/// <summary>
	/// Saturday and Sunday are displayed as free days
	/// </summary>
	Weekend,

	/// <summary>
	/// both Saturday and Sunday are displayed as free days (same as Weekend)
	/// </summary>
	Both = Weekend
}

#endregion
#region BraraVo.Calendars.EventCalendar.FirstDayOfWeek
/// <summary>
/// determines, which day should be placed at the beginning of the visible weekdays in the month
/// </summary>
[ComVisible(true)]
public enum FirstDayOfWeek
{
	/// <summary>
	/// the first column is not displayed, the CalendarView.Monthly displays Monday as the first day
	/// <see cref="EventCalendar.FirstDayOfWeek"/>
	/// </summary>
	Hidden = 0,

	/// <summary>
	/// the first column will be assigned for Sunday
	/// <see cref="EventCalendar.FirstDayOfWeek"/>
	/// </summary>
	FirstSunday = 1,

	/// <summary>
	/// the first column will contain Monday
	/// <see cref="EventCalendar.FirstDayOfWeek"/>
	/// </summary>
	FirstMonday = 2,

	/// <summary>
	/// the setting of the locale: no week numbers are displayed (same as Hidden)
	/// </summary>
	LocaleSetting = Hidden,

	/// <summary>
	/// the weeks are counted from the first of January
	/// </summary>
	JanuaryFirst = 3
}
#endregion

#region BraraVo.Calendars.EventCalendar.MonthlyViewModes
/// <summary>
/// additional options for the CalendarView.Monthly
/// </summary>
[ComVisible(true)]
public enum MonthlyViewModes
{
	/// <summary>
	/// Sundays are at the left border of the month view,
	/// the first day of each week is therefore on Sunday
	/// </summary>
	FirstSunday = 0,
	
	/// <summary>
	/// the first day of each week in the monthly view is Monday
	/// </summary>
	FirstMonday = 1,

	/// <summary>
	/// changes the month view to a rectangular view starting at week-beginning Monday
	/// and filling the last empty weeks at the end of the month
	/// with days from the next month
	/// </summary>
	SaturdayWithSunday
}

#endregion

#region BraraVo.Calendars.EventCalendar.HoursResolutions
/// <summary>
/// Specifies one of EventCalendar's zoomable levels, may prove interesting for addin authors.
/// To get or set the current level, please refer to ActZoom
/// <see cref="EventCalendar.ActZoom"/>
/// <seealso cref="EventCalendar.Zoom"/>
/// </summary>
[ComVisible(true)]
public enum HoursResolutions
{
	TwoWeeks,
	Week,
	OneDay,
	Twelve,
	Six,
	Four,
	Three,
	Two,
	One,
	Half,
	Minutes30 = Half,
	TwentyMinutes,
	Quart,
	TenMinutes,
	SixMinutes,
	FiveMinutes,
	Minute,
	QuarterMinute,
	Second
}

#endregion

#region BraraVo.Calendars.EventCalendar.AmPmMode
/// <summary>
/// determines, whether the EventCalendar's internal time view should be displayed
/// using the 24h system:
/// <list type="bullet">
/// <item>00:00 - 23:59</item><item>10:00; 14:30; 00:00" or</item>
/// </list>
/// 12h system with AM/PM
/// <list type="bullet">
/// <item>1:00 am - 12:59 pm</item>
/// <item>10:00 am, 2:30 pm, 00:00 am</item>
/// </list>
/// </summary>
public enum AmPmMode
{
	/// <summary>
	/// use the system's locale setting, so that the 12h system is
	/// is only applied if the AP/PM designator is not empty
	/// </summary>
	System,

	/// <summary>
	/// the calendar uses the time distinguishing 'am' and 'pm'
	/// </summary>
	AmPm,

	/// <summary>
	/// The internal time representation in days and hour columns is using
	/// the whole day time - separating 13:00 from 1:00 pm
	/// </summary>
	Hours24
}

#endregion

#region BraraVo.Calendars.EventCalendar.PrintingMode
/// <summary>
/// When printing an EventCalendar, the default mode 'Standard'
/// will leave the drawing as it would be displayed on the screen:
/// backgrounds, images, master images and custom images will be printed.
/// 
/// On one hand, there could be a performance gain when all these images
/// would not be drawn. This could lead to a proportionally faster printing.
/// 
/// On the other hand this setting could be of great interest if the designer
/// would like to get another look and feel instead of the screen view.
/// In this case you can easily replace the images for the original view. The
/// background PrintingMode could prove interesting as backgrounds are sometimes
/// a bit dark or colored to draw mouse cursor attention to other parts.
/// </summary>
public enum PrintingMode
{
	/// <summary>
	/// print images and backgrounds in the same manner as displayed on screen
	/// </summary>
	Standard,

	/// <summary>
	/// just print the pure elements without images and backgrounds
	/// </summary>
	NoBackgrounds
}

#endregion

#region BraraVo.Calendars.CalendarCreatedEventHandler
/// <summary>
/// the on: CalendarCreated event handler
/// </summary>
[ComVisible(true)]
public delegate void CalendarCreatedEventHandler(object sender, CalendarCreatedEventArgs args);
#endregion

#region BraraVo.Calendars.AppointmentEventHandler

/// <summary>
/// the on: SelectionChanged and on: AppointmentActivated event handler
/// </summary>
[ComVisible(true)]
public delegate void AppointmentEventHandler(object sender, AppointmentEventArgs args);

#endregion

#region BraraVo.Calendars.EventCalendar CalendarView Flags

/// <summary>
/// The different views that could be enabled for the control.
/// The bits could be set or and'ed to activate or deactivate views via software.
/// This enables the use of <code>if((eventCalendar.ActiveView &amp; CalendarView.Daily) != 0) {...}</code>
/// </summary>
[System.Flags]
public enum CalendarView
{
	/// <summary>
	/// Display the calendar in daily mode (so called burotime view)
	/// </summary>
	Daily = 1,
	/// <summary>
	/// Daily work-week without weekends
	/// </summary>
	WorkWeek = 2,
	/// <summary>
	/// Display the calendar in weekly mode
	/// </summary>
	Weekly = 4,
	/// <summary>
	/// Display the calendar in monthly mode
	/// </summary>
	Monthly = 8,
	/// <summary>
	/// Use this view mode to display the scheduler, enabling
	/// daily modes on the time bars and aligning them vertically
	/// </summary>
	Scheduler = 16
}

#endregion

#region EditAppointmentEventHandler

/// <summary>
/// Called when the user requests an appointment editing, this can be by
/// the event DblClick by default
/// </summary>
[ComVisible(true)]
public delegate void EditAppointmentEventHandler(object sender, EditAppointmentEventArgs args);

#endregion

#region MergeAppointmentsEventHandler

/// <summary>
/// this even will be invoked when the EventCalendar requests
/// a merging of two appointments, which have been dragged onto
/// each other
/// </summary>
[ComVisible(true)]
public delegate void MergeAppointmentsEventHandler(object sender, MergeAppointmentsEventArgs args);

#endregion

#region BraraVo.Calendars.EventCalendar.SplitAppointmentEventHandler

/// <summary>
/// the on: SplitAppointment event handler
/// </summary>
[ComVisible(true)]
public delegate void SplitAppointmentEventHandler(object sender, SplitAppointmentEventArgs args);

#endregion


#region BraraVo.Calendars.EventCalendar.RequestAppointmentsEventHandler

/// <summary>
/// the on: RequestAppointments event handler
/// </summary>
[ComVisible(true)]
public delegate void RequestAppointmentsEventHandler(object sender, RequestAppointmentsEventArgs args);

#endregion

#region BraraVo.Calendars.EventCalendar.ConnectorStyle

/// <summary>
/// Specifies the line style for connector lines
/// </summary>
[ComVisible(true)]
public enum ConnectorStyle
{
	/// <summary>
	/// the connector line will be drawn dashed (like '- ')
	/// </summary>
	DashLine,

	/// <summary>
	/// the connector line will be drawn dotted (like '. ')
	/// </summary>
	DotLine,

	/// <summary>
	/// draws a two pixel solid line with several arrow heads
	/// </summary>
	Arrow
}

#endregion

#region ResourceScheduler.GrowMode

/// <summary>
/// determines, how a window should be grown according to the surrounding elements
/// </summary>
[ComVisible(true)]
public enum GrowMode
{
	/// <summary>
	/// Changes the end of a linked appointment but preserves the start
	/// </summary>
	ChangeLinkTime,

	/// <summary>
	/// will move all followup appointments as needed to fit in the growing appointment's space
	/// </summary>
	MoveLater,

	/// <summary>
	/// will project space from the following appointments until problems occur
	/// </summary>
	ProjectWithSpace,

	/// <summary>
	/// like GrowProjectWithSpace with the difference, that also the current day is increased
	/// </summary>
	ProjectWithSpaceIncreasable
}

#endregion


#region BraraVo.Calendars.EventCalendar.AppointmentChanged.Reason

/// <summary>
/// Used as the .Reason property of the EventArgs passed to the event
/// handler when the selected appointment of an AppointmentChanged event changes
/// </summary>
public enum AppointmentChangeReason
{
	/// <summary>
	/// Internal EventCalendar use only
	/// </summary>
	ClassRegards,

	/// <summary>
	/// User selection has changed
	/// </summary>
	SelectionChanged,

	/// <summary>
	/// A different Appointment is selected as the result of the EventCalendar
	/// selection process in response to a view/date range/new calendar data change.
	/// </summary>
	SelectionCalendarChange,

	/// <summary>
	/// The appointment has been edited, either interactively or via the Appointment edit window
	/// </summary>
	EditEnd,

	/// <summary>
	/// An Appointment has been split - the new Appointment is being "reported".
	/// </summary>
	Split,

	/// <summary>
	/// An appointment has been merged - the new Appointment is being "reported"
	/// </summary>
	Merge,

	/// <summary>
	/// An Appointment has been dragged
	/// </summary>
	DragDrop,

	/// <summary>
	/// An appointment had grown by dragging
	/// </summary>
	Grow
}

#endregion

#region EventCalendar.EventCalendar.TerminatorType

/// <summary>
/// Used for the appointment's SplitTerminatorTop/Bottom as well as
/// ContinuationStartTerminator/EndTerminator. SplitTerminatorTop is
/// usually used for the bottom part of a splitted appointment and vice versa
/// </summary>
[ComVisible(true)]
public enum AppTerminator
{
	/// <summary>Regular terminator</summary>
	Standard = 0,

	/// <summary>Regular terminator (same as Standard)</summary>
	Normal = Standard,

	/// <summary>A round shaped terminator</summary>
	Round = 1,

	/// <summary>an arrow as appointment's terminator specifier</summary>
	Arrow = 2,

	/// <summary>arrow as specifier for the appointments terminator bottom</summary>
	BottomArrow = 4,

	/// <summary>show arrow down as split terminator indicator</summary>
	Down = 5,

	/// <summary>arrow as specifier for the appointments terminator top</summary>
	TopArrow = 3,

	/// <summary>show arrow up as split terminator indicator</summary>
	Up = 6,

	/// <summary>a combination of the Up and Down arrows</summary>
	UpDown = 7,

	/// <summary>draw a filled triangle facing downwards</summary>
	TriangleDown = 8,

	/// <summary>draw a filled triangle facing upwards</summary>
	TriangleUp = 9,

	/// <summary>draws a filled triangle combination for up and down split</summary>
	TriangleUpDown = 10,

	/// <summary>a pinhead showing North</summary>
	PinUp = 12,

	/// <summary>a pinhead showing South</summary>
	PinDown = 11,

	/// <summary>a combination of the up und down pin heads</summary>
	PinUpDown = 13
}
#endregion

#region BraraVo.Calendars.EventCalendar.AppointmentBoxStyle

/// <summary>
/// This enum is just about the design-header design and layout of EventCalendar
/// </summary>
[ComVisible(true)]
public enum AppointmentBoxStyle
{
	/// <summary>
	/// a box with its text is displayed in the header
	/// </summary>
	BoxWithText = 0,

	/// <summary>
	/// displays just a small box without any text in the header (overrides all text settings of Heights)
	/// </summary>
	SmallBox = 2,

	/// <summary>
	/// the box is small, but there will be some text displayed within the appointment size (overrides Height settings)
	/// </summary>
	SmallBoxWithText = 1
}
#endregion

#region BraraVo.Calendars.EventCalendar.DrawAppointmentPart
/// <summary>
/// When an appointment is to be drawn, then it's possible to just draw
/// parts of it and not the entire item. Usually, when an appointment has been
/// selected, you need to invalidate and repaint your control. Using
/// parts to draw, you won't need to repaint the whole EventCalendar.
/// This will lead sometimes to performance gains when there are many
/// overlapping appointments. By default, the whole appointment will be drawn.
/// </summary>
public enum DrawAppointmentPart
{
	/// <summary>
	/// draw the whole appointment including the frames and text
	/// </summary>
	All,
  
	/// <summary>
	/// draw the appointment with its text
	/// </summary>
	Text,

	/// <summary>
	/// only draw a frame
	/// </summary>
	Frames
}

#endregion

#region BraraVo.Calendars.ImageTextAlign
/// <summary>
/// specifies the text position depending on a picture,
/// used annually for the date labels, where the picture may be the url label
/// and the text the projected date time
/// </summary>
public enum ImageTextAlign
{
	/// <summary>
	/// the text is displayed above the image
	/// </summary>
	Top,

	/// <summary>
	/// the text is displayed on the left side of the image
	/// </summary>
	Left,

	/// <summary>
	/// the text is displayed on the right side of the image
	/// </summary>
	Right,

	/// <summary>
	/// the text is displayed on the bottom of the image
	/// </summary>
	Bottom,

	/// <summary>
	/// the images are centered horizontally above the text
	/// </summary>
	HorizontalCenterAndTop
}
#endregion
#region BraraVo.Calendars.ImageHAlign
/// <summary>
/// specifies the left or right image alignment
/// </summary>
public enum ImageHAlign
{
	/// <summary>
	/// left image alignment
	/// </summary>
	Left,

	/// <summary>
	/// right image alignment
	/// </summary>
	Right,

	/// <summary>
	/// the image is centered horizontally below the text
	/// </summary>
	Below,

	/// <summary>
	/// the image is centered horizontally above the text
	/// </summary>
	Center
}
#endregion

#region BraraVo.Calendars.EventCalendarDayInfo.GetDayDefinitionEventHandler

/// <summary>
/// the on: GetDayInfo event handler
/// </summary>
[ComVisible(true)]
public delegate void GetDayInfoEventHandler(object sender, GetDayInfoEventArgs args);

#endregion

#region BraraVo.Calendars.PaintLabelEventHandler
/// <summary>
/// the on: PaintLabelBackground / PaintLabelForeground multicating event handler
/// </summary>
[ComVisible(true)]
public delegate void PaintLabelEventHandler(object sender, PaintLabelEventArgs args);
#endregion

#region BraraVo.Calendars.EventCalendar.PaintAppEventHandler
/// <summary>
/// called when an appointment is to be drawn and initialized
/// </summary>
[ComVisible(true)]
public delegate void PaintAppointmentEventHandler(object sender, PaintAppointmentEventArgs args);
#endregion

}
