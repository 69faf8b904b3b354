' Shows a map image in a picture box and plots track points read from a text file on top of it. A
' file loaded into the text box is parsed line by line into map coordinates. The points are drawn
' onto a new bitmap that becomes the picture box image, and the text can be written back to the
' same path. Two text boxes set the shared marker fields, which the Paint handler uses to draw a
' yellow square. Mouse handlers on the picture box drag the whole window, and the screenshot
' button saves either the drawn bitmap or a screen capture as a JPEG.
Imports System.IO
Public Class Form1
    ''' <summary>
    ''' Written by the draw button's parser for each track line it reads; after a draw they hold the
    ''' last parsed values.
    ''' </summary>
    Dim xcord, ycord As Single
    ''' <summary>
    ''' Marker position typed into the two coordinate text boxes, read by pbox_Paint.
    ''' </summary>
    Dim xcord1, ycord1 As Single
    Dim allfilepath As String
    Dim appPath As String = Application.StartupPath
    Private mouseOffset As Point
    Private isMouseDown As Boolean = False
    Dim chk1 As Boolean

    Public Sub New()
        InitializeComponent()
        ' MouseDown is wired here instead of with Handles, so adding a Handles clause as well
        ' would run the handler twice per press.
        AddHandler pbox.MouseDown, AddressOf pbox_MouseDown
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Open.ShowDialog()
        Dim FP As String = Open.FileName
        ' An empty name leaves the text box and the saved path unchanged.
        If FP = "" Then Exit Sub
        Dim f As New StreamReader(FP)
        Text1.Text = f.ReadToEnd
        Text1.SelectionStart = 0
        ' Button10 writes the text box back to this path, so saving does nothing until a file has
        ' been opened here.
        allfilepath = Open.FileName
        f.Close()
    End Sub

    Private Sub pbox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbox.Click


    End Sub

    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        pbox.Refresh()

    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pbox.BackgroundImage = Image.FromFile(Path.Combine(appPath, "map", "map.jpg"))
    End Sub

    Private Sub pbox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Starts dragging the borderless window by the map; pbox_MouseMove moves it, pbox_MouseUp ends it.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Example: a press at e.X = 10 with pbox.Left = 5 gives an offset of -15, so a screen
            ' X of 200 in pbox_MouseMove puts the form's Left at 185.
            mouseOffset = New Point(-e.X - pbox.Left, -e.Y - pbox.Top)
            isMouseDown = True
            Cursor = Cursors.SizeAll
        End If
    End Sub

    Private Sub pbox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbox.MouseMove
        If isMouseDown Then
            Dim mousePos As Point = Control.MousePosition
            mousePos.Offset(mouseOffset.X, mouseOffset.Y)
            Location = mousePos
        End If
    End Sub

    Private Sub pbox_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbox.MouseUp
        Cursor = Cursors.Default
        If e.Button = Windows.Forms.MouseButtons.Left Then
            isMouseDown = False
        End If
    End Sub

    Private Sub pbox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbox.Paint
        ' chk1 stays False, so the marker is drawn on every paint and a later repaint, such as
        ' Form1_Activated's Refresh, keeps it on the map.
        If chk1 = False Then
            Dim X1, Y1 As Single
            ' Same mapping as the track points: one map pixel is 8 units, and coordinate 0,0 lands
            ' at 381.44,381.44 with Y flipped upward.
            X1 = xcord1 / 8 + 381.44
            Y1 = -ycord1 / 8 + 381.44

            e.Graphics.DrawRectangle(Pens.Yellow, X1, Y1, 2, 2)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drwmap.Click

        Dim g As Bitmap = New Bitmap(pbox.Width, pbox.Height)
        Dim canvas As Graphics = Graphics.FromImage(g)
        Dim st As String = ""
        Dim arr() As String
        For i As Integer = 0 To (Text1.Lines.Length) - 1
            st = Text1.Lines(i)
            If st.Trim = "" Then
            ElseIf i > 0 Then
                ' Fields are split on single spaces, so doubled spaces create empty fields that
                ' change the field count.
                arr = st.Split(" ")

                ' Only the first two fields are read; lines with any other field count are
                ' ignored.
                If arr.Length = 3 Or arr.Length = 4 Then

                    If st.StartsWith("X") Then
                        ' Turns string to single; a line whose fields are not numbers is skipped.
                        If Not (Single.TryParse(arr(0).Remove(0, 1), xcord) AndAlso Single.TryParse(arr(1), ycord)) Then Continue For
                        Dim x0, y0 As Single
                        ' Example: X800 -400 maps to 481.44,431.44, which is drawn in blue with a
                        ' line to 384,384.
                        x0 = xcord / 8 + 381.44
                        y0 = -ycord / 8 + 381.44
                        canvas.DrawRectangle(Pens.Blue, x0, y0, 2, 2)
                        canvas.DrawLine(Pens.Blue, x0, y0, 384, 384) 'canter is at 384,384 cordinate
                    Else
                        ' TryParse reads the number in the current culture's format.
                        If Not (Single.TryParse(arr(0), xcord) AndAlso Single.TryParse(arr(1), ycord)) Then Continue For
                        Dim x, y As Single
                        x = xcord / 8 + 381.44
                        y = -ycord / 8 + 381.44
                        canvas.DrawRectangle(Pens.Red, x, y, 2, 2)

                    End If
                End If

            End If
        Next
        canvas.Dispose()
        ' The track drawn before is no longer shown or saved once the new one replaces it.
        Dim old As Image = pbox.Image
        pbox.Image = g
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Current system date/time value
        Dim TimeOfDay As String() = New String(6) {Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second, Now.Millisecond}
        ' The date parts are joined with no separators or zero padding, so the name's length
        ' varies.
        Dim FileName As String = String.Concat(TimeOfDay)
        FileName = FileName.Replace("/", "")
        Dim filenewname As String = Path.Combine(appPath, "Screen" & FileName & ".jpeg")

        Dim tsrt As Integer
        If wmp.Checked = True Then
            ' Moving the form to a fixed spot and raising it above other windows keeps the capture
            ' from showing anything that covers it.
            Me.Location = New Point(52, 0)
            Me.TopMost = True
            Me.Refresh()
            Dim bm As Bitmap = New Bitmap(pbox.Width, pbox.Height, Imaging.PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(bm)
            ' Copies the screen from the form's top-left corner. The bitmap has the picture box's
            ' size, so any part of Me.Size beyond it is clipped.
            g.CopyFromScreen(Me.Left, Me.Top, 0, 0, Me.Size, CopyPixelOperation.SourceCopy)
            bm.Save(filenewname, System.Drawing.Imaging.ImageFormat.Jpeg)
            g.Dispose()
            bm.Dispose()
            If tm.Checked = True Then
            ElseIf tm.Checked = False Then


                Me.TopMost = False
            End If
            tsrt = 1
        ElseIf wmp.Checked = False Then
            Try
                ' pbox.Image is Nothing until the draw button has run, and the exception that
                ' follows shows the hint.
                pbox.Image.Save(filenewname, System.Drawing.Imaging.ImageFormat.Jpeg)
                tsrt = 1
            Catch ex As Exception
                MessageBox.Show("First draw map then click on it.", "Train Track Editor", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If

        ' tsrt stays 0 when the save failed, so the viewer prompt appears only after a file was
        ' written.
        If tsrt = 1 Then
            If MessageBox.Show("Screen saved successfully! Do you want to see the saved image?", "Train Track Editor", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                Dim p As New Process
                p.StartInfo.FileName = filenewname
                p.Start()
            End If
        End If

    End Sub

    ''' <summary>
    ''' End stops the program at once, without the normal form closing events.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        End
    End Sub

    Private Sub xcordt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles xcordt.KeyPress
        ' Only letters are blocked, so signs, separators and other symbols still reach
        ' TextChanged, which validates them.
        If Char.IsLetter(e.KeyChar) Then
            e.Handled = True
        End If

    End Sub

    Private Sub xcordt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcordt.TextChanged
        Try


            ' An empty box or a lone sign is a partial entry, so it is skipped rather than
            ' converted and raising an error.
            If xcordt.Text = Nothing Or xcordt.Text = "-" Or xcordt.Text = "+" Then
            Else
                chk1 = False
                ' CSng uses the current culture and throws on text such as "1-2", which the Catch
                ' handles.
                xcord1 = CSng(xcordt.Text)
                pbox.Refresh()
            End If
        Catch ex As Exception
            MsgBox("Enter Correct Characters Only.")

            ' Clearing the box raises TextChanged again, and that call takes the empty branch.
            xcordt.Text = ""
            xcord1 = 0.0

        End Try
    End Sub

    Private Sub ycordt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ycordt.KeyPress
        If Char.IsLetter(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub ycordt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ycordt.TextChanged
        Try
            If ycordt.Text = Nothing Or ycordt.Text = "-" Or ycordt.Text = "+" Then
            Else
                chk1 = False
                ycord1 = CSng(ycordt.Text)
                pbox.Refresh()

            End If
        Catch ex As Exception
            MsgBox("Enter Correct Characters Only.")

            ycordt.Text = ""
            ycord1 = 0.0


        End Try
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The load state is kept only in the button caption, so the two branches depend on these
        ' exact strings.
        If Button2.Text = "Unload Map" Then
            pbox.BackgroundImage.Dispose()
            pbox.BackgroundImage = Nothing
            Button2.Text = "Load Map"
        ElseIf Button2.Text = "Load Map" Then
            ' Reloads the same file that Form1_Load uses.
            pbox.BackgroundImage = Image.FromFile(Path.Combine(appPath, "map", "map.jpg"))
            Button2.Text = "Unload Map"
        End If

    End Sub

    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        About.ShowDialog()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If allfilepath <> "" Then
            Dim F As New StreamWriter(allfilepath)
            ' WriteLine adds a line break after the text, so each save appends one more trailing
            ' newline.
            F.WriteLine(Text1.Text)
            F.Flush()
            F.Close()
        End If
    End Sub

    Private Sub tm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tm.CheckedChanged
        If tm.Checked = False Then
            Me.TopMost = False
        ElseIf tm.Checked = True Then
            Me.TopMost = True
            Me.Refresh()
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub yr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub xr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tracks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim cntr As Integer
        For i As Integer = 0 To (Text1.Lines.Length) - 1
            Dim st As String = Text1.Lines(i)
            Dim arr() As String = st.Split(" ")
            If (arr.Length = 4) Then
                cntr += 1
            End If
        Next

        MsgBox(cntr.ToString & " Line(s)")
    End Sub
End Class
