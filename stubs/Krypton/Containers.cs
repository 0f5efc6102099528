// Replacement for the Krypton toolkit, written from the add-in's callers alone (no published Krypton source consulted).
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class KryptonForm : Form
    {
        public PaletteMode PaletteMode { get; set; }
        public string TextExtra { get; set; }

        // Hiding a modal form ends its ShowDialog as on Windows; Mono does so only with a DialogResult, else its owner stays disabled.
        protected override void SetVisibleCore(bool value)
        {
            if (!value && Modal && DialogResult == DialogResult.None) DialogResult = DialogResult.Cancel;
            base.SetVisibleCore(value);
        }
    }

    public class KryptonManager : Component
    {
        static PaletteModeManager globalPaletteMode;

        public KryptonManager(IContainer container) { container.Add(this); }

        // One palette for the whole program, whichever manager sets it.
        public PaletteModeManager GlobalPaletteMode { get { return globalPaletteMode; } set { globalPaletteMode = value; } }
    }

    // A panel painted from StateNormal, or from StateCommon while StateNormal's ColorStyle is Inherit.
    public class KryptonPanel : Panel, ISupportInitialize
    {
        public KryptonPanel()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            StateCommon = new PaletteBack(Invalidate);
            StateNormal = new PaletteBack(Invalidate);
        }

        public PaletteBack StateCommon { get; }
        public PaletteBack StateNormal { get; }

        public void BeginInit() { }
        public void EndInit() { }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            base.OnPaintBackground(e);
            (StateNormal.ColorStyle != PaletteColorStyle.Inherit ? StateNormal : StateCommon).Paint(e.Graphics, ClientRectangle, BackColor);
        }
    }

    // A framed panel under a caption of Values.Image and Values.Heading; its back states are those of Panel.
    public class KryptonGroupBox : Control, ISupportInitialize
    {
        const int CaptionHeight = 22;

        public KryptonGroupBox()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            BackColor = Color.Transparent;
            Panel = new KryptonPanel();
            Controls.Add(Panel);
            StateCommon = new PaletteState(Panel.StateCommon, Invalidate);
            StateNormal = new PaletteState(Panel.StateNormal, Invalidate);
            Values = new GroupBoxValues(Invalidate);
        }

        public KryptonPanel Panel { get; }
        public LabelStyle CaptionStyle { get; set; }
        public PaletteMode PaletteMode { get; set; }
        public GroupBoxValues Values { get; }
        public PaletteState StateCommon { get; }
        public PaletteState StateNormal { get; }

        public void BeginInit() { }
        public void EndInit() { }

        protected override void OnLayout(LayoutEventArgs e)
        {
            Panel.SetBounds(1, CaptionHeight, Width - 2, Height - CaptionHeight - 1);
            base.OnLayout(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int x = 6;
            if (Values.Image != null)
            {
                e.Graphics.DrawImage(Values.Image, new Rectangle(x, (CaptionHeight - 16) / 2, 16, 16));
                x += 20;
            }
            using (var f = new Font(Font, CaptionStyle == LabelStyle.BoldPanel ? FontStyle.Bold : FontStyle.Regular))
                TextRenderer.DrawText(e.Graphics, Values.Heading, f, new Rectangle(x, 0, Width - x, CaptionHeight), ForeColor,
                    TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1);
        }
    }

    public class KryptonHeaderGroup : Control
    {
        public PaletteMode PaletteMode { get; set; }
    }
}
