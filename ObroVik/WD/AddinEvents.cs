/*
 * Relays add-in lifecycle callbacks (initialize, startup complete, begin shutdown, finalize) to
 * the task panes manager given at construction, which does the actual work.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using ObroVik.WD;

namespace ObroVik.WD {
	internal class AddinEvents: IDisposable{
		private OBDELIXWordTaskPanesManager eventsHandler = null;
		public AddinEvents(OBDELIXWordTaskPanesManager eventsHandler) {
			this.eventsHandler = eventsHandler;
		}

		/// <summary>
		/// Each relay checks the manager first, so events raised after Dispose are silently ignored
		/// rather than throwing.
		/// </summary>
		private void AddinInitialize(object sender, EventArgs e){
			if (eventsHandler!=null)
			{
				eventsHandler.DoAddinInitialize(sender,e);
			}
		}
		private void AddinStartupComplete(object sender, EventArgs e){
			if (eventsHandler!=null)
			{
				eventsHandler.DoAddinStartupComplete(sender,e);
			}
		}
		private void AddinFinalize(object sender, EventArgs e){
			if (eventsHandler!=null)
			{
				eventsHandler.DoAddinFinalize(sender,e);
			}
		}
		private void AddinBeginShutdown(object sender, EventArgs e){
			if (eventsHandler!=null)
			{
				eventsHandler.DoAddinBeginShutdown(sender,e);
			}
		}
		private void CTPFactoryAvailable(object ctpFactory) {
			if (eventsHandler!=null)
			{
			}
		}

		#region IDisposable Members

		public void Dispose()
		{
			// Dropping the reference is all disposal does; the manager itself is not disposed
			// here.
			eventsHandler = null;
		}

		#endregion
	}
}
