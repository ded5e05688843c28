// Stand-in for vbWindowsUI's FlatComboBox (no package to be had here): a combo box drawn flat.
using System.Windows.Forms;

namespace vbWindowsUI
{
    public class FlatComboBox : ComboBox
    {
        public FlatComboBox()
        {
            FlatStyle = FlatStyle.Flat;
        }
    }
}
