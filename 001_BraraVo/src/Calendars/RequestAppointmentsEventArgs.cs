using System;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars {
	///<summary>Provides data for request the appointments from the data source.</summary>
	[ComVisible(true)]
	public class RequestAppointmentsEventArgs:EventArgs{
		private readonly DateTime dateFrom;
		private DateTime dateFromEx;
		private readonly DateTime dateTo;
		private DateTime dateToEx;
		private bool isExpanded;
		private readonly int resourceFrom;
		private readonly int resourceTo;
		///<summary>Minimum date to request the appointments data.</summary>
		public DateTime DateFrom{
			get{return dateFromEx;}
		}
		///<summary>Maximum date to request the appointments data.</summary>
		public DateTime DateTo{
			get{return dateToEx;}
		}
		///<summary>Minimum resource index to request the appointments data.</summary>
		public int ResourceFrom{
			get{if(!isExpanded)return resourceFrom;return 0;}
		}
		///<summary>Maximum resource index to request the appointments data.</summary>
		public int ResourceTo{
			get{if(!isExpanded)return resourceTo;return int.MaxValue;}
		}
		///<summary>Initialize new instance of the RequestAppointmentsEventArgs class.</summary>
		public RequestAppointmentsEventArgs(DateTime dateFrom,DateTime dateTo,int resourceFrom,int resourceTo) {
			this.dateFrom = dateFromEx = dateFrom;
			this.dateTo = dateToEx = dateTo;
			this.resourceFrom = resourceFrom;
			this.resourceTo = resourceTo;
		}
		///<summary>Check the appointment be get from data source.</summary>
		public bool Check(Appointment ap) {
			return BaseCalendar.intersected(DateFrom,DateTo,ap) && ResourceFrom <= ap.ResourceIndex && ap.ResourceIndex < ResourceTo;
		}
		internal bool Contains(RequestAppointmentsEventArgs args) {
			return DateFrom <= args.DateFrom && args.DateTo <= DateTo && ResourceFrom <= args.ResourceFrom && args.ResourceTo <= ResourceTo;
		}
		internal void ExpandTo(DateTime dateFrom,DateTime dateTo) {
			isExpanded = true;
			if(dateFrom < dateFromEx)dateFromEx = dateFrom;
			if(dateTo > dateToEx)dateToEx = dateTo;
		}
	}
}
