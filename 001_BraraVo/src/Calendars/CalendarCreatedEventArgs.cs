using System;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars {
	///<summary>Provides data for the CalendarCreated event.</summary>
	[ComVisible(true)]
	public class CalendarCreatedEventArgs:EventArgs{
	}
}
