// Stand-in for Crownwood DotNetMagic's TabPage (outside code that cannot be had): a Windows Forms
// TabPage whose Title is its tab text, ToolTip its tab tooltip, and Selected whether its tab is
// the chosen one.
namespace Crownwood.DotNetMagic.Controls
{
    public class TabPage : System.Windows.Forms.TabPage
    {
        public string Title
        {
            get { return Text; }
            set { Text = value; }
        }

        public string ToolTip
        {
            get { return ToolTipText; }
            set { ToolTipText = value; }
        }

        public bool Selected
        {
            get
            {
                System.Windows.Forms.TabControl owner = Parent as System.Windows.Forms.TabControl;
                return owner != null && owner.SelectedTab == this;
            }
            set
            {
                System.Windows.Forms.TabControl owner = Parent as System.Windows.Forms.TabControl;
                if (value && owner != null)
                    owner.SelectedTab = this;
            }
        }
    }
}
