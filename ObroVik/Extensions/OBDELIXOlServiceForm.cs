/*
 * Specializes OBDELIXForm for Client layout. The overrides supply the helper objects, nudge the
 * position for one host version, draw no border, and lock window updates only on older hosts.
 */
using System;
using System.Windows.Forms;

namespace ObroVik.Extensions {
  internal class OBDELIXOlServiceForm : OBDELIXForm {
        public OBDELIXOlServiceForm()
            : base() {
            using (LogIndent li = new LogIndent("OBDELIXOlServiceForm")) {
                this.fIsClientLayout = true;
                this.fObdelixLayout = OBDELIXWindowLayout.Client;
            }
        }

        internal override void CreateObdelixObjectInstances() {
            this.fFormRegion = new ObdelixFormRegion(this);
            this.fTheme = new ObdelixTheme();
            this.fAppWindow = new ObdelixAppWindow(this);
            this.fContainer = new ObdelixContainer(this);
            // fContainer must already exist here because the pane is built from it.
            this.fContainerPane = new ObdelixContainerPaneOL(this.fContainer);
        }

        internal override void OffsetFormPosition(OBDELIXWindowLayout layout) {
            // Applies only for host version 11, inspector windows and items other than
            // olResultItem in Client layout. The form and the app window move up one pixel and the
            // app window's cy grows by one, so y 100 becomes 99.
            if (this.fHostVersion == 11 && this.IsInspector() && this.fItemType != OlItemType.olResultItem) {
                if (this.ObdelixLayout == OBDELIXWindowLayout.Client) {
                    this.ScreenPos.y--;
                    this.AppWindow.ScreenPos.y--;
                    this.AppWindow.ScreenPos.cy++;
                }
            }
        }

        internal override void DrawBorder() {

        }

        internal override bool ObdelixLockWindowUpdate(IntPtr HwndLock) {
            // Below host version 14 this calls APILockWindowUpdate; from 14 on, nothing is locked
            // and true is returned.
            if (this.fHostVersion < 14)
                return WindowsAPI.APILockWindowUpdate(HwndLock);
            else
                return true;
        }
    }

}
