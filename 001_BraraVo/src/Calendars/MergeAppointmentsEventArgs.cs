using System.Runtime.InteropServices;

namespace BraraVo.Calendars
{
	/// <summary>
	/// Event arguments of MergeAppointments event
	/// </summary>
	[ComVisible(true)]
	public class MergeAppointmentsEventArgs : AppointmentEventArgs
	{
		bool cancel;
		readonly Appointment secondAp;

		/// <summary>
		/// Gets or sets a value indicating whether the merge should be canceled.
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
		/// Gets the second appointment.
		/// </summary>
		/// <value>The second appointment.</value>
		public Appointment SecondAppointment
		{ 
			get
			{
			    return secondAp;
			}
		}

		public MergeAppointmentsEventArgs(Appointment ap, Appointment secondAp, bool cancel)
            : base(ap)
		{
			this.secondAp = secondAp;
			this.cancel = cancel;
		}
	}
}
