// Stand-in for the Infragistics WinForms controls (Infragistics.Win, UltraWinEditors, UltraWinProgressBar,
// Misc), which no registry serves: the controls that parts 014 and 042 use, as Mono's own WinForms controls.
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum UIElementButtonStyle { Default }
}

namespace Infragistics.Win.Misc
{
    public class UltraButton : Button { }
}

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraCheckEditor : CheckBox { }
}

namespace Infragistics.Win.UltraWinProgressBar
{
    public class UltraProgressBar : ProgressBar { }
}
