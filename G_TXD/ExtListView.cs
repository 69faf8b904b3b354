using System.Drawing;
using System.Windows.Forms;

namespace G_TXD
{
    /// <summary>
    /// A ListView that shows EmptyMessage in its top left corner while it holds no items.
    /// </summary>
    public class ExtListView : ListView
    {
        private Label emptyLabel = new Label();
        private string emptyMessage = "";

        public ExtListView()
        {
            emptyLabel.AutoSize = true;
            emptyLabel.ForeColor = SystemColors.GrayText;
            emptyLabel.Location = new Point(10, 30);
            Controls.Add(emptyLabel);
        }

        public string EmptyMessage
        {
            get { return emptyMessage; }
            set
            {
                emptyMessage = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Adding or removing items lays the list out again, so the message follows the count.
        /// </summary>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            emptyLabel.Text = Items.Count == 0 ? emptyMessage : "";
        }
    }
}
