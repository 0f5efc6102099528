// Replacement for the Krypton toolkit, written from the add-in's callers alone (no published Krypton source consulted).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace ComponentFactory.Krypton.Navigator
{
    // Shows a tab for each visible page in a bar along its top, with the button specs at the bar's right;
    // the selected page fills the rest. A click on a tab selects its page.
    public class KryptonNavigator : Control, ISupportInitialize
    {
        const int BarHeight = 30;
        readonly System.Windows.Forms.Panel bar = new System.Windows.Forms.Panel { Dock = DockStyle.Top, Height = BarHeight, Padding = new Padding(0, 3, 2, 3) };
        readonly ToolTip tips = new ToolTip();
        KryptonPage selectedPage;

        public KryptonNavigator()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            BackColor = Color.Transparent;
            bar.BackColor = Color.Transparent;
            bar.Paint += PaintTabs;
            bar.MouseDown += (s, e) =>
            {
                foreach (var (page, tab) in Tabs())
                    if (tab.Contains(e.Location)) SelectedPage = page;
            };
            Controls.Add(bar);
            Pages = new KryptonPageCollection(AddPage);
            Button = new NavigatorButton(spec => bar.Controls.Add(spec.CreateButton(tips)));
        }

        public event EventHandler SelectedPageChanged;

        public KryptonPageCollection Pages { get; }
        public NavigatorBar Bar { get; } = new NavigatorBar();
        public NavigatorButton Button { get; }
        public NavigatorPanel Panel { get; } = new NavigatorPanel();
        public bool AllowPageReorder { get; set; }
        public bool AllowTabFocus { get; set; }

        public KryptonPage SelectedPage
        {
            get { return selectedPage; }
            set
            {
                if (value == selectedPage) return;
                selectedPage = value;
                ShowSelected();
                SelectedPageChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public int SelectedIndex { get { return Pages.IndexOf(selectedPage); } set { SelectedPage = Pages[value]; } }

        public void BeginInit() { }
        public void EndInit() { }

        // A hidden selected page hands the selection to the first visible one.
        internal void PageChanged()
        {
            if (selectedPage == null || !selectedPage.Visible) SelectedPage = Pages.FirstOrDefault(p => p.Visible);
            ShowSelected();
        }

        void AddPage(KryptonPage page)
        {
            page.Navigator = this;
            page.Dock = DockStyle.Fill;
            Controls.Add(page);
            bar.SendToBack();
            PageChanged();
        }

        void ShowSelected()
        {
            foreach (KryptonPage page in Pages) page.Show(page == selectedPage);
            bar.Invalidate();
        }

        IEnumerable<(KryptonPage, Rectangle)> Tabs()
        {
            int x = 2;
            foreach (KryptonPage page in Pages.Where(p => p.Visible))
            {
                int width = TextRenderer.MeasureText(page.Text, Font).Width + 16;
                yield return (page, new Rectangle(x, 4, width, BarHeight - 4));
                x += width + 2;
            }
        }

        void PaintTabs(object sender, PaintEventArgs e)
        {
            foreach (var (page, tab) in Tabs())
            {
                using (var b = new SolidBrush(page == selectedPage ? page.BackColor : SystemColors.Control)) e.Graphics.FillRectangle(b, tab);
                e.Graphics.DrawRectangle(SystemPens.ControlDark, tab.X, tab.Y, tab.Width, tab.Height);
                TextRenderer.DrawText(e.Graphics, page.Text, Font, tab, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
        }
    }

    // A page of a navigator. Visible says whether the navigator offers the page; the page itself shows while selected.
    public class KryptonPage : System.Windows.Forms.Panel, ISupportInitialize
    {
        bool visible = true;
        internal KryptonNavigator Navigator;

        public KryptonPage() { BackColor = SystemColors.Window; }

        public new bool Visible { get { return visible; } set { visible = value; Navigator?.PageChanged(); } }
        public int Flags { get; set; }
        public bool LastVisibleSet { get; set; }
        public Size AutoHiddenSlideSize { get; set; }
        public string ToolTipTitle { get; set; }
        public string UniqueName { get; set; }

        public void BeginInit() { }
        public void EndInit() { }

        internal void Show(bool shown) { base.Visible = shown; }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            Navigator?.Invalidate(true);
        }
    }

    public class KryptonPageCollection : Collection<KryptonPage>
    {
        readonly Action<KryptonPage> added;

        internal KryptonPageCollection(Action<KryptonPage> added) { this.added = added; }

        public void AddRange(KryptonPage[] pages)
        {
            foreach (KryptonPage page in pages) Add(page);
        }

        protected override void InsertItem(int index, KryptonPage item)
        {
            base.InsertItem(index, item);
            added(item);
        }
    }

    public class NavigatorBar
    {
        public Size ItemMaximumSize { get; set; }
        public TabBorderStyle TabBorderStyle { get; set; }
    }

    // ButtonSpecs show at the right of the navigator's bar.
    public class NavigatorButton
    {
        internal NavigatorButton(Action<ButtonSpecNavigator> added) { ButtonSpecs = new ButtonSpecCollection<ButtonSpecNavigator>(added); }

        public ButtonDisplayLogic ButtonDisplayLogic { get; set; }
        public ButtonSpecCollection<ButtonSpecNavigator> ButtonSpecs { get; }
        public ButtonDisplay CloseButtonDisplay { get; set; }
    }

    public class NavigatorPanel
    {
        public PaletteBackStyle PanelBackStyle { get; set; }
    }
}
