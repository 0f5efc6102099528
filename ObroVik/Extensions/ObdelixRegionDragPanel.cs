/*
 * Translucent overlay windows: a base form kept out of the taskbar caches its window handle and
 * swaps its window style for clip flags alone, and a derived blue, 40%-opaque panel is placed
 * against a drag container's handle. Each reposition hides the panel, then shows it at the new
 * bounds, neither call taking focus.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace ObroVik.Extensions 
{
internal class ObdelixRegionShadowForm : Form 
{
  IntPtr obdelixHandle = IntPtr.Zero;
  CreateParams createParams = new CreateParams();

  internal ObdelixRegionShadowForm()
  {
    ShowInTaskbar =false; 
  }

  public IntPtr ObdelixHandle
  {
    get 
    {
      // Reading Handle forces window creation, so the first access creates the window; later calls
      // return the cached value.
      if (obdelixHandle == IntPtr.Zero)
        obdelixHandle = this.Handle;
      return  obdelixHandle;
    }
  }

  protected override CreateParams CreateParams 
  {
    get
    {
      createParams = base.CreateParams;
      // The style is assigned rather than OR-ed, so any caption or border bits from the base are
      // dropped.
      createParams.Style = 0x06000000; //WS_CLIPSIBLINGS and WS_CLIPCHILDREN
      return createParams;
    }
  }
}


internal class ObdelixRegionDragPanel: ObdelixRegionShadowForm 
{
  private ObdelixRegionDragContainer dragContainer= null;

  public ObdelixRegionDragPanel(ObdelixRegionDragContainer AContainer) 
  {
    dragContainer = AContainer;
    this.BackColor = Color.FromArgb(77, 122, 209);
    Opacity = 0.4;
  }

  internal void SetPosition(int ALeft, 
    int ATop, int AWidth, int AHeight) 
  {
    // The hide step passes NOMOVE, so its zero coordinates are ignored; the show step then applies
    // the requested bounds.
    WindowsAPI.SetWindowPosAndRestoreStyle(ObdelixHandle, dragContainer.ObdelixHandle, 0, 0, 
      0, 0, (int) (ObdelixUnsafeNativeMethods.SWP.HIDEWINDOW | 
      ObdelixUnsafeNativeMethods.SWP.NOACTIVATE | 
      ObdelixUnsafeNativeMethods.SWP.NOMOVE));
    WindowsAPI.SetWindowPosAndRestoreStyle(ObdelixHandle, dragContainer.ObdelixHandle, ALeft, 
      ATop, AWidth, AHeight, 
      (int) (ObdelixUnsafeNativeMethods.SWP.SHOWWINDOW | 
      ObdelixUnsafeNativeMethods.SWP.NOACTIVATE));
  }
}
}
