/*
 * Gives the calendar control a design-time designer whose verb list holds a single "About" verb,
 * built once in the constructor and returned unchanged by Verbs.
 */
using System;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;

namespace BraraVo.Calendars.Design {
	class BaseCalendarDesigner:ControlDesigner{
		private DesignerVerbCollection verbs;
		public override DesignerVerbCollection Verbs {
			get { return verbs; }
		}
		public BaseCalendarDesigner():base() {
			DesignerVerb[] verbs = new DesignerVerb[1];
			verbs[0] = new DesignerVerb("About",new EventHandler(OnAboutClick));
			this.verbs = new DesignerVerbCollection(verbs);
		}
		private void OnAboutClick(object sender,EventArgs e) {
		}
	}
}
