using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using Xunit;
using Log = ObroVik.WD.Log;

namespace ObroVik.Tests
{
	public class LogAndColourTests
	{
		private static string[] Lines()
		{
			return Log.GetMessages().Split(new[] { Environment.NewLine }, StringSplitOptions.None);
		}

		[Fact]
		public void IndentNestsMessagesAndNeverGoesBelowZero()
		{
			Log.ClearMessages();
			Log.AddMessage("a");
			Log.AddIndent();
			Log.AddWarning("b");
			Log.RemoveIndent();
			Log.RemoveIndent();
			Log.AddMessage("c");
			string[] lines = Lines();
			Assert.Equal(3, lines.Length);
			Assert.Matches(@"^\S* a$", lines[0]);
			Assert.Matches(@"^\S* {3}Warning: b$", lines[1]);
			Assert.Matches(@"^\S* c$", lines[2]);
		}

		[Fact]
		public void CountOfLastMessagesDropsTheOldest()
		{
			Log.ClearMessages();
			Log.AddMessage("1");
			Log.AddMessage("2");
			Log.AddMessage("3");
			Log.SetCountLastMessages(2);
			Log.AddMessage("4");
			Log.SetCountLastMessages(int.MaxValue);
			string[] lines = Lines();
			Assert.Equal(2, lines.Length);
			Assert.EndsWith(" 3", lines[0]);
			Assert.EndsWith(" 4", lines[1]);
		}

		[Fact]
		public void SaveWritesTheMessages()
		{
			string file = Path.GetTempFileName();
			Log.ClearMessages();
			Log.AddMessage("saved");
			Log.Save(file);
			Assert.Equal(Log.GetMessages(), File.ReadAllText(file));
		}

		[Fact]
		public void EachMessageIsAppendedToTheDefaultFileWhenAsked()
		{
			string file = Path.GetTempFileName();
			Log.LogFileByDefault = file;
			Log.SaveLogToFilebyDefaultAfterAddingEachMessage = true;
			Log.AddMessage("first");
			Log.AddMessage("second");
			Log.SaveLogToFilebyDefaultAfterAddingEachMessage = false;
			Log.AddMessage("third");
			string[] lines = File.ReadAllLines(file);
			Assert.Equal(2, lines.Length);
			Assert.EndsWith(" second", lines[1]);
		}

		[Theory]
		[InlineData("LighterColor", 100, 150, 200, 20, 131, 171, 211)]
		[InlineData("LighterColor", 100, 150, 200, 100, 255, 255, 255)]
		[InlineData("DarkerColor", 100, 150, 200, 20, 80, 120, 160)]
		[InlineData("DarkerColor", 25, 75, 125, 10, 22, 67, 112)]
		public void ColourHelpers(string helper, int r, int g, int b, int percent, int er, int eg, int eb)
		{
			MethodInfo m = typeof(ObroVik.WD.Log).Assembly.GetType("ObroVik.Extensions.Utils").GetMethod(helper, BindingFlags.Static | BindingFlags.NonPublic);
			Color c = (Color)m.Invoke(null, new object[] { Color.FromArgb(r, g, b), percent });
			Assert.Equal(Color.FromArgb(er, eg, eb), c);
		}
	}
}
