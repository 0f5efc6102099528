using System;
using System.Collections;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	/// <summary>A message the receiver window dispatches: its id is the ObdelixMessage that GetMessageName names.</summary>
	internal abstract class CustomWindowMessage : IDisposable
	{
		protected IntPtr receiverHandle;

		protected CustomWindowMessage(IntPtr receiverHandle)
		{
			this.receiverHandle = receiverHandle;
		}

		internal int MessageId
		{
			get { return (int)Enum.Parse(typeof(ObdelixMessage), GetMessageName()); }
		}

		public abstract IntPtr ProcessMessage(IntPtr wParam, IntPtr lParam);

		protected abstract string GetMessageName();

		public virtual void Dispose()
		{
			receiverHandle = IntPtr.Zero;
		}
	}

	/// <summary>
	/// A hidden window that receives the posted custom messages and hands each to its registered handler
	/// (a Control rather than a bare NativeWindow, whose handle Mono cannot destroy).
	/// </summary>
	internal class ADXXReceiverWindow : Control
	{
		private Hashtable messages = new Hashtable();

		internal ADXXReceiverWindow(string caption)
		{
			Text = caption;
			CreateHandle();
		}

		internal void AddReceiverCustomMessage(CustomWindowMessage message)
		{
			messages[message.MessageId] = message;
		}

		protected override void WndProc(ref Message m)
		{
			CustomWindowMessage message = (CustomWindowMessage)messages[m.Msg];
			if (message != null)
				m.Result = message.ProcessMessage(m.WParam, m.LParam);
			else
				base.WndProc(ref m);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				foreach (CustomWindowMessage message in messages.Values)
					message.Dispose();
				messages.Clear();
			}
			base.Dispose(disposing);
		}
	}
}
