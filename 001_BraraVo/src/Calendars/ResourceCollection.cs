using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace BraraVo.Calendars
{
	/// <summary>
	/// A collection of Resource items
	/// </summary>
	[ComVisible(true)]
    public class ResourceCollection : System.Collections.CollectionBase
    {
        /// <summary>
        /// Used to keep track of the EventCalendar whose resources collection this belongs to.
        /// </summary>
        internal IResyncable parent = null;

		/// <summary>
		/// Initializes a new instance of the <see cref="ResourceCollection"/> class.
		/// </summary>
		public ResourceCollection()
		{
		}

		/// <summary>
		/// Gets or sets the <see cref="BraraVo.Calendars.Resource"/> at the specified index.
		/// </summary>
		/// <value></value>
        public Resource this[int index]
        {
            get
            {
                return (Resource) this.List[index];
            }
            set
            {
                List[index] = value;
            }
        }

		/// <summary>
		/// Adds a new resource to the collection
		/// </summary>
		/// <param name="resource"></param>
		/// <returns>Index of added resource</returns>
		public int Add(Resource resource)
		{
			return List.Add(resource);
		}

		/// <summary>
		/// Adds an array of resources into collection
		/// </summary>
        /// <param name="resources"></param>
        public void AddRange(Resource[] resources)
        {
            foreach (Resource r in resources)
                r.attach(this); //attach collection to resource

            InnerList.AddRange(resources); //now add them
            resync(true);//and resync
        }

		/// <summary>
		/// Determines whether the specified resource is present in collection
		/// </summary>
		/// <param name="resource"></param>
		/// <returns>true or false</returns>
		public bool Contains(Resource resource)
		{
			return List.Contains(resource);
		}

		/// <summary>
		/// Gets the index of the specified resource
		/// </summary>
		/// <param name="resource"></param>
		/// <returns>Index of the resource or -1 if not found</returns>
		public int IndexOf(Resource resource)
		{
			return List.IndexOf(resource);
		}

		/// <summary>
		/// Inserts a new resource into the collection at the specified position
		/// </summary>
		/// <param name="index"></param>
		/// <param name="resource"></param>
		public void Insert(int index, Resource resource)
		{
			List.Insert(index, resource);
		}

		/// <summary>
		/// Called when [clear].
		/// </summary>
		protected override void OnClear()
		{
			base.OnClear();

            foreach (Resource r in List)
                r.detach();
		}

		/// <summary>
		/// Called after [clear].
		/// </summary>
		protected override void OnClearComplete()
		{
            resync(true);
		}

		/// <summary>
		/// Called when [insert].
		/// </summary>
		/// <param name="index">The index.</param>
		/// <param name="value">The value.</param>
		protected override void OnInsert(int index, Object value)
        {
            ((Resource)value).attach(this);
			base.OnInsert (index, value);
        }

		/// <summary>
		/// Called after [insert].
		/// </summary>
		/// <param name="index">The index.</param>
		/// <param name="value">The value.</param>
		protected override void OnInsertComplete(int index, Object value)
        {
            resync(true);
        }

		/// <summary>
		/// Called when [remove].
		/// </summary>
		/// <param name="index">The index.</param>
		/// <param name="value">The value.</param>
		protected override void OnRemove(int index, Object value)
		{
			base.OnRemove (index, value);
            ((Resource)value).detach();
        }

		/// <summary>
		/// Called after [remove].
		/// </summary>
		/// <param name="index">The index.</param>
		/// <param name="value">The value.</param>
		protected override void OnRemoveComplete(int index, Object value)
        {
            resync(true);
        }

		/// <summary>
		/// Called when [set].
		/// </summary>
		/// <param name="index">The index.</param>
		/// <param name="oldValue">The old value.</param>
		/// <param name="newValue">The new value.</param>
		protected override void OnSet(int index, Object oldValue, Object newValue)
        {
            base.OnSet (index, oldValue, newValue);
            ((Resource)oldValue).detach();
            ((Resource)newValue).attach(this);
        }

		/// <summary>
		/// Called after [set].
		/// </summary>
		/// <param name="index">The index.</param>
		/// <param name="oldValue">The old value.</param>
		/// <param name="newValue">The new value.</param>
		protected override void OnSetComplete(int index, Object oldValue, Object newValue)
        {
            resync(true);
        }

        /// <summary>
        /// Called when [validate].
        /// </summary>
        /// <param name="value">The value.</param>
        protected override void OnValidate(Object value)
		{
			if(!(value is Resource))
			{
				throw new ArgumentException("Incorrect class of object.");
			}
		}

        /// <summary>
        /// Removes the specified resource from the collection
        /// </summary>
        /// <param name="resource"></param>
        public void Remove(Resource resource)
		{
			List.Remove(resource);
		}

        /// <summary>
        /// Resyncs the appointments between the attached EventCalendar and the resources in this collection.
        /// </summary>
        /// <param name="reload"></param>
        internal void resync(bool reload)
        {
            if (parent != null)
            {
                parent.Resync(reload);
            }
        }
    }
}
