using System;

namespace ObroVik.MSO
{
  public enum OBDELIXOfficeHostApp { ohaWord = 2 }
  public enum OBDELIXOlExplorerItemTypes { olNone = 0 }
  public enum OBDELIXOlInspectorItemTypes { olNone = 0 }
  public enum OBDELIXMsoButtonStyle { obdelixMsoButtonIconAndCaption = 3 }
  public enum OBDELIXRibbonXBoxStyle { obdelixXBoxStyleVertical = 1 }
  public enum OBDELIXRibbonXControlSize { obdelixXControlSizeLarge = 1 }
  [Flags] public enum OBDELIXRibbons { obdelixWordDocument = 1048576 }
}
