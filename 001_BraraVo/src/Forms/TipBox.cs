/*
 * Shows a tooltip-style popup for a screen rectangle that the caller reports through MouseMove. A
 * 10 ms timer polls the mouse; after it has rested inside the rectangle for 500 ms, a borderless
 * topmost form fades in. The form fades out when the mouse leaves or the tip is dismissed, and
 * then the timer and form are disposed. All state lives in the TipBox instance, and the private
 * form reads its text, font and bounds from it through SetInfo.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace BraraVo.Forms {
	public class TipBox {
		private class TipBoxForm : Form {
			public bool ForceClose;
			public TipBoxForm() {
				FormBorderStyle = FormBorderStyle.None;
				StartPosition = FormStartPosition.Manual;
				ShowInTaskbar = false;
				TopMost = true;
				BackColor = SystemColors.Info;
				MinimumSize = new Size(0, 0);
			}
			protected override void OnMouseDown(MouseEventArgs e) {
				base.OnMouseDown(e);
				ForceClose = true;
			}
			protected override void OnPaint(PaintEventArgs e) {
				base.OnPaint(e);
				e.Graphics.DrawRectangle(SystemPens.InfoText, 0, 0, Width - 1, Height - 1);
				e.Graphics.DrawString(Text,Font,SystemBrushes.WindowText ,new Rectangle(1,2,Width-2,Height-4));
			}
			public  void SetInfo(TipBox tipBox) {
				using(Graphics g = CreateGraphics()){
					Text = tipBox.text;
					Font = tipBox.font;
					Location = tipBox.rt.Location;
					// Text wraps at the hovered width but at no less than 100 px; the form gets 5
					// px of padding yet is never smaller than the rectangle.
					SizeF size = g.MeasureString(Text, Font, Math.Max(tipBox.rt.Width, 100));
					SizeF roundedSize = size.ToSize();
					Width = Math.Max((int)roundedSize.Width + 5, tipBox.rt.Width);
					Height = Math.Max((int)roundedSize.Height + 5, tipBox.rt.Height);
					Rectangle rt = Bounds;
					Rectangle sc = SystemInformation.VirtualScreen;
					// If the form spills past the virtual screen, it is moved back inside, first
					// horizontally and then vertically.
					if(rt.Left < sc.Left)
						Left = sc.Left;
					else if(rt.Right > sc.Right) {
						Left = sc.Right - rt.Width;
					}
					if(rt.Top < sc.Top)
						Top = sc.Top;
					else if(rt.Bottom > sc.Bottom) {
						Top = sc.Bottom - rt.Height;
					}
					ForceClose = false;
				}
			}
		}
		private  Timer timer;
		private  TipBoxForm tipForm;
		private bool inside;
		private bool visible;
		private  Rectangle rt;
		private System.Drawing.Rectangle rtInvalid;
		private string text;
		private  Font font;
		private  DateTime delayTime,keepTime;
		private int opacity;
		private Point mousePoint;
		class ControlLocker :IDisposable{
			const int WM_SETREDRAW = 11;
			readonly Control control;
			[DllImport("user32", EntryPoint = "SendMessage")]
			public static extern int SendMessage(IntPtr hWnd, int msg, int wParam, int lParam);
			public ControlLocker(Control control) {
				if(control != null&&control.IsHandleCreated){
					this.control = control;
					// WM_SETREDRAW with 0 stops the window from repainting, and Dispose sends 1 to
					// resume; nothing is sent if no handle exists yet.
					SendMessage(control.Handle, WM_SETREDRAW, 0, 0);
				}else
					this.control = null;
			}
			void IDisposable.Dispose() {
				if(control != null)
					SendMessage(control.Handle, WM_SETREDRAW, 1, 0);
			}
		}
		public TipBox() {
		}
		private void checkTimer() {
			Point p = Control.MousePosition;
			// Leaving the rectangle clears any earlier dismissal, so the tip can show again on
			// return.
			inside = rt.Contains(p);
			if(!inside) {
				rtInvalid = Rectangle.Empty;
			}
			// Any mouse movement restarts the 500 ms delay while no tip is shown; a shown tip that
			// no longer covers the rectangle's corner is flagged to close.
			if(mousePoint != p) {
				mousePoint = p;
				if(tipForm == null) {
					delayTime = DateTime.Now;
				}
				else {
					if(!tipForm.Bounds.Contains(rt.Location))
						tipForm.ForceClose = true;
				}
			}
			if(inside && timer == null) {
				timer = new Timer();
				timer.Interval = 10;
				timer.Tick += new EventHandler(timer_Tick);
				timer.Start();
			}
			// The tip should be visible only when the mouse is inside, the delay has passed and
			// this rectangle has not been dismissed.
			visible = inside && DateTime.Now > delayTime.AddMilliseconds(500) && rt != rtInvalid;
		}
		public void MouseMove() {
			rtInvalid = Rectangle.Empty;
		}
		public void MouseMove(Rectangle rt,string text,Font font) {
			rt.Inflate(1, 1);
			// The rectangle is grown by one pixel before the comparison, so a repeated call for
			// the same area keeps the running delay.
			bool same = this.rt == rt;
			this.rt = rt;
			this.text = text;
			this.font = font;
			if(!same) {
				if(tipForm == null) {
					delayTime = DateTime.Now;
				}
				else {
					keepTime = DateTime.Now;
					tipForm.SetInfo(this);
				}
			}
			checkTimer();
		}
		private void timer_Tick(object sender,EventArgs e) {
			checkTimer();
			if(tipForm !=null&& tipForm.ForceClose) {
				// Close requests within 500 ms of the tip moving to a new rectangle are ignored;
				// later ones mark the current rectangle as dismissed.
				if(DateTime.Now > keepTime.AddMilliseconds(500))
					rtInvalid = rt;
				else
					tipForm.ForceClose = false;
			}
			if(visible) {
				// Fading in goes 25, 50, 75, 100 percent on successive ticks.
				if(opacity < 100)
					opacity += 25;
				if(tipForm == null) {
					Form f = Form.ActiveForm;
					using(new ControlLocker(f)) {
						tipForm = new TipBoxForm();
						tipForm.SetInfo(this);
						tipForm.Opacity = opacity / 100.0;
						tipForm.Show();
						if(f != null)
							f.Select();
					}
				}
				else {
					if(tipForm.Opacity != 1.0)
						tipForm.Opacity = opacity / 100.0;
				}
			}
			else {
				if(!inside || rtInvalid == rt) {
					if(opacity > 0) {
						// Fading out drops 10 points per tick, so from 100 it takes ten ticks; the
						// tick after reaching zero disposes the timer and form.
						opacity -= 10;
						if(opacity < 0)
							opacity = 0;
						tipForm.Opacity = opacity / 100.0;
					}
					else {
						timer.Dispose();
						timer = null;
						if(tipForm != null) {
							tipForm.Dispose();
							tipForm = null;
						}
					}
				}
			}
		}
	}
}
