using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars
{
    /// <summary>
    /// A collection of the ResourceItem objects a resource shows in the columns of a grid.
    /// </summary>
    [ComVisible(true)]
    public class ResourceItemCollection : System.Collections.CollectionBase
    {
        /// <summary>
        /// The resource whose sub-items this collection holds.
        /// </summary>
        internal Resource resource = null;

        /// <summary>
        /// Gets the <see cref="BraraVo.Calendars.ResourceItem"/> at the specified index.
        /// </summary>
        public ResourceItem this[int index]
        {
            get { return (ResourceItem)List[index]; }
        }

        /// <summary>
        /// Adds a new resource item to the collection
        /// </summary>
        /// <returns>Index of added item</returns>
        public int Add(ResourceItem item)
        {
            return List.Add(item);
        }

        protected override void OnClear()
        {
            foreach (ResourceItem ri in InnerList)
                ri.detach();
        }

        protected override void OnClearComplete()
        {
            resync();
        }

        protected override void OnInsert(int index, Object value)
        {
            ((ResourceItem)value).attach(this);
        }

        protected override void OnInsertComplete(int index, Object value)
        {
            resync();
        }

        protected override void OnRemoveComplete(int index, Object value)
        {
            ((ResourceItem)value).detach();
            resync();
        }

        protected override void OnSet(int index, Object oldValue, Object newValue)
        {
            ((ResourceItem)oldValue).detach();
            ((ResourceItem)newValue).attach(this);
        }

        protected override void OnSetComplete(int index, Object oldValue, Object newValue)
        {
            resync();
        }

        protected override void OnValidate(Object value)
        {
            if (!(value is ResourceItem))
                throw new ArgumentException("Incorrect class of object.");
        }

        /// <summary>
        /// Resyncs the resource this collection belongs to.
        /// </summary>
        internal void resync()
        {
            if (resource != null)
                resource.change();
        }
    }
}
