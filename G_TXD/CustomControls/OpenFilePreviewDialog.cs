using System;
using System.Windows.Forms;

namespace CustomControls
{
    /// <summary>
    /// The open-file dialog of the add window: OpenDialog is set up by the caller and read after
    /// ShowDialog returns.
    /// </summary>
    public class OpenFilePreviewDialog : IDisposable
    {
        private OpenFileDialog openDialog = new OpenFileDialog();

        public OpenFileDialog OpenDialog
        {
            get { return openDialog; }
        }

        public DialogResult ShowDialog()
        {
            return openDialog.ShowDialog();
        }

        public void Dispose()
        {
            openDialog.Dispose();
        }
    }
}
