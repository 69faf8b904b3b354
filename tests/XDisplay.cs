using System;
using System.Runtime.InteropServices;
using System.Threading;

/// <summary>
/// The test hosts that open windows share xvfb-run's display, which resets when its last client
/// leaves and refuses a host that connects meanwhile. Before its first window a host waits until
/// the display takes a connection, and keeps that one open so that the display cannot reset under it.
/// </summary>
static class XDisplay
{
    [DllImport("libX11")]
    private static extern IntPtr XOpenDisplay(IntPtr name);

    private static IntPtr held;

    public static void Hold()
    {
        for (int tries = 0; held == IntPtr.Zero && tries < 50 && Environment.GetEnvironmentVariable("DISPLAY") != null; tries++)
        {
            held = XOpenDisplay(IntPtr.Zero);
            if (held == IntPtr.Zero)
                Thread.Sleep(100);
        }
    }
}
