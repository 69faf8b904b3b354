' The editor as its user runs it: Form1 shown, its load thread fed with node files made here, the
' edit dialogs and the node map driven from a timer that ticks inside their modal loops.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance works in its own temporary folder; Dispose removes it with everything the
    ''' loads and writes left in it.
    ''' </summary>
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "p1t" & Guid.NewGuid().ToString("N"))
    Private ReadOnly boxes As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks from the message loop of the thread that runs it. It therefore
    ''' still fires inside a dialog's ShowDialog loop and while WaitFor pumps with DoEvents.
    ''' </summary>
    Private ReadOnly ticker As New Timer With {.Interval = 50}
    Private dlgAct As Action
    Private dlg As Form
    Private since As Stopwatch

    Shared Sub New()
        XDisplay.Hold()
    End Sub

    Public Sub New()
        IO.Directory.CreateDirectory(dir)
        AddHandler ticker.Tick, AddressOf Tick
        ' The ticker runs for the whole test. Dispose stops it before the folder is deleted.
        ticker.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ticker.Stop()
        IO.Directory.Delete(dir, True)
    End Sub

    ' Message boxes are closed and their text kept (Mono holds it in msgbox_text); the awaited
    ' dialog gets its action once; any modal window still open 10 seconds on is closed.
    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' The open-form list is copied first because closing a form changes Application.OpenForms
        ' while it is being walked.
        For Each fm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If fm.GetType().Name = "MessageBoxForm" Then
                ' Texts are appended in the order the boxes appear, so tests compare the whole
                ' list, e.g. two "Wrong entry" boxes.
                boxes.Add(CStr(fm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fm)))
                fm.Close()
            ElseIf fm.Modal AndAlso since IsNot Nothing AndAlso since.Elapsed.TotalSeconds > 10 Then
                fm.Close()
            End If
        Next
        ' The action runs only once the awaited dialog is visible, that is, after its ShowDialog
        ' has started. dlgAct is cleared before the call so that a tick inside the action's own
        ' modal loop, such as a message box from btnOK, cannot run it twice.
        If dlgAct IsNot Nothing AndAlso dlg.Visible Then
            Dim a = dlgAct
            dlgAct = Nothing
            a()
        End If
    End Sub

    ''' <summary>
    ''' Call this before the click that opens the dialog. ShowDialog blocks until the action closes
    ''' it, so nothing after the click runs sooner.
    ''' </summary>
    Private Sub WhenShown(ByVal frm As Form, ByVal act As Action)
        dlg = frm
        dlgAct = act
        since = Stopwatch.StartNew()
    End Sub

    ''' <summary>
    ''' Keeps this thread's messages flowing while the load thread works. It returns False after 20
    ''' seconds, and callers assert on that result.
    ''' </summary>
    Private Shared Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until done()
            If sw.Elapsed.TotalSeconds > 20 Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Return True
    End Function

    ' A node file as Module1 lays it out: five counts, then the records. Node i of 1a and 1b
    ' together lies at (-1400 + 10 i, -2050) in area 10, whose square starts at (-1500, -2250).
    Private Shared Function MakeDat(ByVal n1a As Integer, ByVal n1b As Integer, ByVal n2 As Integer, ByVal n3 As Integer) As Byte()
        Dim ms As New IO.MemoryStream
        Dim w As New IO.BinaryWriter(ms)
        ' The counts are written as Integers, 4 bytes each, so the header is 20 bytes: section 1
        ' total, 1a, 1b, 2, then 3.
        For Each c In {n1a + n1b, n1a, n1b, n2, n3}
            w.Write(c)
        Next
        For i = 0 To n1a + n1b - 1
            ' Each section-1 record is 28 bytes. X is at offset 8 and Y at 10, both stored times 8
            ' as Shorts. The area Short is at 18. The six bytes at 22 hold flags 1 to 4 in their
            ' last four.
            w.Write(CShort(i)) : w.Write(CShort(-i)) : w.Write(70000 + i)
            w.Write(CShort((-1400 + 10 * i) * 8)) : w.Write(CShort(-2050 * 8)) : w.Write(CShort(12))
            w.Write(CShort(7)) : w.Write(CShort(i)) : w.Write(CShort(10)) : w.Write(CShort(i))
            w.Write(New Byte() {2, 1, 5, CByte(128 + i), &HAA, &HFF})
        Next
        ' Each section-2 record is 14 bytes: four bytes ending in i, area 10, node id i, then six
        ' bytes ending in i.
        For i = 0 To n2 - 1
            w.Write(New Byte() {1, 2, 3, CByte(i)}) : w.Write(CShort(10)) : w.Write(CShort(i))
            w.Write(New Byte() {10, 11, 12, 13, 14, CByte(i)})
        Next
        For i = 0 To n3 - 1 : w.Write(CShort(10)) : w.Write(CShort(i)) : Next
        ' &HFFFF is an Integer literal, so this block is 192 four-byte words, written between the
        ' section-3 pairs and the section-5 Shorts.
        For i = 0 To 191 : w.Write(&HFFFF) : Next
        For i = 0 To n3 - 1 : w.Write(CShort(-i)) : Next
        ' One byte per section-3 entry, so entry 2 reads back as 22.
        For i = 0 To n3 - 1 : w.Write(CByte(20 + i)) : Next
        Return ms.ToArray()
    End Function

    ' What Open does after its file dialog, on a new main window; waits for the load or its error.
    Private Function Open(ByVal data As Byte(), Optional ByVal f As Form1 = Nothing) As Form1
        If f Is Nothing Then
            f = New Form1()
            f.Show()
        End If
        ' Each open gets its own file.
        Dim path = IO.Path.Combine(dir, "nodes" & IO.Directory.GetFiles(dir).Length & ".dat")
        IO.File.WriteAllBytes(path, data)
        ' Clearing the status text and the flag first stops an Error or a success left by the
        ' previous load from ending the wait at once.
        f.StatusBarPanel2.Text = ""
        blnDecompiled = False
        strDir = path
        ' blnRestart is set last, after strDir, because the load thread reads strDir as soon as it
        ' sees the flag.
        blnRestart = True
        Assert.True(WaitFor(Function() blnDecompiled OrElse f.StatusBarPanel2.Text.StartsWith("Error")))
        Return f
    End Function

    ' What Write file does after its file dialog.
    Private Function WriteOut() As Byte()
        strFout = IO.Path.Combine(dir, "out.dat")
        ' blnCompiled is reset before blnRestartC so the wait sees only this write finish. Every
        ' write goes to the same out.dat.
        blnCompiled = False
        blnRestartC = True
        Assert.True(WaitFor(Function() blnCompiled))
        Return IO.File.ReadAllBytes(strFout)
    End Function

    <Fact>
    Public Sub OpenFillsTheSectionsAndShowsTheCounts()
        Dim f = Open(MakeDat(2, 1, 2, 3))
        Assert.Same(f, Form1.DefInstance)
        ' Label4 shows the five header counts, one per line.
        Assert.Equal("Section 1: 3" & vbNewLine & "Section 1a: 2" & vbNewLine & "Section 1b: 1" & vbNewLine & "Section 2: 2" & vbNewLine & "Section 3/5/6: 3", f.Label4.Text)
        ' Record 1 of 1a is node 1, whose X was stored as (-1400 + 10) × 8.
        Assert.Equal(-1390 * 8, CInt(typarrSect1a(1).dblX))
        Assert.Equal(70002, typarrSect1b(0).lngUnk3)
        Assert.Equal(&H82, CInt(typarrSect1b(0).bytFlags2))
        Assert.Equal(1, CInt(typarrSect2(1).lngNodeID))
        Assert.Equal(-2, CInt(typarrSect5(2).lngUnk))
        Assert.Equal(22, CInt(typarrSect6(2).lngLinkLength))
        Assert.Equal(-1500, nsqNode.lngLB_x)
        ' Expected steps: one per section-1 node (3), one per section-2 record (2), and three per
        ' section-3 count (3 × 3), giving 14.
        Assert.Equal(3 + 2 + 3 * 3, f.pbrDecompile.Value)
        Assert.False(f.pbrDecompile.Visible)
        Assert.Equal("Ready", f.StatusBarPanel1.Text)
        Assert.True(f.Button1.Visible AndAlso f.Button4.Visible AndAlso f.Button13.Visible)
    End Sub

    ' Area 8 is column 0 of row 1: both bottom corners lie on that row's south edge.
    <Theory>
    <InlineData(1, 0)>
    <InlineData(0, 1)>
    Public Sub TheAreaSquareOfTheFirstNodeLiesInOneRowOfTheGrid(ByVal n1a As Integer, ByVal n1b As Integer)
        Dim data = MakeDat(n1a, n1b, 0, 0)
        ' Byte 38 is the low byte of the first record's area Short (header 20 plus offset 18).
        ' This turns area 10 into 8, whether that record is in 1a or 1b.
        data(20 + 18) = 8
        Open(data)
        ' The expected corners give a square 750 wide, with -3000 + 750 = -2250. The y of both
        ' corners is area 10's south edge.
        Assert.Equal({-3000L, -2250L, -2250L, -2250L}, {nsqNode.lngLB_x, nsqNode.lngLB_y, nsqNode.lngRB_x, nsqNode.lngRB_y})
    End Sub

    <Fact>
    Public Sub BrokenFilesAreReportedAndTheNextOpenStillWorks()
        ' The 50 bytes hold the 20-byte header, one full 28-byte record, and 2 bytes of the second
        ' record, so reading stops partway.
        Dim f = Open(MakeDat(3, 0, 0, 0).Take(50).ToArray())
        Assert.StartsWith("Error: ", f.StatusBarPanel2.Text)
        ' The counts are 40000 nodes in section 1 and 1a with no records behind them. Visual
        ' Basic's error 6 is Overflow.
        Dim counts = New Integer() {40000, 40000, 0, 0, 0}.SelectMany(Function(c) BitConverter.GetBytes(c)).ToArray()
        Open(counts, f)
        Assert.StartsWith("Error: 6, ", f.StatusBarPanel2.Text)
        ' After a failed load, the edit and write buttons stay hidden.
        Assert.False(f.Button1.Visible)
        Open(MakeDat(1, 0, 0, 0), f)
        Assert.True(blnDecompiled AndAlso f.Button1.Visible)
        Assert.StartsWith("Section 1: 1", f.Label4.Text)
    End Sub

    <Fact>
    Public Sub WriteOutGivesTheSameBytes()
        Dim data = MakeDat(2, 2, 3, 2)
        Dim f = Open(data)
        ' Loading then writing without edits must reproduce every byte, including the 192-word
        ' block and the section-5 and section-6 tails.
        Assert.Equal(data, WriteOut())
        Assert.True(f.Button4.Visible AndAlso f.Button13.Visible)
    End Sub

    <Fact>
    Public Sub AWriteThatFailsClosesItsFile()
        ' Section 1 counts one node less than 1a and 1b hold: the load fills its progress bar, and
        ' the write's last step passes the end of its bar and fails.
        Dim data = MakeDat(1, 1, 0, 0)
        data(0) = 1
        Dim f = Open(data)
        ' WriteOut is not used because it waits for blnCompiled, which a failing write never sets.
        strFout = IO.Path.Combine(dir, "out.dat")
        blnRestartC = True
        Assert.True(WaitFor(Function() f.StatusBarPanel2.Text.StartsWith("Error")))
        ' FileShare.None makes this open throw if the program still holds out.dat, so the test
        ' passes only when the failed write has released it.
        IO.File.Open(strFout, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Dispose()
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub EditSection1RecordWritesBackIntoTheFile(ByVal sect1a As Boolean)
        Dim f = Open(MakeDat(2, 2, 0, 0))
        Dim edit = If(sect1a, frmEdit1a, frmEdit1b)
        Dim shown As String = Nothing
        WhenShown(edit, Sub()
                            ' Entry 1 counts within the dialog's own section, so in 1b it is node
                            ' 3, after 1a's two nodes. shown records what the dialog loaded for
                            ' that entry.
                            edit.txtEntry.Text = "1"
                            shown = edit.txtX.Text & " " & edit.txtFlags.Text
                            edit.txtX.Text = "12.5"
                            edit.txtFlags.Text = "00000011" & "00000000" & "11110000" & "00000001"
                            edit.btnOK.PerformClick()
                        End Sub)
        If sect1a Then f.Button1.PerformClick() Else f.Button2.PerformClick()
        Dim n = If(sect1a, 1, 3)
        ' X is shown divided by 8. Each flag byte is shown as 8 binary digits: 5 gives 00000101,
        ' &HAA gives 10101010, and &HFF gives 11111111.
        Assert.Equal(CStr(-1400 + 10 * n) & " 00000101" & Cijfer(DecToBin(CStr(128 + n))) & "1010101011111111", shown)
        Dim rec = If(sect1a, typarrSect1a(1), typarrSect1b(1))
        ' The typed 12.5 is stored times 8, giving 100.
        Assert.Equal(100, CInt(rec.dblX))
        Assert.Equal(New Byte() {3, 0, &HF0, 1}, New Byte() {rec.bytFlags1, rec.bytFlags2, rec.bytFlags3, rec.bytFlags4})
        Assert.True(If(sect1a, blnarr1aEChan(1), blnarr1bEChan(1)))
        ' After an edit, Label4's counts are cleared.
        Assert.Equal("", f.Label4.Text)
        Dim out = WriteOut()
        ' Node n's record starts at 20 + 28n, e.g. 104 for n = 3. X is at +8 and flags 1 to 4 at
        ' +24.
        Dim at = 20 + n * 28
        Assert.Equal(100, BitConverter.ToInt16(out, at + 8))
        Assert.Equal(New Byte() {3, 0, &HF0, 1}, out.Skip(at + 24).Take(4).ToArray())
    End Sub

    <Fact>
    Public Sub EditSection1RefusesWrongEntriesAndReportsBadFields()
        Open(MakeDat(2, 0, 0, 0))
        ' The dialog is shown modelessly, so the test drives it directly without WhenShown. The
        ' assertions show that True selects section 1a.
        Dim edit As New frmUndefEdit1(True)
        edit.Show()
        edit.txtEntry.Text = "a"
        edit.btnOK.PerformClick()
        ' With two records, valid entries are 0 and 1, so both a letter and 2 are refused.
        edit.txtEntry.Text = "2"
        edit.btnOK.PerformClick()
        Assert.Equal({"Wrong entry", "Wrong entry"}, boxes)
        Assert.Equal("", edit.txtX.Text)
        edit.txtEntry.Text = "0"
        edit.txtUnk1.Text = "9"
        edit.txtX.Text = "abc"
        edit.btnOK.PerformClick()
        ' Visual Basic's error 13 is Type mismatch, raised by the X text.
        Assert.StartsWith("Error: 13, ", edit.StatusBar1.Text)
        ' Unk1 is already stored when X fails. X keeps its loaded value, and the record is not
        ' marked changed.
        Assert.Equal(9, CInt(typarrSect1a(0).lngUnk1))
        Assert.Equal(-1400 * 8, CInt(typarrSect1a(0).dblX))
        Assert.False(blnarr1aEChan(0))
        Assert.True(edit.Visible)
        edit.Close()
    End Sub

    <Fact>
    Public Sub EditSection2RecordWritesBack()
        Dim f = Open(MakeDat(1, 0, 2, 0))
        Dim shown As String = Nothing
        WhenShown(frmEdit2, Sub()
                                frmEdit2.txtEntry.Text = "1"
                                shown = frmEdit2.txtUnkA4.Text & " " & frmEdit2.txtNodeID.Text & " " & frmEdit2.txtUnkB5.Text
                                frmEdit2.txtUnkA1.Text = "200"
                                frmEdit2.txtNodeID.Text = "-5"
                                frmEdit2.btnOK.PerformClick()
                            End Sub)
        f.Button3.PerformClick()
        ' For entry 1, the fourth leading byte and the node id are both 1, and the fifth trailing
        ' byte is 14.
        Assert.Equal("1 1 14", shown)
        Assert.Equal(200, CInt(typarrSect2(1).bytUnkA1))
        Assert.Equal(-5, CInt(typarrSect2(1).lngNodeID))
        Assert.Equal("", f.Label4.Text)
    End Sub

    <Fact>
    Public Sub EditSection2RefusesWrongEntriesAndReportsBadFields()
        Open(MakeDat(1, 0, 2, 0))
        Dim edit As New frmUndefEdit2
        edit.Show()
        edit.txtEntry.Text = "x"
        edit.btnOK.PerformClick()
        edit.txtEntry.Text = "2"
        edit.btnOK.PerformClick()
        Assert.Equal({"Wrong entry", "Wrong entry"}, boxes)
        edit.txtEntry.Text = "0"
        edit.txtUnkA1.Text = "7"
        ' 256 does not fit in a byte. Error 6 is Overflow.
        edit.txtUnkA2.Text = "256"
        edit.btnOK.PerformClick()
        Assert.StartsWith("Error: 6, ", edit.StatusBar1.Text)
        ' Unlike the section-1 dialog, neither UnkA1 nor UnkA2 has changed after the failure.
        Assert.Equal(1, CInt(typarrSect2(0).bytUnkA1))
        Assert.Equal(2, CInt(typarrSect2(0).bytUnkA2))
        Assert.True(edit.Visible)
        edit.Close()
    End Sub

    <Fact>
    Public Sub NodeMapDrawsTheNodesInTheAreaSquare()
        Dim f = Open(MakeDat(3, 2, 0, 0))
        Dim pixels As Color() = Nothing
        Dim img As Image = Nothing
        WhenShown(frmBMP, Sub()
                              img = frmBMP.PictureBox1.Image
                              ' Node 0 lies 100 right of the square's -1500 edge and 200 above its
                              ' -2250 bottom, landing at pixel (100, 550). Its red mark reaches
                              ' (104, 554) but not column 105. Node 3, the first in 1b at -1370,
                              ' is blue at column 130.
                              pixels = {bmpBitmap.GetPixel(100, 550), bmpBitmap.GetPixel(104, 554), bmpBitmap.GetPixel(130, 550), bmpBitmap.GetPixel(105, 550)}
                              frmBMP.Close()
                          End Sub)
        f.Button13.PerformClick()
        ' The window shows the module's bitmap object itself.
        Assert.Same(bmpBitmap, img)
        Assert.Equal({Color.Red.ToArgb(), Color.Red.ToArgb(), Color.Blue.ToArgb(), Color.White.ToArgb()}, pixels.Select(Function(c) c.ToArgb()))
        ' With no section-1 nodes, the map button is hidden and the area is reported unknown.
        Open(MakeDat(0, 0, 1, 0), f)
        Assert.False(f.Button13.Visible)
        Assert.Equal("Area unknown", f.StatusBarPanel2.Text.Trim())
    End Sub
End Class
