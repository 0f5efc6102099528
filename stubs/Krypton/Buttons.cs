// Replacement for the Krypton toolkit, written from the add-in's callers alone (no published Krypton source consulted).
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    // A WinForms button: AcceptButton/CancelButton, and DialogResult sets the form's before Click is raised.
    public class KryptonButton : Button
    {
        ButtonStyle buttonStyle;

        public KryptonButton()
        {
            Values = new ContentValues(this, () => Image, SetImage);
            StateCommon = new PaletteState(Invalidate);
            StateNormal = new PaletteState(Invalidate);
            StatePressed = new PaletteState(Invalidate);
            StateTracking = new PaletteState(Invalidate);
        }

        public ContentValues Values { get; }
        public PaletteState StateCommon { get; }
        public PaletteState StateNormal { get; }
        public PaletteState StatePressed { get; }
        public PaletteState StateTracking { get; }

        // LowProfile is a flat button without border over its parent's background.
        public ButtonStyle ButtonStyle
        {
            get { return buttonStyle; }
            set
            {
                buttonStyle = value;
                bool low = value == ButtonStyle.LowProfile;
                FlatStyle = low ? FlatStyle.Flat : FlatStyle.Standard;
                FlatAppearance.BorderSize = low ? 0 : 1;
                BackColor = low ? Color.Transparent : Color.Empty;
            }
        }

        // The image goes before the text, with StateNormal's ImageColorMap shown as its ImageColorTo.
        void SetImage(Image value)
        {
            PaletteImage map = StateNormal.Content.Image;
            if (value != null && !map.ImageColorMap.IsEmpty)
            {
                var bitmap = new Bitmap(value.Width, value.Height);
                var attributes = new ImageAttributes();
                attributes.SetRemapTable(new[] { new ColorMap { OldColor = map.ImageColorMap, NewColor = map.ImageColorTo } });
                using (Graphics g = Graphics.FromImage(bitmap))
                    g.DrawImage(value, new Rectangle(0, 0, value.Width, value.Height), 0, 0, value.Width, value.Height, GraphicsUnit.Pixel, attributes);
                value = bitmap;
            }
            Image = value;
            TextImageRelation = TextImageRelation.ImageBeforeText;
        }
    }

    // A button with a drop-down arrow at its right: a click on the arrow raises DropDown and opens ContextMenuStrip below.
    public class KryptonDropButton : KryptonButton
    {
        const int ArrowWidth = 16;
        bool onArrow;

        public KryptonDropButton() { Padding = new Padding(0, 0, ArrowWidth, 0); }

        public event EventHandler DropDown;

        // Kept apart from Control.ContextMenuStrip, so a right click does not open it.
        public new ContextMenuStrip ContextMenuStrip { get; set; }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            onArrow = e.X >= Width - ArrowWidth;
            base.OnMouseUp(e);
        }

        protected override void OnClick(EventArgs e)
        {
            bool arrow = onArrow;
            onArrow = false;
            if (!arrow)
            {
                base.OnClick(e);
                return;
            }
            DropDown?.Invoke(this, EventArgs.Empty);
            ContextMenuStrip?.Show(this, new Point(0, Height));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int x = Width - ArrowWidth, y = Height / 2;
            e.Graphics.DrawLine(SystemPens.ControlDark, x, 4, x, Height - 5);
            e.Graphics.FillPolygon(SystemBrushes.ControlText, new[] { new Point(x + 4, y - 2), new Point(x + 12, y - 2), new Point(x + 8, y + 2) });
        }
    }

    // A button that picks SelectedColor in a colour dialog and shows it in a bar along its bottom.
    public class KryptonColorButton : KryptonButton
    {
        Color selectedColor;

        public event EventHandler<ColorEventArgs> SelectedColorChanged;

        public bool Splitter { get; set; }
        public ColorButtonStrings Strings { get; } = new ColorButtonStrings();

        public Color SelectedColor
        {
            get { return selectedColor; }
            set
            {
                if (value == selectedColor) return;
                selectedColor = value;
                Invalidate();
                SelectedColorChanged?.Invoke(this, new ColorEventArgs(value));
            }
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            using (var dialog = new ColorDialog { Color = selectedColor })
                if (dialog.ShowDialog(FindForm()) == DialogResult.OK) SelectedColor = dialog.Color;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            using (var b = new SolidBrush(selectedColor)) e.Graphics.FillRectangle(b, 4, Height - 5, Width - 8, 3);
        }
    }

    public class ColorButtonStrings
    {
        public string MoreColors { get; set; }
        public string NoColor { get; set; }
        public string RecentColors { get; set; }
        public string StandardColors { get; set; }
        public string ThemeColors { get; set; }
    }

    public class KryptonCheckBox : CheckBox
    {
        public KryptonCheckBox()
        {
            AutoSize = true;
            BackColor = Color.Transparent;
            Values = new ContentValues(this, () => Image, v => Image = v);
        }

        public ContentValues Values { get; }
    }

    public class KryptonRadioButton : RadioButton
    {
        public KryptonRadioButton()
        {
            AutoSize = true;
            BackColor = Color.Transparent;
            Values = new ContentValues(this, () => Image, v => Image = v);
        }

        public ContentValues Values { get; }
    }

    // A button shown beside its owner (docked at the owner's near or far edge): a click raises Click, then opens
    // ContextMenuStrip below the button. It shows Image and Text, and an arrow for the DropDown/ArrowLeft/ArrowRight types.
    public class ButtonSpec : Component
    {
        Image image;
        string text = "", toolTipBody = "";
        bool visible = true;
        PaletteRelativeEdgeAlign edge;
        PaletteButtonSpecStyle type;
        Button button;
        ToolTip tips;
        ContextMenuStrip menu;

        public event EventHandler Click;

        public Image Image { get { return image; } set { image = value; Refresh(); } }
        public string Text { get { return text; } set { text = value ?? ""; Refresh(); } }
        public bool Visible { get { return visible; } set { visible = value; Refresh(); } }
        public string ToolTipBody { get { return toolTipBody; } set { toolTipBody = value ?? ""; Refresh(); } }
        public PaletteRelativeEdgeAlign Edge { get { return edge; } set { edge = value; Refresh(); } }
        public PaletteButtonSpecStyle Type { get { return type; } set { type = value; Refresh(); } }
        public PaletteButtonStyle Style { get; set; }
        public LabelStyle ToolTipStyle { get; set; }
        public string UniqueName { get; set; }
        // Closed once an item's handlers have run: Mono leaves it open when a handler showed a modal dialog.
        public ContextMenuStrip ContextMenuStrip
        {
            get { return menu; }
            set { menu = value; if (value != null) value.ItemClicked += (s, e) => value.Close(ToolStripDropDownCloseReason.ItemClicked); }
        }

        // The owner adds the button to its controls; tips (or null) shows ToolTipBody.
        internal Button CreateButton(ToolTip tips)
        {
            this.tips = tips;
            button = new Button { FlatStyle = FlatStyle.Flat, TabStop = false, TextImageRelation = TextImageRelation.ImageBeforeText };
            button.FlatAppearance.BorderSize = 0;
            button.Click += (s, e) =>
            {
                Click?.Invoke(this, e);
                ContextMenuStrip?.Show(button, new Point(0, button.Height));
            };
            Refresh();
            return button;
        }

        void Refresh()
        {
            if (button == null) return;
            string arrow = type == PaletteButtonSpecStyle.DropDown ? "▾" : type == PaletteButtonSpecStyle.ArrowLeft ? "◂" : type == PaletteButtonSpecStyle.ArrowRight ? "▸" : "";
            button.Text = (text + " " + arrow).Trim();
            button.Image = image;
            button.Width = (button.Text == "" ? 0 : TextRenderer.MeasureText(button.Text, button.Font).Width) + (image == null ? 0 : Math.Max(image.Width, 16) + 2) + 8;
            button.Dock = edge == PaletteRelativeEdgeAlign.Near ? DockStyle.Left : DockStyle.Right;
            button.Visible = visible;
            tips?.SetToolTip(button, toolTipBody);
        }
    }

    public class ButtonSpecAny : ButtonSpec { }

    // Button specs of an owner, which shows each one added.
    public class ButtonSpecCollection<T> : Collection<T> where T : ButtonSpec
    {
        readonly Action<T> added;

        internal ButtonSpecCollection(Action<T> added) { this.added = added; }

        public void AddRange(T[] specs)
        {
            foreach (T spec in specs) Add(spec);
        }

        protected override void InsertItem(int index, T item)
        {
            base.InsertItem(index, item);
            added(item);
        }
    }
}

namespace ComponentFactory.Krypton.Navigator
{
    public class ButtonSpecNavigator : Toolkit.ButtonSpec
    {
        public PaletteNavButtonSpecStyle TypeRestricted { get; set; }
    }
}
