// Stand-in for the vbWindowsUI control library: the flat controls behave as the plain Windows Forms
// controls they derive from, and VSNetMenuProvider only holds the image list that the main window
// hands it (menu drawing is left to the MenuStrip).
using System.ComponentModel;
using System.Windows.Forms;

namespace vbWindowsUI
{
    public class VSNetMenuProvider : Component
    {
        public VSNetMenuProvider() { }
        public VSNetMenuProvider(IContainer container) { container.Add(this); }
        public ImageList ImageList { get; set; }
    }

    public class FlatComboBox : ComboBox { }

    public class FlatCheckBox : CheckBox { }

    public class FlatRadioButton : RadioButton { }
}
