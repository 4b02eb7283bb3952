using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars
{
	/// <summary>
	/// Event arguments of EditAppointment event
	/// </summary>
	[ComVisible(true)]
	public class EditAppointmentEventArgs : AppointmentEventArgs
	{
		bool cancel;
		bool continueEdit;
		Control control;

		/// <summary>
		/// Gets or sets a value indicating whether this edit must be canceled. 
		/// </summary>
		/// <value><c>true</c> if cancel; otherwise, <c>false</c>.</value>
		public bool Cancel
		{
			get
			{
				return cancel;
			}
			set
			{
				cancel = value;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether this edit will continue. 
		/// If false, default edit behavior is applied by the calendar for this appointment.
		/// </summary>
		/// <value><c>true</c> if continue edit; otherwise, <c>false</c>.</value>
		public bool ContinueEdit
		{
			get
			{
				return continueEdit;
			}
			set
			{
				continueEdit = value;
			}
		}

		/// <summary>
		/// Gets or sets a user control to be used for editing.
		/// If supplied by user, the calendar will display it to edit the appointment.
		/// Else, default editing will take place, with optional display of AppointmentForm indicated by
		/// editwithdialog property of the  appointment.
		/// </summary>
		/// <value>The control.</value>
		public Control Control
		{
			get
			{
				return control;
			}
			set
			{
				control = value;
			}
		}

		public EditAppointmentEventArgs(Appointment ap)
            : base(ap)
		{
		}
	}
}
