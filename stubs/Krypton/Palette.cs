// Replacement for the Krypton toolkit, written from the add-in's callers alone (no published Krypton source consulted).
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    // A background: Color1, or a gradient from Color1 to Color2 at ColorAngle. Each change is reported to the owner.
    public class PaletteBack
    {
        readonly Action changed;
        Color color1, color2;
        float colorAngle;
        PaletteColorStyle colorStyle;

        public PaletteBack(Action changed) { this.changed = changed; }

        public Color Color1 { get { return color1; } set { color1 = value; changed(); } }
        public Color Color2 { get { return color2; } set { color2 = value; changed(); } }
        public float ColorAngle { get { return colorAngle; } set { colorAngle = value; changed(); } }
        public PaletteColorStyle ColorStyle { get { return colorStyle; } set { colorStyle = value; changed(); } }

        // An empty Color1 stands for back, an empty Color2 for Color1.
        internal void Paint(Graphics g, Rectangle r, Color back)
        {
            Color c1 = color1.IsEmpty ? back : color1;
            if (colorStyle == PaletteColorStyle.Inherit || colorStyle == PaletteColorStyle.Solid || r.Width == 0 || r.Height == 0)
            {
                using (var b = new SolidBrush(c1)) g.FillRectangle(b, r);
                return;
            }
            using (var b = new LinearGradientBrush(r, c1, color2.IsEmpty ? c1 : color2, colorAngle)) g.FillRectangle(b, r);
        }
    }

    // The settings of a text ("ShortText").
    public class PaletteText
    {
        readonly Action changed;
        Color color1;
        Font font;
        PaletteRelativeAlign textH;

        public PaletteText(Action changed) { this.changed = changed; }

        public Color Color1 { get { return color1; } set { color1 = value; changed(); } }
        public Font Font { get { return font; } set { font = value; changed(); } }
        public PaletteRelativeAlign TextH { get { return textH; } set { textH = value; changed(); } }
        public PaletteTextHint Hint { get; set; }
        public PaletteTextHotkeyPrefix Prefix { get; set; }
    }

    // ImageColorMap is the colour of an image that shows as ImageColorTo.
    public class PaletteImage
    {
        public Color ImageColorMap { get; set; }
        public Color ImageColorTo { get; set; }
        public PaletteRelativeAlign ImageV { get; set; }
    }

    public class PaletteContent
    {
        public PaletteContent(Action changed) { ShortText = new PaletteText(changed); }

        public Padding Padding { get; set; }
        public PaletteText ShortText { get; }
        public PaletteImage Image { get; } = new PaletteImage();
    }

    public class PaletteState
    {
        public PaletteState(Action changed) : this(new PaletteBack(changed), changed) { }
        internal PaletteState(PaletteBack back, Action changed) { Back = back; Content = new PaletteContent(changed); }

        public PaletteBack Back { get; }
        public PaletteContent Content { get; }
    }

    // A combo box state: the settings of its inner combo box.
    public class PaletteComboState
    {
        public PaletteComboState(Action changed) { ComboBox = new PaletteState(changed); }

        public PaletteState ComboBox { get; }
    }

    // The wrap label's common state sets its Font and ForeColor.
    public class PaletteWrapLabel
    {
        readonly Label owner;
        Font font;
        Color textColor;

        public PaletteWrapLabel(Label owner) { this.owner = owner; }

        public Font Font { get { return font; } set { font = value; if (value != null) owner.Font = value; } }
        public Color TextColor { get { return textColor; } set { textColor = value; if (!value.IsEmpty) owner.ForeColor = value; } }
    }

    // Values of buttons, labels and check boxes: Text and Image show on the control.
    public class ContentValues
    {
        readonly Control owner;
        readonly Func<Image> getImage;
        readonly Action<Image> setImage;

        internal ContentValues(Control owner, Func<Image> getImage, Action<Image> setImage)
        {
            this.owner = owner;
            this.getImage = getImage;
            this.setImage = setImage;
        }

        public string Text { get { return owner.Text; } set { owner.Text = value; } }
        public Image Image { get { return getImage(); } set { setImage(value); } }
    }

    // Heading and Image of a group box caption.
    public class GroupBoxValues
    {
        readonly Action changed;
        string heading = "";
        Image image;

        public GroupBoxValues(Action changed) { this.changed = changed; }

        public string Heading { get { return heading; } set { heading = value; changed(); } }
        public Image Image { get { return image; } set { image = value; changed(); } }
    }

    public class ColorEventArgs : EventArgs
    {
        public ColorEventArgs(Color color) { Color = color; }

        public Color Color { get; }
    }
}
