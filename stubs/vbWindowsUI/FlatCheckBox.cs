// Stand-in for vbWindowsUI's FlatCheckBox (no package to be had here): a check box drawn flat.
using System.Windows.Forms;

namespace vbWindowsUI
{
    public class FlatCheckBox : CheckBox
    {
        public FlatCheckBox()
        {
            FlatStyle = FlatStyle.Flat;
        }
    }
}
