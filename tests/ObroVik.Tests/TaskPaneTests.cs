using System;
using System.Collections.Generic;
using System.Reflection;
using Extensibility;
using ObroVik.MSO;
using ObroVik.WD;
using Xunit;
using Item = ObroVik.WD.OBDELIXWordTaskPanesCollectionItem;
using Pos = ObroVik.WD.OBDELIXWordTaskPanePosition;
using Drop = ObroVik.WD.OBDELIXWordAllowedDropPositions;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ObroVik.Tests
{
	public class TaskPaneTests
	{
		// The manager with the items, owned by a module that the host has connected (host null: not Word).
		private static OBDELIXWordTaskPanesManager Start(object host, params Item[] items)
		{
			OBDELIXWordTaskPanesManager manager = new OBDELIXWordTaskPanesManager();
			manager.OBDELIXError += (s, e) => e.Handled = true;
			foreach (Item item in items) manager.Items.Add(item);
			OBDELIXAddinModule module = new OBDELIXAddinModule();
			manager.SetOwner(module);
			Array custom = new object[0];
			module.OnConnection(host, ext_ConnectMode.ext_cm_Startup, new Microsoft.Office.Core.COMAddIn(), ref custom);
			return manager;
		}

		[Theory]
		[InlineData(Pos.Top, Drop.Top)]
		[InlineData(Pos.Bottom, Drop.Bottom)]
		[InlineData(Pos.Right, Drop.Right)]
		[InlineData(Pos.Left, Drop.Left)]
		[InlineData(Pos.Unknown, Drop.Unknown)]
		public void DragDropAddsCurrentPositionAndForcesHeader(Pos position, Drop expected)
		{
			Item item = new Item { Position = position };
			Assert.Equal(Drop.Unknown, item.AllowedDropPositions);
			item.IsDragDropAllowed = true;
			Assert.Equal(expected, item.AllowedDropPositions);
			item.AlwaysShowHeader = false;
			Assert.True(item.AlwaysShowHeader);
		}

		[Fact]
		public void AllowedDropPositionsKeepEveryPositionTakenWhileDragDropIsAllowed()
		{
			Item item = new Item { IsDragDropAllowed = true, Position = Pos.Left, AllowedDropPositions = Drop.Top };
			Assert.Equal(Drop.Top | Drop.Left, item.AllowedDropPositions);
			item.Position = Pos.Bottom;
			Assert.Equal(Drop.Top | Drop.Left | Drop.Bottom, item.AllowedDropPositions);
		}

		[Theory]
		[InlineData(true, OBDELIXRegionState.Hidden, OBDELIXRegionState.Hidden, false)]
		[InlineData(false, OBDELIXRegionState.Hidden, OBDELIXRegionState.Minimized, true)]
		[InlineData(true, OBDELIXRegionState.Minimized, OBDELIXRegionState.Minimized, true)]
		public void DefaultRegionStateRules(bool hiddenAllowed, OBDELIXRegionState state, OBDELIXRegionState expected, bool header)
		{
			Item item = new Item { IsHiddenStateAllowed = hiddenAllowed, DefaultRegionState = state };
			Assert.Equal(expected, item.DefaultRegionState);
			Assert.Equal(header, item.AlwaysShowHeader);
		}

		[Fact]
		public void DisallowingHiddenStateMinimizesAHiddenDefault()
		{
			Item item = new Item { DefaultRegionState = OBDELIXRegionState.Hidden, IsHiddenStateAllowed = false };
			Assert.Equal(OBDELIXRegionState.Minimized, item.DefaultRegionState);
		}

		[Fact]
		public void CollectionTracksItemsUntilTheyOrTheManagerAreDisposed()
		{
			Item a = new Item(), b = new Item();
			OBDELIXWordTaskPanesCollection items;
			using (OBDELIXWordTaskPanesManager manager = new OBDELIXWordTaskPanesManager())
			{
				items = manager.Items;
				items.Add(a);
				items.Add(a);
				items.Add(b);
				Assert.Equal(2, items.Count);
				Assert.Same(items, b.Collection);
				a.Dispose();
				Assert.Null(a.Collection);
				Assert.Equal(0, items.IndexOf(b));
			}
			Assert.Equal(0, items.Count);
			Assert.Null(b.Collection);
		}

		[Fact]
		public void DragDropPositionIsSavedAndLoadedNextSession()
		{
			Item first = new Item { IsDragDropAllowed = true }, second = new Item();
			using (Start(null, first, second))
			{
				first.Position = Pos.Left;
				second.Position = Pos.Right;
			}
			first = new Item { IsDragDropAllowed = true };
			second = new Item { IsDragDropAllowed = true };
			using (Start(new Word.Application(), first, second))
			{
				Assert.Equal(Pos.Left, first.Position);
				Assert.Equal(Pos.Unknown, second.Position);
			}
		}

		// The manager's drag-and-drop mappings are reached only from window messages (Windows), hence reflection.
		private static object Call(OBDELIXWordTaskPanesManager manager, string name, params object[] args)
		{
			return typeof(OBDELIXWordTaskPanesManager).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(manager, args);
		}

		private static object Internal(string enumType, string value)
		{
			return Enum.Parse(typeof(OBDELIXWordTaskPanesManager).Assembly.GetType("ObroVik.Extensions." + enumType), value);
		}

		[Theory]
		[InlineData(Pos.Top, "Top")]
		[InlineData(Pos.Bottom, "Bottom")]
		[InlineData(Pos.Right, "Right")]
		[InlineData(Pos.Left, "Left")]
		public void PositionLayoutAndDropChecksAgree(Pos position, string layout)
		{
			using (OBDELIXWordTaskPanesManager manager = new OBDELIXWordTaskPanesManager())
			{
				Item item = new Item { Position = position };
				object itemLayout = Call(manager, "GetObdelixLayout", item, Internal("ObdelixItemType", "WDDocument"));
				Assert.Equal(layout, itemLayout.ToString());
				Assert.Equal(position, Call(manager, "GetPosition", Internal("ObdelixItemType", "WDMain"), itemLayout));
				Assert.False((bool)Call(manager, "CheckAllowedDropPosition", item, itemLayout));
				item.AllowedDropPositions = (Drop.Left | Drop.Right | Drop.Top | Drop.Bottom) & ~(Drop)Enum.Parse(typeof(Drop), layout);
				Assert.False((bool)Call(manager, "CheckAllowedDropPosition", item, itemLayout));
				item.IsDragDropAllowed = true;
				Assert.True((bool)Call(manager, "CheckAllowedDropPosition", item, itemLayout));
			}
		}

		[Fact]
		public void UnmappedPositionsAndLayouts()
		{
			using (OBDELIXWordTaskPanesManager manager = new OBDELIXWordTaskPanesManager())
			{
				Assert.Throws<TargetInvocationException>(() => Call(manager, "GetObdelixLayout", new Item(), Internal("ObdelixItemType", "WDDocument")));
				Assert.Equal(Pos.Unknown, Call(manager, "GetPosition", Internal("ObdelixItemType", "WDMain"), Internal("OBDELIXWindowLayout", "Client")));
			}
		}

		[Fact]
		public void ErrorsReachOBDELIXErrorOfTheLiveManager()
		{
			List<object> seen = new List<object>();
			using (OBDELIXWordTaskPanesManager old = new OBDELIXWordTaskPanesManager())
				old.OBDELIXError += (s, e) => { seen.Add(s); e.Handled = true; };
			using (OBDELIXWordTaskPanesManager manager = new OBDELIXWordTaskPanesManager())
			{
				Exception error = null;
				manager.OBDELIXError += (s, e) => { seen.Add(s); error = e.Exception; e.Handled = true; };
				manager.SetOwner(null);
				Assert.Equal(new object[] { manager }, seen);
				Assert.IsType<ArgumentException>(error);
				Assert.Contains("OBDELIXWordTaskPanesManager.SetOwner: " + error.Message, ObroVik.WD.Log.GetMessages());
			}
		}

		[Fact]
		public void WithoutAManagerErrorsGoToTheCaller()
		{
			Assert.Throws<NullReferenceException>(() => new Item().ShowTaskPane());
		}
	}
}
