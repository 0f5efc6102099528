// Replacement for the Krypton toolkit, written from the add-in's callers alone (no published Krypton source consulted).
namespace ComponentFactory.Krypton.Toolkit
{
    // The two palette enums number their common names alike, so the callers' conversions by number keep the palette.
    public enum PaletteModeManager { ProfessionalSystem, ProfessionalOffice2003, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black, SparkleBlue, SparkleOrange, SparklePurple }
    public enum PaletteMode { ProfessionalSystem, ProfessionalOffice2003, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black, SparkleBlue, SparkleOrange }

    // Inherit and Solid fill plainly; every other value, named or stored by number, paints a gradient.
    public enum PaletteColorStyle { Inherit, Solid, Linear, GlassTop, GlassBottom, RadialTopLeft, RadialCenter }

    // The callers use these only by number.
    public enum PaletteButtonStyle { }

    public enum LabelStyle { BoldPanel }

    // 0 is the standard button.
    public enum ButtonStyle { LowProfile = 1 }

    // 0 is a plain button.
    public enum PaletteButtonSpecStyle { DropDown = 1, ArrowLeft, ArrowRight }

    public enum PaletteRelativeAlign { Near, Center, Far }

    // 0 places a button spec at the far edge.
    public enum PaletteRelativeEdgeAlign { Near = 1 }

    public enum TabBorderStyle { OneNote }
    public enum PaletteBackStyle { PanelAlternate }
    public enum PaletteTextHint { AntiAlias }
    public enum PaletteTextHotkeyPrefix { None }
}

namespace ComponentFactory.Krypton.Navigator
{
    public enum ButtonDisplay { Hide }
    public enum ButtonDisplayLogic { None }
    public enum PaletteNavButtonSpecStyle { DropDown }
}
