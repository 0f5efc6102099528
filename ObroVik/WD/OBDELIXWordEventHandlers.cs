using System.Runtime.InteropServices;

namespace ObroVik.WD
{
	/// <summary>Handles the event raised when the <see cref="OBDELIXWordTaskPanesManager"/> is initialized.</summary>
	[ComVisible(false)]
	public delegate void OBDELIXInitializeEventHandler(object sender, OBDELIXInitializeEventArgs e);

	/// <summary>Handles the event raised when an error occurs in the <see cref="OBDELIXWordTaskPanesManager"/>.</summary>
	[ComVisible(false)]
	public delegate void OBDELIXErrorEventHandler(object sender, OBDELIXErrorEventArgs e);

	/// <summary>Handles the event raised before a task pane is shown.</summary>
	[ComVisible(false)]
	public delegate void OBDELIXBeforeTaskPaneShowEventHandler(object sender, OBDELIXBeforeTaskPaneShowEventArgs e);

	/// <summary>Handles the event raised when a task pane gets the focus.</summary>
	[ComVisible(false)]
	public delegate void OBDELIXEnterEventHandler(object sender, OBDELIXEnterEventArgs e);

	/// <summary>Handles the event raised when a task pane loses the focus.</summary>
	[ComVisible(false)]
	public delegate void OBDELIXLeaveEventHandler(object sender, OBDELIXLeaveEventArgs e);

	/// <summary>Handles the event raised when a message posted by OBDELIXPostMessage arrives.</summary>
	[ComVisible(false)]
	public delegate void OBDELIXPostMessageReceivedEventHandler(object sender, OBDELIXPostMessageReceivedEventArgs e);

	/// <summary>Handles the event raised when the close button of a task pane is clicked.</summary>
	[ComVisible(false)]
	public delegate void OBDELIXCloseButtonClickEventHandler(object sender, OBDELIXCloseButtonClickEventArgs e);
}
