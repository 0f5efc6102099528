/*
 * Tracks which form handle is active and tells forms when they gain or lose that status by sending
 * each one msgObdelixCommand with actFocused and 1 or 0. Setting ActiveFormHandle from A to B
 * sends 0 to A and then 1 to B, skipping either side whose handle is not positive. Setting the
 * same value again sends nothing.
 */
using System;
using System.Windows.Forms;

namespace ObroVik.Extensions {

  internal class OBDELIXCustomHostHook {
    private IntPtr fActiveFormHandle = IntPtr.Zero;
    private bool fIsIMEComposition = false;

    public OBDELIXCustomHostHook() {
    }

    internal void DoFocused(IntPtr handleFocused, bool flagFocused) {
      WindowsAPI.SendMessage(handleFocused, (int)SubclassMessages.msgObdelixCommand, (IntPtr)AddinAction.OBDELIXHook.actFocused, (IntPtr)Convert.ToInt32(flagFocused));
    }

    internal IntPtr ActiveFormHandle {
      get {
        return this.fActiveFormHandle;
      }
      set {
        if (this.fActiveFormHandle != value) {
          if ((int)this.fActiveFormHandle > 0) {
            this.DoFocused(this.fActiveFormHandle, false);
            if ((int)value > 0)
              this.DoFocused(value, true);
          } else if ((int)value > 0) {
            this.DoFocused(value, true);
          }
          this.fActiveFormHandle = value;
        }
      }
    }

    internal bool IsIMEComposition {
      get {
        return this.fIsIMEComposition;
      }
      set {
        if (this.fIsIMEComposition != value)
          this.fIsIMEComposition = value;
      }
    }
   }
}
