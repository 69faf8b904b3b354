' The test hosts that open windows share xvfb-run's display, which resets when its last client
' leaves and refuses a host that connects meanwhile. Before its first window a host waits until
' the display takes a connection, and keeps that one open so that the display cannot reset under it.
Friend Module XDisplay
    <Runtime.InteropServices.DllImport("libX11")>
    Private Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function

    Private held As IntPtr

    Public Sub Hold()
        Dim tries As Integer
        Do While held = IntPtr.Zero AndAlso tries < 50 AndAlso Environment.GetEnvironmentVariable("DISPLAY") IsNot Nothing
            held = XOpenDisplay(IntPtr.Zero)
            If held = IntPtr.Zero Then Threading.Thread.Sleep(100)
            tries += 1
        Loop
    End Sub
End Module
