// Stand-in for the commercial Infragistics WinForms controls, which can't be had here.
// The text and check editors (on the WinForms TextBox and CheckBox) and the mask mode enum.
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraTextEditor : TextBox
    {
    }

    public class UltraCheckEditor : CheckBox
    {
    }
}

namespace Infragistics.Win.UltraWinMaskedEdit
{
    public enum MaskMode { Raw, IncludeLiterals, IncludePromptChars, IncludeBoth, IncludeLiteralsWithPadding }
}
