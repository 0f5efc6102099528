using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	/// <summary>The pane's menu listing the forms of its container; choosing one brings it to the front.</summary>
	internal class ObdelixContextMenu : ContextMenu
	{
		private ObdelixContainerPane pane;

		internal ObdelixContextMenu(ObdelixContainerPane pane)
		{
			this.pane = pane;
		}

		internal void ShowAlign(ObdelixContainerPane control, Point pos, LeftRightAlignment alignment)
		{
			Show(control, pos, alignment);
		}

		internal void UpdateItems(ObdelixContainer container, OBDELIXForm form)
		{
			MenuItems.Clear();
			int current = container.GetIndex(form.FormParam);
			for (int i = 0; i < container.Count; i++)
			{
				MenuItem item = new MenuItem(((ObdelixContainerForm)container[i]).Param.Caption, DoClick);
				item.OwnerDraw = true;
				item.DefaultItem = i == current;
				item.MeasureItem += DoMeasureItem;
				item.DrawItem += DoDrawItem;
				MenuItems.Add(item);
			}
		}

		private void DoClick(object sender, EventArgs e)
		{
			MenuItem item = (MenuItem)sender;
			item.DefaultItem = true;
			pane.ObdelixControl.ObdelixExtract(item.Index);
		}

		private void DoMeasureItem(object sender, MeasureItemEventArgs e)
		{
			e.ItemHeight = pane.TaskMenuItemHeight;
			using (Font font = new Font(SystemInformation.MenuFont, FontStyle.Bold))
				e.ItemWidth = (int)Math.Round(pane.TaskMenuItemHeight * 1.2) + 2 * pane.TaskButtonOffset
					+ TextRenderer.MeasureText(((MenuItem)sender).Text, font).Width;
		}

		private void DoDrawItem(object sender, DrawItemEventArgs e)
		{
			pane.DrawMenuItem(e.Graphics, (MenuItem)sender, e.Bounds, e.State);
		}
	}
}
