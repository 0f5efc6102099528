using System;

namespace ObroVik.WD
{
	/// <summary>Where a task pane is docked in the Word window (saved to the registry as its number).</summary>
	public enum OBDELIXWordTaskPanePosition
	{
		Unknown = 0,
		Top = 1,
		Bottom = 2,
		Right = 3,
		Left = 6
	}

	/// <summary>The regions a task pane may be dragged to.</summary>
	[Flags]
	public enum OBDELIXWordAllowedDropPositions
	{
		Unknown = 0,
		Left = 1,
		Right = 2,
		Top = 4,
		Bottom = 8
	}

	/// <summary>The state of a task pane region (the values of ObdelixInternalRegionState).</summary>
	public enum OBDELIXRegionState
	{
		Normal = 1,
		Hidden = 2,
		Minimized = 3
	}

	/// <summary>The border of a task pane region (the values of OBDELIXInternalRegionBorderStyle).</summary>
	public enum OBDELIXRegionBorderStyle
	{
		None = 0,
		FixedSingle = 1
	}

	/// <summary>The splitter of a task pane region (the values of Utils.spltOff / spltStandart).</summary>
	public enum OBDELIXWordSplitter
	{
		None = 0,
		Standard = 1
	}

	internal enum WordDocumentType
	{
		Unknown,
		Standard,
		WordEmailDocument
	}

	internal enum ContextCause
	{
		Unknown,
		WindowActivate
	}

	internal enum EmbeddedFormStates
	{
		Visible,
		Active
	}

	/// <summary>Word's MsoSyncEventType, passed to the DocumentSync event.</summary>
	internal enum OBDELIXSyncEventType
	{
	}
}
