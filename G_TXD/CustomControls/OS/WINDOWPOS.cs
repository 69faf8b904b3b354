using System;
using System.Runtime.InteropServices;
namespace CustomControls.OS
{
    #region Structures

    /// <summary>
    /// Sequential layout keeps the field order that Windows expects when this struct is read from a
    /// window message.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct WINDOWPOS
    {
        /// <summary>
        /// handle to Window
        /// </summary>
        public IntPtr hwnd;
        public IntPtr hwndAfter;
        public int x;
        public int y;
        public int cx;
        public int cy;
        /// <summary>
        /// SWP_ flags
        /// </summary>
        public uint flags;
        /// <summary>
        /// Displays the current WINDOWPOS properties as a string
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // The flags are cast to SWP_Flags only to print named flag values; values without a
            // defined name still print as a number.
            return x + ":" + y + ":" + cx + ":" + cy + ":" + ((SWP_Flags)flags).ToString();
        }
    }
    #endregion
}
