namespace G_TXD
{
    public partial class frmMain
    {
        /// <summary>
        /// The program's version, shown in the status bar at start and in the about box.
        /// </summary>
        private const string version = "1.0";
    }
}
