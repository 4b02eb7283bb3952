using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars
{
    /// <summary>
    /// A collection of Appointment items
    /// </summary>
    [ComVisible(true)]
    public class AppointmentCollection : System.Collections.CollectionBase
    {
        /// <summary>
        /// Used to keep track of the calendar whose appointments collection this belongs to.
        /// </summary>
        internal RootCalendar calendar = null;

        /// <summary>
        /// Gets the <see cref="BraraVo.Calendars.Appointment"/> at the specified index.
        /// </summary>
        public Appointment this[int index]
        {
            get { return (Appointment)List[index]; }
        }

        /// <summary>
        /// Gets the first selected appointment or null if no appointment is selected.
        /// </summary>
        public Appointment FirstSelected
        {
            get
            {
                foreach (Appointment ap in InnerList)
                    if (ap.Selected)
                        return ap;
                return null;
            }
        }

        /// <summary>
        /// Gets the number of selected appointments.
        /// </summary>
        public int SelectedCount
        {
            get
            {
                int count = 0;
                foreach (Appointment ap in InnerList)
                    if (ap.Selected)
                        count++;
                return count;
            }
        }

        /// <summary>
        /// Adds a new appointment to the collection
        /// </summary>
        /// <returns>Index of added appointment</returns>
        public int Add(Appointment appointment)
        {
            return List.Add(appointment);
        }

        /// <summary>
        /// Adds an array of appointments into collection
        /// </summary>
        public void AddRange(Appointment[] appointments)
        {
            foreach (Appointment ap in appointments)
                ap.coll = this; //attach collection to appointment

            InnerList.AddRange(appointments); //now add them
            resync();//and resync
        }

        /// <summary>
        /// Gets the index of the specified appointment
        /// </summary>
        /// <returns>Index of the appointment or -1 if not found</returns>
        public int IndexOf(Appointment appointment)
        {
            return List.IndexOf(appointment);
        }

        /// <summary>
        /// Inserts a new appointment into the collection at the specified position
        /// </summary>
        public void Insert(int index, Appointment appointment)
        {
            List.Insert(index, appointment);
        }

        /// <summary>
        /// Removes the specified appointment from the collection
        /// </summary>
        public void Remove(Appointment appointment)
        {
            List.Remove(appointment);
        }

        /// <summary>
        /// Unselects all appointments of the collection.
        /// </summary>
        public void UnselectAll()
        {
            foreach (Appointment ap in InnerList)
                ap.Selected = false;
        }

        protected override void OnClear()
        {
            foreach (Appointment ap in InnerList)
                ap.coll = null;
        }

        protected override void OnClearComplete()
        {
            resync();
        }

        protected override void OnInsert(int index, Object value)
        {
            ((Appointment)value).coll = this;
        }

        protected override void OnInsertComplete(int index, Object value)
        {
            resync();
        }

        protected override void OnRemoveComplete(int index, Object value)
        {
            ((Appointment)value).coll = null;
            resync();
        }

        protected override void OnSet(int index, Object oldValue, Object newValue)
        {
            ((Appointment)oldValue).coll = null;
            ((Appointment)newValue).coll = this;
        }

        protected override void OnSetComplete(int index, Object oldValue, Object newValue)
        {
            resync();
        }

        protected override void OnValidate(Object value)
        {
            if (!(value is Appointment))
                throw new ArgumentException("Incorrect class of object.");
        }

        /// <summary>
        /// Resyncs the attached calendar with the appointments in this collection.
        /// </summary>
        private void resync()
        {
            if (calendar != null)
                calendar.Resync(true);
        }
    }
}
