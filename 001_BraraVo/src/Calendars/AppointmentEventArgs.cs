using System;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars {
	///<summary>Provides data for events, concerned appointment with the changes.</summary>
	[ComVisible(true)]
	public class AppointmentEventArgs:EventArgs{
		///<summary>Appointment event.</summary>
		public static readonly AppointmentEventArgs SelectionCalendarChange;
		private readonly Appointment ap;
		private readonly AppointmentChangeReason reason;
		///<summary>Specifies the appointment concerned by changes.</summary>
		public Appointment Appointment{
			get{return ap;}
		}
		///<summary>Specifies the reason of changes.</summary>
		public AppointmentChangeReason Reason{
			get{return reason;}
		}
		static AppointmentEventArgs() {
			SelectionCalendarChange = new AppointmentEventArgs(null,AppointmentChangeReason.SelectionCalendarChange);
		}
		///<summary>Initialize new instance of the AppointmentEventArgs class.</summary>
		public AppointmentEventArgs(Appointment appointment) {
			this.ap = appointment;
			this.reason = AppointmentChangeReason.ClassRegards;
		}
		///<summary>Initialize new instance of the AppointmentEventArgs class.</summary>
		public AppointmentEventArgs(Appointment appointment, AppointmentChangeReason reason) {
			this.ap = appointment;
			this.reason = reason;
		}
	}
}
