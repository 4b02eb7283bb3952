using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars {
	///<summary>Provides data for custom paint of an appointment.</summary>
	[ComVisible(true)]
	public class PaintAppointmentEventArgs:EventArgs{
		private readonly Graphics g;
		private readonly Appointment ap;
		private bool userPaint;
		private bool textFitted;
		///<summary>Specifies the Graphics object to paint the appointment with.</summary>
		public Graphics Graphics{
			get{return g;}
		}
		///<summary>Specifies the appointment to paint.</summary>
		public Appointment Appointment{
			get{return ap;}
		}
		///<summary>If true then the painting is held by the user else the calendar control paints.</summary>
		public bool UserPaint {
			get { return userPaint; }
			set { userPaint = value; }
		}
		///<summary>Specifies whether the whole text fits in the appointment; if not, it is shown as a tooltip.</summary>
		public bool TextFitted {
			get { return textFitted; }
			set { textFitted = value; }
		}
		///<summary>Initialize new instance of the PaintAppointmentEventArgs class.</summary>
		public PaintAppointmentEventArgs(Graphics g, Appointment appointment){
			this.g = g;
			this.ap = appointment;
			textFitted = true;
		}
	}
}
