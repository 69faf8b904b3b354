Imports System.Threading

Module Module1
    Public Structure typHeader
        Dim lngSect1 As Integer
        Dim lngSect1a As Integer
        Dim lngSect1b As Integer
        Dim lngSect2 As Integer
        Dim lngSect3 As Integer
    End Structure
    ''' <summary>
    ''' FileGet and FilePut move the fields in declaration order with no padding, so each record is
    ''' 28 bytes on disk. Reordering a field or changing its type shifts every record that follows
    ''' it.
    ''' </summary>
    Public Structure typSect1
        Dim lngUnk1 As Int16
        Dim lngUnk2 As Int16
        Dim lngUnk3 As Int32 'maybe 2 svgl's
        ''' <summary>
        ''' Coordinates are stored at eight times the bitmap scale: MaakBitmap divides them by 8
        ''' before plotting.
        ''' </summary>
        Dim dblX As Int16
        Dim dblY As Int16
        Dim dblZ As Int16
        Dim lngUnk4 As Int16
        Dim lngLinkID As Int16
        Dim lngAreaID As Int16
        Dim lngNodeID As Int16
        Dim lngPathWidth As Byte

        Dim lngNodeType As Byte
        'Values about flags:
        'Bit                 Ctrl    +          -
        'Flags1  (Area)=     YES     left       right
        'Flags1  (GTA3)=     PNT     left       right
        'Flags2  (ID)=       YES     12         21
        'Flags3  (constant)=?
        'Flags4     ???
        Dim bytFlags1 As Byte
        Dim bytFlags2 As Byte
        Dim bytFlags3 As Byte
        Dim bytFlags4 As Byte
    End Structure

    ''' <summary>
    ''' 14 bytes on disk; the record count comes from hdrHeader.lngSect2.
    ''' </summary>
    Public Structure typSect2
        Dim bytUnkA1 As Byte
        Dim bytUnkA2 As Byte
        Dim bytUnkA3 As Byte
        Dim bytUnkA4 As Byte
        Dim lngAreaID As Int16 'romanian: 5,20,21,49,59 are pathfindable
        Dim lngNodeID As Int16 'and -1,-1 (not at the start)
        Dim bytUnkB1 As Byte
        Dim bytUnkB2 As Byte
        Dim bytUnkB3 As Byte
        Dim bytUnkB4 As Byte
        Dim bytUnkB5 As Byte
        Dim bytUnkB6 As Byte
    End Structure

    ''' <summary>
    ''' 4 bytes on disk, lngSect3 records.
    ''' </summary>
    Public Structure typSect3
        Dim lngAreaID As Int16
        Dim lngNodeID As Int16
    End Structure

    ''' <summary>
    ''' The 192 records of this section are checked against &amp;HFFFF on load, and on write they
    ''' are replaced by the bytes FF FF 00 00, which hold the same Int32 value.
    ''' </summary>
    Public Structure typSect4
        Dim lngData As Int32
    End Structure

    Public Structure typSect5
        Dim lngUnk As Int16
    End Structure

    ''' <summary>
    ''' One byte per record, read and written as a section of lngSect3 records.
    ''' </summary>
    Public Structure typSect6
        Dim lngLinkLength As Byte
    End Structure

    Public Structure typSect7
        Dim bytUnk1 As Byte
    End Structure

    ''' <summary>
    ''' Holds the world-unit corners of the current 750-unit area square, set on load; MaakBitmap
    ''' uses LB as the origin of the bitmap.
    ''' </summary>
    Public Structure NodeSquare
        Dim lngLB_x As Long
        Dim lngLB_y As Long
        Dim lngRB_x As Long
        Dim lngRB_y As Long
    End Structure

    ''' <summary>
    ''' Shrt_UInt16 adds this to a negative Int16 to get its unsigned value.
    ''' </summary>
    Public Const NCHK = 65536
    Public Const HNEGA = 32768
    Public hdrHeader As typHeader
    Public typarrSect1a() As typSect1
    Public typarrSect1b() As typSect1
    Public typarrSect2() As typSect2
    Public typarrSect3() As typSect3
    Public typarrSect4() As typSect4
    Public typarrSect5() As typSect5
    Public typarrSect6() As typSect6
    Public typarrSect7() As typSect7
    Public bytarrSect7() As Byte
    Public strarrSect7() As String
    Public strDir As String
    ''' <summary>
    ''' Every write goes to this path, whatever file was loaded.
    ''' </summary>
    Public strFout As String = "C:\test.dat"
    Public frmEdit1a As New frmUndefEdit1(True)
    Public frmEdit1b As New frmUndefEdit1(False)
    Public frmEdit2 As New frmUndefEdit2
    Public frmBMP As New frmBitmap
    Public blnRestart As Boolean
    Public blnStarted As Boolean
    Public blnRestartC As Boolean
    Public blnStartedC As Boolean
    ''' <summary>
    ''' Set to False when a load or write begins and to True once it finishes.
    ''' </summary>
    Public blnDecompiled As Boolean
    Public blnCompiled As Boolean
    Public blnReachedEnd As Boolean
    Public nsqNode As NodeSquare
    ''' <summary>
    ''' One flag per section 1a/1b record, sized and reset to False on every load.
    ''' </summary>
    Public blnarr1aEChan() As Boolean
    Public blnarr1bEChan() As Boolean
    Public thrDecompile As New Threading.Thread(AddressOf Decompile)
    ''' <summary>
    ''' Its 750 x 750 size matches the width of an area square and the default size in ToX.
    ''' </summary>
    Public bmpBitmap As New System.Drawing.Bitmap(750, 750)

    ''' <summary>
    ''' Input that is not all digits raises error 1010 and returns "". Empty input gives "0",
    ''' because Val("") is 0.
    ''' </summary>
    Public Function DecToBin(ByVal DecNum As String) As String
        On Error GoTo e
        Dim intCount As Short 'counter
        For intCount = 1 To Len(DecNum)
            If Asc(Mid(DecNum, intCount, 1)) < 48 Or Asc(Mid(DecNum, intCount, 1)) > 57 Then
                DecToBin = "" 'the binary string
                Err.Raise(1010, "DecToBin", "Invalid Input")
            End If
        Next intCount 'check for only digits
        intCount = 0
        ' For 5, the bits are tested at 1, 2 and 4, which builds "1", then "01", then "101"; the
        ' loop stops when 8 > 5.
        Dim intDecNum As Integer = Val(DecNum)
        Do 'checking which bit is 1 or 0
            If intDecNum And 2 ^ intCount Then
                DecToBin = "1" & DecToBin
            Else
                DecToBin = "0" & DecToBin
            End If
            intCount += 1
        Loop Until (2 ^ intCount) > intDecNum
e:
    End Function

    ''' <summary>
    ''' Returns the value as text. Empty input gives "0"; a character other than 0 or 1 jumps to e
    ''' before any result is set, so the function returns Nothing.
    ''' </summary>
    Public Function BinToDec(ByVal BinNum As String) As String
        On Error GoTo e
        Dim intCount As Short 'counter
        Dim intDec As Integer
        For intCount = Len(BinNum) To 1 Step -1
            If Asc(Mid(BinNum, intCount, 1)) < 48 Or Asc(Mid(BinNum, intCount, 1)) > 49 Then
                intDec = CType("", Integer)
                Err.Raise(1002, "BinToDec", "Invalid Input")
            End If
            If CType(Mid(BinNum, intCount, 1), Long) And 1 Then
                ' The weight depends on the distance from the right end: for "110", position 2
                ' adds 2^1 and position 1 adds 2^2, giving 6.
                intDec = intDec + 2 ^ (Len(BinNum) - intCount)
            End If
        Next intCount 'check for 0's and 1's
        Return intDec
e:
    End Function

    ''' <summary>
    ''' Pads to two characters: "7" becomes "07", "" becomes "0", and longer input comes back
    ''' unchanged.
    ''' </summary>
    Public Function TweeCijfer(ByVal strCijfer As String) As String
        If Len(strCijfer) > 1 Then
            TweeCijfer = strCijfer
        Else
            TweeCijfer = "0" & strCijfer
        End If
    End Function

    ''' <summary>
    ''' Left-pads with strChar until the length reaches intLengte: "101" with the default 8 adds
    ''' five zeros to give "00000101". Longer input comes back unchanged.
    ''' </summary>
    Public Function Cijfer(ByVal strCijfer As String, Optional ByVal intLengte As Int16 = 8, Optional ByVal strChar As String = "0") As String
        Cijfer = strCijfer
        Dim intCijfer As Int16
        For intCijfer = Len(strCijfer) To (intLengte - 1)
            Cijfer = strChar & Cijfer
        Next
    End Function

    Public Sub Decompile()
        On Error GoTo eh
        Dim simaBtnStatus(12) As Boolean
        Dim blnState As Boolean

        blnStarted = True

' Polls about every millisecond. A load request wins when both flags are set.
A:      If blnRestart Then
            blnRestart = False
        ElseIf blnRestartC Then
            blnRestartC = False
            GoTo Recompile
        Else
            Thread.Sleep(1)
            GoTo A
            'If there is a change in working dir
        End If

' A path shorter than 5 characters or without a ".dat" ending is ignored; its request flag has
' already been cleared, so the loop just goes back to waiting.
B:      If Len(strDir) < 5 Then
            GoTo A
        End If

        If LCase(Mid(strDir, Len(strDir) - 3, 4)) <> ".dat" Then
            GoTo A
        End If

        blnDecompiled = False
        Form1.DefInstance.pbrDecompile.Visible = True
        Form1.DefInstance.pbrDecompile.Value = 0
        Form1.DefInstance.StatusBarPanel1.Text = "Decompiling"
        Form1.DefInstance.StatusBarPanel2.Text = ""
        Form1.DefInstance.Button1.Visible = False
        Form1.DefInstance.Button2.Visible = False
        Form1.DefInstance.Button3.Visible = False
        Form1.DefInstance.Button4.Visible = False
        Form1.DefInstance.Button5.Visible = False
        Form1.DefInstance.Button6.Visible = False
        Form1.DefInstance.Button7.Visible = False
        Form1.DefInstance.Button8.Visible = False
        Form1.DefInstance.Button9.Visible = False
        Form1.DefInstance.Button10.Visible = False
        Form1.DefInstance.Button11.Visible = False
        Form1.DefInstance.Button12.Visible = False
        Form1.DefInstance.Button13.Visible = False
        Form1.DefInstance.Button14.Visible = False

        Dim intPos As Integer = InStrRev(strDir, "\")
        Dim strTitle As String = Mid(strDir, intPos + 1)
        Form1.DefInstance.Text = ("SA Path Editor - " & strTitle)

        Dim lngFileNum As Int16
        lngFileNum = CType(FreeFile(), Int16)
        FileOpen(lngFileNum, strDir, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)

        Dim dblCoo As Double
        Dim bytFlagsRW As Byte
        ' i is Short, so a section count above 32767 overflows the loop and control goes to eh.
        Dim i As Short

        FileGet(lngFileNum, hdrHeader)
        ' ReDim to count - 1 gives an empty array for a count of 0, and the loop that follows then
        ' does nothing.
        ReDim typarrSect1a(hdrHeader.lngSect1a - 1)
        ReDim blnarr1aEChan(hdrHeader.lngSect1a - 1)
        ' The bar advances once per record of sections 1a, 1b, 2, 3, 5 and 6 (not 4), so it stays
        ' within Maximum only while lngSect1a + lngSect1b is at most lngSect1 + 1.
        Form1.DefInstance.pbrDecompile.Maximum = (hdrHeader.lngSect1) + (hdrHeader.lngSect2) + (hdrHeader.lngSect3 * 3) + 1
        For i = 0 To hdrHeader.lngSect1a - 1
            FileGet(lngFileNum, typarrSect1a(i))
            blnarr1aEChan(i) = False
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        ReDim typarrSect1b(hdrHeader.lngSect1b - 1)
        ReDim blnarr1bEChan(hdrHeader.lngSect1b - 1)
        For i = 0 To hdrHeader.lngSect1b - 1
            FileGet(lngFileNum, typarrSect1b(i))
            blnarr1bEChan(i) = False
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        ' Only the first node decides the area: 1a if there is any, else 1b. If both are empty,
        ' the square is zeroed and buttons 13 and 14 are hidden.
        If hdrHeader.lngSect1a > 0 Then
            With typarrSect1a(0)
                ' Areas form a grid 8 wide of 750-unit squares starting at -3000. For area 10: 10
                ' Mod 8 = 2 gives LB_x = -1500 and RB_x = -750, and Int(10 / 8) = 1 gives -2250
                ' for both y fields.
                nsqNode.lngLB_x = (.lngAreaID Mod 8) * 750 - 3000
                dblCoo = .lngAreaID / 8
                nsqNode.lngLB_y = (Int(dblCoo)) * 750 - 3000
                nsqNode.lngRB_x = ((.lngAreaID Mod 8) + 1) * 750 - 3000
                dblCoo = .lngAreaID / 8
                nsqNode.lngRB_y = (Int(dblCoo)) * 750 - 3000
            End With
            blnState = True
        ElseIf hdrHeader.lngSect1b > 0 Then
            With typarrSect1b(0)
                nsqNode.lngLB_x = (.lngAreaID Mod 8) * 750 - 3000
                dblCoo = .lngAreaID / 8
                nsqNode.lngLB_y = (Int(dblCoo)) * 750 - 3000
                nsqNode.lngRB_x = ((.lngAreaID Mod 8) + 1) * 750 - 3000
                dblCoo = .lngAreaID / 8
                nsqNode.lngRB_y = (Int(dblCoo)) * 750 - 3000
            End With
            blnState = True
        Else
            Form1.DefInstance.StatusBarPanel2.Text = "Area unknown          "
            nsqNode.lngLB_x = 0
            nsqNode.lngLB_y = 0
            nsqNode.lngRB_x = 0
            nsqNode.lngRB_y = 0
            blnState = False
        End If

        ReDim typarrSect2(hdrHeader.lngSect2 - 1)
        For i = 0 To hdrHeader.lngSect2 - 1
            FileGet(lngFileNum, typarrSect2(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        ReDim typarrSect3(hdrHeader.lngSect3 - 1)
        For i = 0 To hdrHeader.lngSect3 - 1
            FileGet(lngFileNum, typarrSect3(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        ReDim typarrSect4(191)
        For i = 0 To 191
            FileGet(lngFileNum, typarrSect4(i))
            ' The text is appended for each record that differs, so several bad records repeat the
            ' message.
            If typarrSect4(i).lngData <> &HFFFF Then
                Form1.DefInstance.StatusBarPanel2.Text += "Section 4 is corrupted"
            End If
        Next

        ' Sections 5 and 6 come after section 4 and share lngSect3 as their count.
        ReDim typarrSect5(hdrHeader.lngSect3 - 1)
        For i = 0 To hdrHeader.lngSect3 - 1
            FileGet(lngFileNum, typarrSect5(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        ReDim typarrSect6(hdrHeader.lngSect3 - 1)
        For i = 0 To hdrHeader.lngSect3 - 1
            FileGet(lngFileNum, typarrSect6(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        Form1.DefInstance.pbrDecompile.Visible = False
        FileClose(lngFileNum)

        Dim strData As String
        strData = ("Section 1: " & hdrHeader.lngSect1 & vbNewLine)
        strData += ("Section 1a: " & hdrHeader.lngSect1a & vbNewLine)
        strData += ("Section 1b: " & hdrHeader.lngSect1b & vbNewLine)
        strData += ("Section 2: " & hdrHeader.lngSect2 & vbNewLine)
        strData += ("Section 3/5/6: " & hdrHeader.lngSect3)
        Form1.DefInstance.Label4.Text = strData

        Form1.DefInstance.StatusBarPanel1.Text = "Ready"
        Form1.DefInstance.Button1.Visible = True
        Form1.DefInstance.Button2.Visible = True
        Form1.DefInstance.Button3.Visible = True
        Form1.DefInstance.Button4.Visible = True
        Form1.DefInstance.Button5.Visible = True
        Form1.DefInstance.Button6.Visible = True
        Form1.DefInstance.Button7.Visible = True
        Form1.DefInstance.Button8.Visible = True
        Form1.DefInstance.Button9.Visible = True
        ' Buttons 10 to 12 are not shown again after a load.
        Form1.DefInstance.Button13.Visible = blnState
        Form1.DefInstance.Button14.Visible = blnState

        blnDecompiled = True

        Thread.Sleep(10)

        ' A write requested during the load is taken up at once here instead of after the next
        ' poll.
        If blnRestartC Then
            blnRestartC = False
        Else
            GoTo A
        End If

Recompile:
        blnCompiled = False
        ' Records the visibility of each button before hiding them all. Slot 0 holds Button13's
        ' state and later restores both 13 and 14.
        simaBtnStatus(1) = Form1.DefInstance.Button1.Visible
        simaBtnStatus(2) = Form1.DefInstance.Button2.Visible
        simaBtnStatus(3) = Form1.DefInstance.Button3.Visible
        simaBtnStatus(4) = Form1.DefInstance.Button4.Visible
        simaBtnStatus(5) = Form1.DefInstance.Button5.Visible
        simaBtnStatus(6) = Form1.DefInstance.Button6.Visible
        simaBtnStatus(7) = Form1.DefInstance.Button7.Visible
        simaBtnStatus(8) = Form1.DefInstance.Button8.Visible
        simaBtnStatus(9) = Form1.DefInstance.Button9.Visible
        simaBtnStatus(10) = Form1.DefInstance.Button10.Visible
        simaBtnStatus(11) = Form1.DefInstance.Button11.Visible
        simaBtnStatus(12) = Form1.DefInstance.Button12.Visible
        simaBtnStatus(0) = Form1.DefInstance.Button13.Visible

        Form1.DefInstance.Button1.Visible = False
        Form1.DefInstance.Button2.Visible = False
        Form1.DefInstance.Button3.Visible = False
        Form1.DefInstance.Button4.Visible = False
        Form1.DefInstance.Button5.Visible = False
        Form1.DefInstance.Button6.Visible = False
        Form1.DefInstance.Button7.Visible = False
        Form1.DefInstance.Button8.Visible = False
        Form1.DefInstance.Button9.Visible = False
        Form1.DefInstance.Button10.Visible = False
        Form1.DefInstance.Button11.Visible = False
        Form1.DefInstance.Button12.Visible = False
        Form1.DefInstance.Button13.Visible = False
        Form1.DefInstance.Button14.Visible = False

        ' The Maximum has no +1 here, unlike the one set for a load.
        Form1.DefInstance.pbrDecompile.Maximum = (hdrHeader.lngSect1) + (hdrHeader.lngSect2) + (hdrHeader.lngSect3 * 3)
        Debug.WriteLine(Form1.DefInstance.pbrDecompile.Maximum)
        Form1.DefInstance.pbrDecompile.Visible = True
        Form1.DefInstance.pbrDecompile.Value = 0
        Form1.DefInstance.StatusBarPanel1.Text = "Compiling"
        Form1.DefInstance.StatusBarPanel2.Text = ""

        Dim lngFileNum2 As Short
        lngFileNum2 = CType(FreeFile(), Short)
        ' A write before any load indexes arrays that were never sized, which raises an error
        ' handled at eh.
        FileOpen(lngFileNum2, strFout, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
        ' The header is written unchanged, so the section arrays must still hold exactly as many
        ' records as these counts.
        FilePut(lngFileNum2, hdrHeader)
        Form1.DefInstance.pbrDecompile.Value = 0

        For i = 0 To hdrHeader.lngSect1a - 1
            FilePut(lngFileNum2, typarrSect1a(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        For i = 0 To hdrHeader.lngSect1b - 1
            FilePut(lngFileNum2, typarrSect1b(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        For i = 0 To hdrHeader.lngSect2 - 1
            FilePut(lngFileNum2, typarrSect2(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        For i = 0 To hdrHeader.lngSect3 - 1
            FilePut(lngFileNum2, typarrSect3(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        ' Section 4 is rebuilt as 192 records of FF FF 00 00 instead of the values that were
        ' loaded.
        For i = 0 To 191
            bytFlagsRW = &HFF
            FilePut(lngFileNum2, bytFlagsRW)
            FilePut(lngFileNum2, bytFlagsRW)
            bytFlagsRW = 0
            FilePut(lngFileNum2, bytFlagsRW)
            FilePut(lngFileNum2, bytFlagsRW)
        Next

        For i = 0 To hdrHeader.lngSect3 - 1
            FilePut(lngFileNum2, typarrSect5(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        For i = 0 To hdrHeader.lngSect3 - 1
            FilePut(lngFileNum2, typarrSect6(i))
            Form1.DefInstance.pbrDecompile.Value += 1
        Next

        Form1.DefInstance.pbrDecompile.Visible = False
        Form1.DefInstance.StatusBarPanel1.Text = "Ready"

        Form1.DefInstance.Button1.Visible = simaBtnStatus(1)
        Form1.DefInstance.Button2.Visible = simaBtnStatus(2)
        Form1.DefInstance.Button3.Visible = simaBtnStatus(3)
        Form1.DefInstance.Button4.Visible = simaBtnStatus(4)
        Form1.DefInstance.Button5.Visible = simaBtnStatus(5)
        Form1.DefInstance.Button6.Visible = simaBtnStatus(6)
        Form1.DefInstance.Button7.Visible = simaBtnStatus(7)
        Form1.DefInstance.Button8.Visible = simaBtnStatus(8)
        Form1.DefInstance.Button9.Visible = simaBtnStatus(9)
        Form1.DefInstance.Button10.Visible = simaBtnStatus(10)
        Form1.DefInstance.Button11.Visible = simaBtnStatus(11)
        Form1.DefInstance.Button12.Visible = simaBtnStatus(12)
        Form1.DefInstance.Button13.Visible = simaBtnStatus(0)
        Form1.DefInstance.Button14.Visible = simaBtnStatus(0)

        FileClose(lngFileNum2)
        blnCompiled = True
        ' Set after every finished write and never cleared in this module.
        blnReachedEnd = True

        GoTo A
' Any error in a load or write is shown on StatusBarPanel2, the file read or written is closed,
' and the loop returns to waiting.
eh:
        Form1.DefInstance.StatusBarPanel2.Text = ("Error: " & Err.Number & ", " & Err.Description)
        Form1.DefInstance.pbrDecompile.Visible = False
        CloseFiles()
        Resume A
    End Sub

    ''' <summary>
    ''' Closes the files Decompile opened. An error in its handler would end the load thread, so a
    ''' close that fails as well (a write to a full disk fails again when flushed) is passed over.
    ''' </summary>
    Private Sub CloseFiles()
        ' FileClose with no argument closes every file opened through FileOpen, which covers
        ' whichever of the two files was open when the error occurred.
        On Error Resume Next
        FileClose()
    End Sub

    ''' <summary>
    ''' Reads the bits of an Int16 as unsigned: -1 becomes 65535 and -32768 becomes 32768.
    ''' </summary>
    Public Function Shrt_UInt16(ByVal Value As Short) As Long
        'Short to UnsignedInt16
        If Value < 0 Then
            Return Value + NCHK
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' True only for a non-empty string of ASCII digits: "12" passes, while "1.5", "-3" and ""
    ''' fail. Strings containing letters are rejected early by the case test.
    ''' </summary>
    Public Function IsCijfer(ByVal strString As String) As Boolean
        If strString = "" Then
            Return False
        End If
        'check for alphanumeric
        If UCase(strString) <> LCase(strString) Then
            Return False
        End If
        Dim i As Integer
        Dim c As Integer
        For i = 1 To Len(strString)
            c = Asc(Mid(strString, i, 1))
            If (c < 48) Or (c > 57) Then
                Return False
            End If
        Next i
        Return True
    End Function

    ''' <summary>
    ''' Draws the loaded section 1a (red) and 1b (blue) nodes on bmpBitmap, one pixel a unit: x from
    ''' the west edge lngLB_x, y from the south edge lngLB_y, mirrored with ToX so north is up.
    ''' Nodes outside the area square fall off the bitmap.
    ''' </summary>
    Public Sub MaakBitmap()
        Dim i As Integer
        Dim g As Graphics = Graphics.FromImage(bmpBitmap)
        g.Clear(Color.White)
        g.Dispose()
        ' The Double positions round when passed to MaakCircel's Integer parameters. For area 10,
        ' a node at (-8000, -14000) gives x = -1000 + 1500 = 500 and y = 750 - (-1750 + 2250) =
        ' 250.
        For i = 0 To UBound(typarrSect1a)
            MaakCircel(typarrSect1a(i).dblX / 8 - nsqNode.lngLB_x, ToX(typarrSect1a(i).dblY / 8 - nsqNode.lngLB_y), bmpBitmap, Color.Red)
        Next
        For i = 0 To UBound(typarrSect1b)
            MaakCircel(typarrSect1b(i).dblX / 8 - nsqNode.lngLB_x, ToX(typarrSect1b(i).dblY / 8 - nsqNode.lngLB_y), bmpBitmap, Color.Blue)
        Next
    End Sub

    ''' <summary>
    ''' Draws directly on the bitmap passed in and returns that same object. The mark is a filled (r
    ''' + 1) x (r + 1) square whose top-left corner is at (x, y), 5 x 5 by default.
    ''' </summary>
    Public Function MaakCircel(ByVal x As Integer, ByVal y As Integer, ByVal bmpInput As Bitmap, ByVal clrColor As Color, Optional ByVal r As Integer = 4) As Bitmap
        Dim a As Integer
        Dim b As Integer
        ' SetPixel raises an error for points outside the bitmap; Resume Next skips those pixels,
        ' so marks near an edge are clipped.
        On Error Resume Next
        MaakCircel = bmpInput
        For a = 0 To r
            For b = 0 To r
                MaakCircel.SetPixel((x + a), (y + b), clrColor)
            Next b
        Next a
    End Function

    ''' <summary>
    ''' Flips a position on a square of side size: with the default 750, 250 becomes 500.
    ''' </summary>
    Public Function ToX(ByVal x As Integer, Optional ByVal size As Integer = 750) As Integer
        Return size - x
    End Function

End Module
