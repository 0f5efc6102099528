using System.Runtime.InteropServices;

namespace ObroVik.WD
{
	#region OBDELIXAfterTaskPaneHide
	/// <summary>
	/// Represents the method that handles the event raised after a task pane is hidden by the 
	/// <see cref="OBDELIXWordTaskPanesManager"/> class.
	/// </summary>
	[ComVisible(false)]
	public delegate void OBDELIXAfterTaskPaneHideEventHandler(object sender, OBDELIXAfterTaskPaneHideEventArgs e);
	#endregion

	#region OBDELIXAfterTaskPaneShow
	/// <summary>
	/// Represents the method that handles the event raised after a task pane is shown by the 
	/// <see cref="OBDELIXWordTaskPanesManager"/> class.
	/// </summary>
	[ComVisible(false)]
	public delegate void OBDELIXAfterTaskPaneShowEventHandler(object sender, OBDELIXAfterTaskPaneShowEventArgs e);
	#endregion

	#region OBDELIXBeforeTaskPaneInstanceCreate
	/// <summary>
	/// Represents the method that handles the event raised before a task pane instance is created by the 
	/// <see cref="OBDELIXWordTaskPanesManager"/> class.
	/// </summary>
	[ComVisible(false)]
	public delegate void OBDELIXBeforeTaskPaneInstanceCreateEventHandler(object sender, OBDELIXBeforeTaskPaneInstanceCreateEventArgs e);
	#endregion
}
