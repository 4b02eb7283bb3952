using System.Runtime.InteropServices;

namespace BraraVo.Calendars
{
    /// <summary>
    /// Event arguments of QueryAppointmentDrag event
    /// </summary>
    [ComVisible(true)]
    public class QueryAppointmentDragEventArgs : AppointmentEventArgs
    {
        private readonly bool isCopy;
        private bool valid;

        /// <summary>
        /// Gets a value indicating whether the event causes appointments to be copied.
        /// </summary>
        /// <value><c>true</c> if this event is copy; otherwise, <c>false</c>.</value>
        public bool IsCopy
        {
            get
            {
                return isCopy;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the event is valid.
        /// </summary>
        /// <value><c>true</c> if valid; otherwise, <c>false</c>.</value>
        public bool Valid
        {
            get
            {
                return valid;
            }
            set
            {
                valid = value;
            }
        }

        public QueryAppointmentDragEventArgs(Appointment appointment, bool valid, bool isCopy)
            : base(appointment)
        {
            this.isCopy = isCopy;
            this.valid = valid;
        }
    }
}
