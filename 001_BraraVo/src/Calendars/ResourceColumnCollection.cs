using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars
{
    /// <summary>
    /// A collection of the columns of a ResourceGrid.
    /// </summary>
    [ComVisible(true)]
    public class ResourceColumnCollection : System.Collections.CollectionBase
    {
        /// <summary>
        /// The grid whose columns this collection holds.
        /// </summary>
        internal ResourceGrid grid = null;

        /// <summary>
        /// Gets the <see cref="BraraVo.Calendars.ResourceColumn"/> at the specified index.
        /// </summary>
        public ResourceColumn this[int index]
        {
            get { return (ResourceColumn)List[index]; }
        }

        /// <summary>
        /// Adds a new column to the collection
        /// </summary>
        /// <returns>Index of added column</returns>
        public int Add(ResourceColumn column)
        {
            return List.Add(column);
        }

        protected override void OnClearComplete()
        {
            resync();
        }

        protected override void OnInsertComplete(int index, Object value)
        {
            resync();
        }

        protected override void OnRemoveComplete(int index, Object value)
        {
            resync();
        }

        protected override void OnSetComplete(int index, Object oldValue, Object newValue)
        {
            resync();
        }

        protected override void OnValidate(Object value)
        {
            if (!(value is ResourceColumn))
                throw new ArgumentException("Incorrect class of object.");
        }

        /// <summary>
        /// Resyncs the grid with its columns.
        /// </summary>
        private void resync()
        {
            if (grid != null)
                grid.Resync(false);
        }
    }
}
