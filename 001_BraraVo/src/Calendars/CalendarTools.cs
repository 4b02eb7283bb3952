/*
 * Static helpers for the calendar controls: converting dates and spans into integer scroll
 * positions counted from a fixed origin, mapping zoom levels to step lengths, week arithmetic, and
 * small GDI+ routines for borders, gradient fills and an analog clock face. The only state is the
 * origin date, set once in the static constructor, and the private constructor keeps the class
 * from being instantiated. ToDays and ToSec both measure from that origin, so a date before it
 * yields a negative position.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace BraraVo.Calendars {
	///<summary>Helper methods for work calendar controls.</summary>
	public sealed class CalendarTools {
		internal static readonly DateTime ScrollZero;
		/// <summary>
		/// Cosine and sine of 30 degrees, used to place the clock's hour marks at 30 degree steps.
		/// </summary>
		const float cos30 = 0.8660254f;
		const float sin30 = 0.5f;
		static CalendarTools() {
			ScrollZero = new DateTime(2000,1,1);
		}
		private CalendarTools() {
		}
		///<summary>Calc time intervals and its steps for scroll bar.</summary>
		public static TimeSpan CalcMinsResolution(HoursResolutions hres) {
			// Each zoom level maps to the length of one step, e.g. Quart gives 15 minutes;
			// Minutes30 shares Half's value and so its case, and any other value reaches the
			// throw.
			switch(hres) {
			case HoursResolutions.TwoWeeks:return new TimeSpan(14,0,0,0);
			case HoursResolutions.Week:return new TimeSpan(7,0,0,0);
			case HoursResolutions.OneDay:return new TimeSpan(1,0,0,0);
			case HoursResolutions.Twelve:return new TimeSpan(12,0,0);
			case HoursResolutions.Six:return new TimeSpan(6,0,0);
			case HoursResolutions.Four:return new TimeSpan(4,0,0);
			case HoursResolutions.Three:return new TimeSpan(3,0,0);
			case HoursResolutions.Two:return new TimeSpan(2,0,0);
			case HoursResolutions.One:return new TimeSpan(1,0,0);
			case HoursResolutions.Half:return new TimeSpan(0,30,0);
			case HoursResolutions.TwentyMinutes:return new TimeSpan(0,20,0);
			case HoursResolutions.Quart:return new TimeSpan(0,15,0);
			case HoursResolutions.TenMinutes:return new TimeSpan(0,10,0);
			case HoursResolutions.SixMinutes:return new TimeSpan(0,6,0);
			case HoursResolutions.FiveMinutes:return new TimeSpan(0,5,0);
			case HoursResolutions.Minute:return new TimeSpan(0,1,0);
			case HoursResolutions.QuarterMinute:return new TimeSpan(0,0,15);
			case HoursResolutions.Second:return new TimeSpan(0,0,1);
			}
			throw new InvalidOperationException();
		}
		internal static void CheckScroll(ScrollBar scroll,bool enable) {
			// Enabled only when requested and there is something to scroll: the thumb is past the
			// minimum or the page (LargeChange) is smaller than the range; e.g. Minimum 0, Maximum
			// 100, LargeChange 100, Value 0 disables it.
			scroll.Enabled = enable && (scroll.Value > scroll.Minimum || scroll.LargeChange<(scroll.Maximum-scroll.Minimum));
		}
		private static int dark(int c) {
			// Integer division drops a tenth, e.g. 200 becomes 180, while values below 10 stay
			// unchanged; Dark builds an opaque color, so any alpha is lost.
			return c - c / 10;
		}
		internal static Color Dark(Color c) {
			return Color.FromArgb(dark(c.R),dark(c.G),dark(c.B));
		}
		///<summary>Divide TimeSpan.</summary>
		internal static TimeSpan Div(TimeSpan ts,int v) {
			// Tick division truncates toward zero; v of zero throws DivideByZeroException.
			return new TimeSpan(ts.Ticks/v);
		}
		///<summary>Divide TimeSpan.</summary>
		internal static double Div(TimeSpan ts1,TimeSpan ts2,bool restrict) {
			// A zero divisor gives infinity, which restrict clamps, or NaN for zero over zero,
			// which passes through; restrict limits the result to about plus or minus 1073741824.
			double db = ts1.TotalSeconds/ts2.TotalSeconds;
			if(restrict) {
				if(db < int.MinValue / 2) return int.MinValue / 2;
				if(db > int.MaxValue / 2) return int.MaxValue / 2;
			}
			return db;
		}
		///<summary>Draw border 3D.</summary>
		internal static void DrawBorder3D(Graphics g,Rectangle rt) {
			// A dark rectangle two pixels short of the bounds, light lines on its inner top and
			// left, and light lines on the outer bottom and right edges give a sunken look.
			g.DrawRectangle(SystemPens.ControlDark,rt.X,rt.Y,rt.Width-2,rt.Height-2);
			g.DrawLine(SystemPens.ControlLightLight,rt.X+1,rt.Y+1,rt.Right - 3,rt.Y+1);
			g.DrawLine(SystemPens.ControlLightLight,rt.X+1,rt.Y+1,rt.X+1,rt.Bottom-3);
			g.DrawLine(SystemPens.ControlLightLight,rt.X,rt.Bottom - 1,rt.Right-1,rt.Bottom - 1);
			g.DrawLine(SystemPens.ControlLightLight,rt.Right - 1,rt.Y,rt.Right-1,rt.Bottom-1);
		}
		///<summary>Fill Rectangle by gradiend brush.</summary>
		internal static void FillRectangle(Graphics g,Rectangle rt,Color color1,Color color2,bool vertical) {
			if(color1 == color2){
				using(Brush br = new SolidBrush(color1)){
					g.FillRectangle(br,rt);
				}
			}else{
				using(Brush br = new LinearGradientBrush(rt,color1,color2,vertical?LinearGradientMode.Vertical:LinearGradientMode.Horizontal)){
					g.FillRectangle(br,rt);
				}
			}
		}
		internal static DateTime GetMondayDate(DateTime dt) {
			// Sunday counts as the last day of the week, so it goes back six days; otherwise
			// Monday is 1, e.g. a Wednesday (3) goes back two days.
			dt = dt.Date;
			if(dt.DayOfWeek == DayOfWeek.Sunday)
				return dt.AddDays(-6);
			return dt.Date.AddDays(-((int)dt.DayOfWeek-1));
		}
		internal static DateTime GetSundayDate(DateTime dt) {
			dt = dt.Date;
			// Sunday is 0, so a Sunday returns itself.
			return dt.Date.AddDays(-(int)dt.DayOfWeek);
		}
		///<summary>Get week number of the date.</summary>
		internal static int GetWeekNumber(DateTime dt,bool fromMonday) {
			// Zero based: dates in the same week as January 1 give 0; e.g. with fromMonday in a
			// year starting on a Monday, January 10 lies one week-start later and gives 1.
			DateTime ye = new DateTime(dt.Year,1,1);
			ye = fromMonday ? GetMondayDate(ye) : GetSundayDate(ye);
			dt = fromMonday ? GetMondayDate(dt) : GetSundayDate(dt);
			return (int)(dt - ye).TotalDays / 7;
		}
		///<summary>Mul time span.</summary>
		internal static TimeSpan Mul(TimeSpan ts,int v) {
			return new TimeSpan(ts.Ticks*v);
		}
		///<summary>Paint clock by current time.</summary>
		internal static void PaintClock(Graphics g,DateTime time,Rectangle rect) {
			Color bc,fc;
			// Before noon the face uses window colors; afternoon inverts face and marks.
			bool day = time.Hour < 12;
			if(day){
				bc = SystemColors.Window;
				fc = SystemColors.WindowText;
			}else{
				bc = SystemColors.WindowText;
				fc = SystemColors.Window;
			}
			using(Brush brush = new SolidBrush(bc)) {
				using(Pen p1 = new Pen(fc)) {
					using(Pen p2 = new Pen(SystemColors.WindowText,1)) {
						// rl is the radius taken from the height; marks run from the rim inward by
						// rl/4.5 to sz.
						float rl = rect.Height / 2f;
						float sz = rl - rl/4.5f;
						float cx = rect.X+rect.Width/2f;
						float cy = rect.Y+rect.Height/2f;
						float aX = sin30 * rl;
						float bX = sin30 * sz;
						float aY = cos30 * rl;
						float bY = cos30 * sz;
						g.FillPie(brush,rect,0,360);
						// Four axis marks, then eight diagonal ones at 30 and 60 degrees from
						// vertical, give twelve hour marks.
						g.DrawLine(p1,cx,cy - rl,cx,cy - sz);
						g.DrawLine(p1,cx,cy + rl,cx,cy + sz);
						g.DrawLine(p1,cx - rl,cy,cx - sz,cy);
						g.DrawLine(p1,cx + rl,cy,cx + sz,cy);
						g.DrawLine(p1,cx - aX,cy + aY,cx - bX,cy + bY);
						g.DrawLine(p1,cx - aX,cy - aY,cx - bX,cy - bY);
						g.DrawLine(p1,cx + aX,cy + aY,cx + bX,cy + bY);
						g.DrawLine(p1,cx + aX,cy - aY,cx + bX,cy - bY);
						g.DrawLine(p1,cx - aY,cy + aX,cx - bY,cy + bX);
						g.DrawLine(p1,cx - aY,cy - aX,cx - bY,cy - bX);
						g.DrawLine(p1,cx + aY,cy + aX,cx + bY,cy + bX);
						g.DrawLine(p1,cx + aY,cy - aX,cx + bY,cy - bX);
						g.DrawArc(p2,rect,0,360);
						// Angles run clockwise from twelve: 15 minutes gives a quarter turn, Sin 1
						// and Cos 0, pointing right; the half-length hour hand uses a 720-minute
						// cycle, so 3:30 is 210/720 of a turn.
						double mmg = 2 * Math.PI * time.Minute / 60;
						g.DrawLine(p1,cx,cy,cx + (float)Math.Sin(mmg) * rl,cy - (float)Math.Cos(mmg) * rl);
						double hhg = 2 * Math.PI * (60 * time.Hour + time.Minute) / (12 * 60);
						g.DrawLine(p1,cx,cy,cx + (float)Math.Sin(hhg) * rl / 2,cy - (float)Math.Cos(hhg) * rl / 2);
					}
				}
			}
		}
		///<summary>Paint clock by current time.</summary>
		internal static void PaintClock(Graphics g,DateTime time,int x,int y,int size) {
			PaintClock(g,time,new Rectangle(x,y,size,size));
		}
		internal static void SetAlignment(StringFormat sf,ContentAlignment ca) {
			// The first switch picks the vertical placement, the second the horizontal; a value
			// outside the nine leaves that property unchanged.
			switch(ca) {
			case ContentAlignment.TopLeft:
			case ContentAlignment.TopCenter:
			case ContentAlignment.TopRight: sf.LineAlignment = StringAlignment.Near; break;
			case ContentAlignment.MiddleLeft:
			case ContentAlignment.MiddleCenter:
			case ContentAlignment.MiddleRight: sf.LineAlignment = StringAlignment.Center; break;
			case ContentAlignment.BottomLeft:
			case ContentAlignment.BottomCenter:
			case ContentAlignment.BottomRight: sf.LineAlignment = StringAlignment.Far; break;
			}
			switch(ca) {
			case ContentAlignment.TopLeft:
			case ContentAlignment.MiddleLeft:
			case ContentAlignment.BottomLeft: sf.Alignment = StringAlignment.Near; break;
			case ContentAlignment.TopCenter:
			case ContentAlignment.MiddleCenter:
			case ContentAlignment.BottomCenter: sf.Alignment = StringAlignment.Center; break;
			case ContentAlignment.TopRight:
			case ContentAlignment.MiddleRight:
			case ContentAlignment.BottomRight: sf.Alignment = StringAlignment.Far; break;
			}
		}
		internal static int ToDays(DateTime dt) {
			// The cast truncates toward zero, so 1.5 days before the origin gives -1, not -2.
			return (int)(dt - ScrollZero).TotalDays;
		}
		internal static int ToDays(TimeSpan ts) {
			return (int)ts.TotalDays;
		}
		internal static int ToSec(DateTime dt) {
			TimeSpan span = dt - ScrollZero;
			// Clamped to the int range, which covers roughly 68 years either side of the origin.
			long seconds = (long)span.TotalSeconds;
			if(seconds < int.MinValue) return int.MinValue;
			if(seconds > int.MaxValue) return int.MaxValue;
			return (int)seconds;
		}
		internal static int ToSec(TimeSpan ts) {
			// Fractional seconds are truncated, e.g. 90.7 seconds gives 90.
			return (int)ts.TotalSeconds;
		}
	}
}
