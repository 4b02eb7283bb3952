using System;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars {
	///<summary>Provides data for the SplitAppointment event.</summary>
	[ComVisible(true)]
	public class SplitAppointmentEventArgs:AppointmentEventArgs{
		private readonly DateTime splitTime;
		private bool handled;
		private Appointment dragAppointment;
		///<summary>Specifies the time the appointment is split at.</summary>
		public DateTime SplitTime{
			get{return splitTime;}
		}
		///<summary>If true then the split is done by the user and the calendar does not split.</summary>
		public bool Handled {
			get { return handled; }
			set { handled = value; }
		}
		///<summary>Specifies the appointment dragged after the split (the second part), or null for none.</summary>
		public Appointment DragAppointment {
			get { return dragAppointment; }
			set { dragAppointment = value; }
		}
		///<summary>Initialize new instance of the SplitAppointmentEventArgs class.</summary>
		public SplitAppointmentEventArgs(Appointment appointment, DateTime splitTime)
			:base(appointment, AppointmentChangeReason.Split) {
			this.splitTime = splitTime;
		}
	}
}
