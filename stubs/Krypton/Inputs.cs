// Replacement for the Krypton toolkit, written from the add-in's callers alone (no published Krypton source consulted).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    // A label that sizes itself to its text by default; StateNormal's text settings win over StateCommon's.
    public class KryptonLabel : Label
    {
        public KryptonLabel()
        {
            AutoSize = true;
            BackColor = Color.Transparent;
            ImageAlign = ContentAlignment.MiddleLeft;
            TextAlign = ContentAlignment.MiddleLeft;
            Values = new ContentValues(this, () => Image, v => Image = v);
            StateCommon = new PaletteContent(ApplyText);
            StateNormal = new PaletteContent(ApplyText);
        }

        public ContentValues Values { get; }
        public PaletteContent StateCommon { get; }
        public PaletteContent StateNormal { get; }

        void ApplyText()
        {
            PaletteText n = StateNormal.ShortText, c = StateCommon.ShortText;
            Color color = n.Color1.IsEmpty ? c.Color1 : n.Color1;
            if (!color.IsEmpty) ForeColor = color;
            Font font = n.Font ?? c.Font;
            if (font != null) Font = font;
            PaletteRelativeAlign h = n.TextH != PaletteRelativeAlign.Near ? n.TextH : c.TextH;
            TextAlign = h == PaletteRelativeAlign.Center ? ContentAlignment.MiddleCenter : h == PaletteRelativeAlign.Far ? ContentAlignment.MiddleRight : ContentAlignment.MiddleLeft;
        }
    }

    // A label that sizes itself to its text by default, wrapping it at MaximumSize's width.
    public class KryptonWrapLabel : Label
    {
        public KryptonWrapLabel()
        {
            AutoSize = true;
            BackColor = Color.Transparent;
            StateCommon = new PaletteWrapLabel(this);
        }

        public PaletteWrapLabel StateCommon { get; }
    }

    // A WinForms TextBox (the TextBox property) inside; it shows StateActive's back colour while it has the focus.
    public class KryptonTextBox : Control
    {
        bool alwaysActive;

        public KryptonTextBox()
        {
            TabStop = false;
            TextBox = new TextBox { Dock = DockStyle.Fill };
            Controls.Add(TextBox);
            StateActive = new PaletteState(ApplyBack);
            StateNormal = new PaletteState(ApplyBack);
            TextBox.TextChanged += (s, e) => OnTextChanged(e);
            TextBox.GotFocus += (s, e) => ApplyBack();
            TextBox.LostFocus += (s, e) => ApplyBack();
        }

        public TextBox TextBox { get; }
        public PaletteState StateActive { get; }
        public PaletteState StateNormal { get; }
        public bool AlwaysActive { get { return alwaysActive; } set { alwaysActive = value; ApplyBack(); } }
        public bool UseMnemonic { get; set; }
        public bool WordWrap { get { return TextBox.WordWrap; } set { TextBox.WordWrap = value; } }
        public override string Text { get { return TextBox.Text; } set { TextBox.Text = value; } }
        public int SelectionStart { get { return TextBox.SelectionStart; } set { TextBox.SelectionStart = value; } }
        public int SelectionLength { get { return TextBox.SelectionLength; } set { TextBox.SelectionLength = value; } }

        public void SelectAll() { TextBox.SelectAll(); }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            TextBox.Focus();
        }

        void ApplyBack()
        {
            Color c = alwaysActive || TextBox.Focused ? StateActive.Back.Color1 : Color.Empty;
            if (c.IsEmpty) c = StateNormal.Back.Color1;
            TextBox.BackColor = c.IsEmpty ? SystemColors.Window : c;
        }
    }

    // A WinForms ComboBox (the ComboBox property, inside a holder panel) with its button specs docked beside it;
    // it shows StateActive's back colour while it has the focus, its own BackColor nowhere. Events are raised with
    // this control as sender.
    public class KryptonComboBox : Control, ISupportInitialize
    {
        readonly ToolTip tips = new ToolTip();

        public KryptonComboBox()
        {
            TabStop = false;
            ComboBox = new ComboBox { Dock = DockStyle.Fill };
            var holder = new Panel { Dock = DockStyle.Fill, BackColor = SystemColors.Window };
            holder.Controls.Add(ComboBox);
            Controls.Add(holder);
            StateActive = new PaletteComboState(ApplyBack);
            StateNormal = new PaletteComboState(ApplyBack);
            ButtonSpecs = new ButtonSpecCollection<ButtonSpecAny>(spec =>
            {
                Button button = spec.CreateButton(AllowButtonSpecToolTips ? tips : null);
                button.BackColor = SystemColors.Control;
                Controls.Add(button);
            });
            ComboBox.DropDown += (s, e) => DropDown?.Invoke(this, e);
            ComboBox.SelectedIndexChanged += (s, e) => SelectedIndexChanged?.Invoke(this, e);
            ComboBox.GotFocus += (s, e) => ApplyBack();
            ComboBox.LostFocus += (s, e) => ApplyBack();
        }

        public event EventHandler DropDown;
        public event EventHandler SelectedIndexChanged;

        public ComboBox ComboBox { get; }
        public ButtonSpecCollection<ButtonSpecAny> ButtonSpecs { get; }
        public bool AllowButtonSpecToolTips { get; set; }
        public PaletteComboState StateActive { get; }
        public PaletteComboState StateNormal { get; }
        public ComboBox.ObjectCollection Items { get { return ComboBox.Items; } }
        public int SelectedIndex { get { return ComboBox.SelectedIndex; } set { ComboBox.SelectedIndex = value; } }
        public object SelectedItem { get { return ComboBox.SelectedItem; } set { ComboBox.SelectedItem = value; } }
        public override string Text { get { return ComboBox.Text; } set { ComboBox.Text = value; } }
        public ComboBoxStyle DropDownStyle { get { return ComboBox.DropDownStyle; } set { ComboBox.DropDownStyle = value; } }
        public int DropDownWidth { get { return ComboBox.DropDownWidth; } set { ComboBox.DropDownWidth = value; } }

        public void SelectAll() { ComboBox.SelectAll(); }
        public void BeginInit() { }
        public void EndInit() { }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            ComboBox.Focus();
        }

        void ApplyBack()
        {
            Color c = ComboBox.Focused ? StateActive.ComboBox.Back.Color1 : Color.Empty;
            if (c.IsEmpty) c = StateNormal.ComboBox.Back.Color1;
            ComboBox.BackColor = c.IsEmpty ? SystemColors.Window : c;
        }
    }

    // A combo box item; its text is ShortText.
    public class KryptonListItem
    {
        public KryptonListItem(string shortText) { ShortText = shortText; }

        public string ShortText { get; set; }
        public Image Image { get; set; }

        public override string ToString() { return ShortText; }
    }

    public class KryptonContextMenuHeading
    {
        public string ExtraText { get; set; }
        public string Text { get; set; }
    }

    public class KryptonContextMenuItems { }
}
