using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace BraraVo.Calendars {
	///<summary>Provides data for custom paint of the calendar headers.</summary>
	[ComVisible(true)]
	public class PaintLabelEventArgs:EventArgs{
		internal DateTime date;
		private readonly Graphics g;
		private bool userPaint;
		///<summary>Specifies the date dor paint the calendar header. If it is more then DateTime.MinValue then new day painted.</summary>
		public DateTime Date{
			get{return date;}
		}
		///<summary>Specifies the Graphics object for paint client are.</summary>
		public Graphics Graphics{
			get{return g;}
		}
		///<summary>Specifies the flag for change calendar painting mechanism. If true then painting holded by user else the calendar control paints.</summary>
		public bool UserPaint {
			get { return userPaint; }
			set { userPaint = value; }
		}
		///<summary>Initialize new instance of the PaintLabelEventArgs class.</summary>
		public PaintLabelEventArgs(Graphics g){
			date = DateTime.MinValue;
			this.g = g;
		}
	}
}
