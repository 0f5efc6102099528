/*
 * Two custom window messages, each tied to a receiver handle, pass their wParam to a task panes
 * manager: one reports a region close-button click, the other asks it to check whether the Word
 * view may have changed. Dispose clears the manager reference, and after that incoming messages
 * are ignored.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using ObroVik.Extensions;

namespace ObroVik.WD {
	internal class RegionCloseButtonClickMessage : CustomWindowMessage {
		private OBDELIXWordTaskPanesManager formsManager = null;

		public RegionCloseButtonClickMessage(IntPtr receiverHandle, OBDELIXWordTaskPanesManager formsManager)
			: base(receiverHandle) {
			this.formsManager = formsManager;
		}

		public override void Dispose() {
			this.formsManager = null;
			base.Dispose();
		}

		/// <summary>
		/// lParam is unused, and the result is zero whether or not the call reached the manager.
		/// </summary>
		public override IntPtr ProcessMessage(IntPtr wParam, IntPtr lParam) {
			if (this.formsManager != null) {
				this.formsManager.DoRegionCloseButtonClick(wParam);
				return IntPtr.Zero;
			}

			return IntPtr.Zero;
		}

		/// <summary>
		/// The name is the enum member's ToString, so renaming that member changes the returned
		/// string.
		/// </summary>
		protected override string GetMessageName() {
			return SubclassMessages.msgObdelixCloseButtonClick.ToString();
		}
	}

	internal class MayBeViewWasChangedMessage : CustomWindowMessage {
		private OBDELIXWordTaskPanesManager formsManager = null;

		public MayBeViewWasChangedMessage(IntPtr receiverHandle, OBDELIXWordTaskPanesManager formsManager)
			: base(receiverHandle) {
			this.formsManager = formsManager;
		}

		public override void Dispose() {
			this.formsManager = null;
			base.Dispose();
		}

		public override IntPtr ProcessMessage(IntPtr wParam, IntPtr lParam) {
			if (this.formsManager != null) {
				this.formsManager.DoCheckMayBeViewWasChangedMessage(wParam);
				return IntPtr.Zero;
			}

			return IntPtr.Zero;
		}

		protected override string GetMessageName() {
			return SubclassMessages.msgMayBeWordViewWasChanged.ToString();
		}
	}
}
