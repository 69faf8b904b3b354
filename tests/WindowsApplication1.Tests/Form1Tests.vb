Imports System.IO
Imports System.Reflection
Imports WindowsApplication1

Public Class Form1Tests
    Implements IDisposable
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly f As New Form1()
    Private ReadOnly boxes As New ModalBoxes(f)

    Shared Sub New()
        XDisplay.Hold()
    End Sub

    Public Sub New()
        ' The program reads its map and writes its screen images beside the exe (appPath); here
        ' that is a temporary folder holding the shipped map.
        Directory.CreateDirectory(Path.Combine(dir, "map"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "map", "map.jpg"), Path.Combine(dir, "map", "map.jpg"))
        ' appPath is a private field set when the form is built. It is replaced here before Show
        ' because Form1_Load reads the map from it.
        GetType(Form1).GetField("appPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, dir)
    End Sub

    Private Sub Show()
        f.Show()
        ' DoEvents lets Load and the first paint run before the test continues.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Checks a 3×3 block, because marks drawn at fractional points such as 481.44 may land on the
    ''' next pixel.
    ''' </summary>
    Private Shared Function HasColor(bmp As Bitmap, x As Integer, y As Integer, c As Color) As Boolean
        For dx = 0 To 2
            For dy = 0 To 2
                If bmp.GetPixel(x + dx, y + dy).ToArgb() = c.ToArgb() Then Return True
            Next
        Next
        Return False
    End Function

    Private Sub Raise(target As Control, method As String, args As EventArgs)
        ' Calls the control's protected On method through reflection, raising the event as user
        ' input would.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    <Fact>
    Public Sub StartsWithTheMapAndDrawsXLinesBlueToTheCentreAndOthersRed()
        Show()
        Assert.NotNull(f.pbox.BackgroundImage)
        ' The first line is a header; a line of five fields is not plotted.
        f.Text1.Text = "0 0 0" & vbCrLf & "X800 -400 0" & vbCrLf & "800 800 0 0" & vbCrLf & "0 0 0 0 0"
        f.drwmap.PerformClick()
        Dim bmp = CType(f.pbox.Image, Bitmap)
        Assert.True(HasColor(bmp, 481, 431, Color.Blue))
        ' This pixel lies on the blue line to the centre. At x = 432, t = (481.44 − 432) / 97.44 ≈
        ' 0.507, so y ≈ 431.44 − 0.507 × 47.44 ≈ 407.4.
        Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(432, 407).ToArgb())
        Assert.True(HasColor(bmp, 481, 281, Color.Red))
        ' The header "0 0 0" would land near (381, 381) but is skipped as the first line.
        Assert.False(HasColor(bmp, 381, 381, Color.Red))
    End Sub

    <Fact>
    Public Sub LinesOfThreeOrFourFieldsThatAreNotNumbersAreSkipped()
        Show()
        ' "first red track" has three fields but no numbers, and "Xa b c d" fails to parse, so
        ' only the blue point is drawn.
        f.Text1.Text = "0 0 0" & vbCrLf & "first red track" & vbCrLf & "Xa b c d" & vbCrLf & "X800 -400 0"
        f.drwmap.PerformClick()
        Dim bmp = CType(f.pbox.Image, Bitmap)
        Assert.True(HasColor(bmp, 481, 431, Color.Blue))
        Assert.False(HasColor(bmp, 381, 381, Color.Red))
    End Sub

    <Fact>
    Public Sub TypedCoordinatesDrawTheYellowMarkerAndLettersAreRefused()
        Dim letter As New KeyPressEventArgs("a"c), digit As New KeyPressEventArgs("5"c)
        Raise(f.xcordt, "OnKeyPress", letter)
        Raise(f.ycordt, "OnKeyPress", digit)
        Assert.True(letter.Handled)
        Assert.False(digit.Handled)

        f.xcordt.Text = "800"
        ' A lone "-" is passed over without a message. "-800" then gives y = 800 / 8 + 381.44 =
        ' 481.44.
        f.ycordt.Text = "-"
        f.ycordt.Text = "-800"
        Dim bmp As New Bitmap(768, 768)
        ' DrawToBitmap runs pbox_Paint, so the marker is found even though the form was never
        ' shown.
        f.pbox.DrawToBitmap(bmp, New Rectangle(0, 0, 768, 768))
        Assert.True(HasColor(bmp, 481, 481, Color.Yellow))
        ' A repaint, as when the window is activated or uncovered, keeps the marker.
        bmp = New Bitmap(768, 768)
        f.pbox.DrawToBitmap(bmp, New Rectangle(0, 0, 768, 768))
        Assert.True(HasColor(bmp, 481, 481, Color.Yellow))
        Assert.Empty(boxes.Said)
    End Sub

    <Fact>
    Public Sub BadCoordinateTextIsReportedAndCleared()
        Show()
        ' CSng fails on "1-2". The message appears once, and clearing the box triggers no second
        ' message.
        f.xcordt.Text = "1-2"
        Assert.Equal({"Enter Correct Characters Only."}, boxes.Said)
        Assert.Equal("", f.xcordt.Text)
    End Sub

    <Fact>
    Public Sub SavingTheScreenImageNeedsADrawnTrackUnlessWithMapIsTicked()
        Show()
        ' Answering No keeps the saved image from being opened.
        boxes.Answer = DialogResult.No
        f.Button3.PerformClick()
        Assert.Equal({"First draw map then click on it."}, boxes.Said)
        Assert.Empty(Directory.GetFiles(dir, "Screen*.jpeg"))

        f.drwmap.PerformClick()
        f.Button3.PerformClick()
        Assert.Single(Directory.GetFiles(dir, "Screen*.jpeg"))

        ' File names end in the current millisecond, so the pause keeps the second name different
        ' from the first.
        Threading.Thread.Sleep(5)
        f.wmp.Checked = True
        f.Button3.PerformClick()
        Assert.Equal(New Point(52, 0), f.Location)
        ' TopMost is dropped again because Top Most is not ticked.
        Assert.False(f.TopMost)
        Assert.Equal(2, Directory.GetFiles(dir, "Screen*.jpeg").Length)
        Assert.Equal(2, boxes.Said.Where(Function(s) s.StartsWith("Screen saved successfully!")).Count())
    End Sub

    <Fact>
    Public Sub MapUnloadsAndLoadsAgain()
        Show()
        f.Button2.PerformClick()
        Assert.Null(f.pbox.BackgroundImage)
        Assert.Equal("Load Map", f.Button2.Text)
        f.Button2.PerformClick()
        Assert.Equal(New Size(768, 768), f.pbox.BackgroundImage.Size)
        Assert.Equal("Unload Map", f.Button2.Text)
    End Sub

    <Fact>
    Public Sub OpensEditsSavesAndCountsLines()
        Dim track = Path.Combine(dir, "track.dat")
        File.WriteAllText(track, "header" & vbCrLf & "1 2 3 4" & vbCrLf & "5 6 7")
        Show()
        f.Button10.PerformClick()
        ' The open dialog is dismissed without a choice and appears as DialogForm. Button1 then
        ' reads the preset FileName.
        f.Open.FileName = track
        f.Button1.PerformClick()
        Assert.Equal("header" & vbCrLf & "1 2 3 4" & vbCrLf & "5 6 7", f.Text1.Text)

        f.Text1.Text &= vbCrLf & "8 9 10 11"
        f.Button10.PerformClick()
        Assert.Equal(f.Text1.Text & Environment.NewLine, File.ReadAllText(track))
        f.Button6.PerformClick()
        ' Only "1 2 3 4" and "8 9 10 11" have four fields, so the count is 2.
        Assert.Equal({"DialogForm", "2 Line(s)"}, boxes.Said)
    End Sub

    <Fact>
    Public Sub WindowIsMinimizedDraggedByTheMapKeptOnTopAndShowsAbout()
        ' Xvfb has no window manager to minimize a shown window, so this is checked before it is shown.
        Raise(f.Button9, "OnClick", EventArgs.Empty)
        Assert.Equal(FormWindowState.Minimized, f.WindowState)
        f.WindowState = FormWindowState.Normal
        Show()
        ' pbox sits at the form's origin, so a press at (100, 50) gives an offset of (-100, -50)
        ' from the cursor.
        Raise(f.pbox, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 50, 0))
        Raise(f.pbox, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 100, 50, 0))
        Dim expected = Control.MousePosition
        expected.Offset(-100, -50)
        Assert.Equal(expected, f.Location)
        Raise(f.pbox, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 100, 50, 0))
        f.Location = New Point(5, 5)
        ' After the left button is released, moves no longer shift the window.
        Raise(f.pbox, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 100, 50, 0))
        Assert.Equal(New Point(5, 5), f.Location)

        f.tm.Checked = True
        Assert.True(f.TopMost)
        f.tm.Checked = False
        Assert.False(f.TopMost)
        f.Button4.PerformClick()
        Assert.Equal({"About"}, boxes.Said)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        boxes.Dispose()
        f.Dispose()
        Directory.Delete(dir, True)
    End Sub
End Class
