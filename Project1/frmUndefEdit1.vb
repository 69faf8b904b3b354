''' <summary>
''' A dialog for viewing and editing a single record, selected by index, in one of two shared
''' arrays: typarrSect1a or typarrSect1b, chosen once in the constructor. Typing an index into
''' txtEntry fills the text boxes from that record. OK writes the boxes back into the same record,
''' marks that index in the matching change array, closes the dialog and clears Label4 on Form1.
''' Coordinates are shown divided by 8 and stored multiplied by 8. The four flag bytes are edited
''' together as one string in txtFlags.
''' </summary>
Public Class frmUndefEdit1

    ''' <summary>
    ''' Sect1a decides which array every later handler reads and writes, and adds "a" or "b" to the
    ''' designer caption so the two modes can be told apart.
    ''' </summary>
    Public Sub New(ByVal Sect1a As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Sect1aUsed = Sect1a
        If Sect1a Then
            Me.Text = Me.Text & "a"
        Else
            Me.Text = Me.Text & "b"
        End If
    End Sub

    ''' <summary>
    ''' Set only in the constructor, so every load and save in one dialog uses the same array.
    ''' </summary>
    Dim Sect1aUsed As Boolean

    ''' <summary>
    ''' Refreshes the display on each keystroke, so a partial or invalid index blanks all fields
    ''' rather than leaving another record's values showing.
    ''' </summary>
    Private Sub txtEntry_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEntry.TextChanged
        On Error GoTo Err
        ' Until the shared Boolean flag tested here is True, the arrays are not to be read, so the
        ' handler does nothing.
        If blnDecompiled = False Then
            Exit Sub
        End If
        If IsCijfer(txtEntry.Text) = False Then
            txtUnk1.Text = ""
            txtUnk2.Text = ""
            txtUnk3.Text = ""
            txtX.Text = ""
            txtY.Text = ""
            txtZ.Text = ""
            txtUnk4.Text = ""
            txtLinkID.Text = ""
            txtAreaID.Text = ""
            txtNodeID.Text = ""
            txtPathW.Text = ""
            txtNodeType.Text = ""
            txtFlags.Text = ""
            Exit Sub
        End If

        Dim lngEntry As Long, strFlags As String, i As Integer

        ' The two blocks are separate Ifs, but Sect1aUsed does not change between them, so only
        ' one runs.
        If Sect1aUsed = True Then
            ' The text is compared numerically with the array bounds; for example, if UBound is
            ' 49, then "50" blanks the fields and "49" loads the last record.
            If txtEntry.Text < LBound(typarrSect1a) Or txtEntry.Text > UBound(typarrSect1a) Then
                txtUnk1.Text = ""
                txtUnk2.Text = ""
                txtUnk3.Text = ""
                txtX.Text = ""
                txtY.Text = ""
                txtZ.Text = ""
                txtUnk4.Text = ""
                txtLinkID.Text = ""
                txtAreaID.Text = ""
                txtNodeID.Text = ""
                txtPathW.Text = ""
                txtNodeType.Text = ""
                txtFlags.Text = ""
                Exit Sub
            End If

            ' The index goes through a Long and is then narrowed to the Integer used for
            ' subscripting.
            lngEntry = txtEntry.Text
            i = lngEntry

            txtUnk1.Text = typarrSect1a(i).lngUnk1
            txtUnk2.Text = typarrSect1a(i).lngUnk2
            txtUnk3.Text = typarrSect1a(i).lngUnk3
            ' Stored coordinates are in units eight times finer than those shown, so a stored 800
            ' displays as 100.
            txtX.Text = typarrSect1a(i).dblX / 8
            txtY.Text = typarrSect1a(i).dblY / 8
            txtZ.Text = typarrSect1a(i).dblZ / 8
            txtUnk4.Text = typarrSect1a(i).lngUnk4
            txtLinkID.Text = typarrSect1a(i).lngLinkID
            txtAreaID.Text = typarrSect1a(i).lngAreaID
            txtNodeID.Text = typarrSect1a(i).lngNodeID
            txtPathW.Text = typarrSect1a(i).lngPathWidth
            txtNodeType.Text = typarrSect1a(i).lngNodeType
            ' Each flag byte goes through DecToBin and Cijfer with 8 and "0", and the four results
            ' are joined in order bytFlags1 to bytFlags4. This is the layout that btnOK_Click
            ' splits apart again.
            strFlags = Cijfer(DecToBin(typarrSect1a(i).bytFlags1 _
                        ), 8, "0")
            strFlags = strFlags & Cijfer(DecToBin(typarrSect1a( _
                        i).bytFlags2), 8, "0")
            strFlags = strFlags & Cijfer(DecToBin(typarrSect1a( _
                        i).bytFlags3), 8, "0")
            txtFlags.Text = strFlags & Cijfer(DecToBin(typarrSect1a( _
                        i).bytFlags4), 8, "0")

        End If

        If Sect1aUsed = False Then
            If txtEntry.Text < LBound(typarrSect1b) Or txtEntry.Text > UBound(typarrSect1b) Then
                txtUnk1.Text = ""
                txtUnk2.Text = ""
                txtUnk3.Text = ""
                txtX.Text = ""
                txtY.Text = ""
                txtZ.Text = ""
                txtUnk4.Text = ""
                txtLinkID.Text = ""
                txtAreaID.Text = ""
                txtNodeID.Text = ""
                txtPathW.Text = ""
                txtNodeType.Text = ""
                txtFlags.Text = ""
                Exit Sub
            End If

            lngEntry = txtEntry.Text
            i = lngEntry

            txtUnk1.Text = typarrSect1b(i).lngUnk1
            txtUnk2.Text = typarrSect1b(i).lngUnk2
            txtUnk3.Text = typarrSect1b(i).lngUnk3
            txtX.Text = typarrSect1b(i).dblX / 8
            txtY.Text = typarrSect1b(i).dblY / 8
            txtZ.Text = typarrSect1b(i).dblZ / 8
            txtUnk4.Text = typarrSect1b(i).lngUnk4
            txtLinkID.Text = typarrSect1b(i).lngLinkID
            txtAreaID.Text = typarrSect1b(i).lngAreaID
            txtNodeID.Text = typarrSect1b(i).lngNodeID
            txtPathW.Text = typarrSect1b(i).lngPathWidth
            txtNodeType.Text = typarrSect1b(i).lngNodeType
            strFlags = Cijfer(DecToBin(typarrSect1b(i).bytFlags1 _
                        ), 8, "0")
            strFlags = strFlags & Cijfer(DecToBin(typarrSect1b( _
                        i).bytFlags2), 8, "0")
            strFlags = strFlags & Cijfer(DecToBin(typarrSect1b( _
                        i).bytFlags3), 8, "0")
            txtFlags.Text = strFlags & Cijfer(DecToBin(typarrSect1b( _
                        i).bytFlags4), 8, "0")
        End If
        Exit Sub
' Any runtime error, such as a failed conversion, is reported in the status bar rather than in a
' dialog box, so typing is not interrupted.
Err:
        StatusBar1.Text = "Error: " & Err.Number & ", " & Err.Description
        Exit Sub
    End Sub

    ''' <summary>
    ''' Writes the boxes back into the record chosen by txtEntry, using the same checks as the
    ''' display handler but with a message box on bad input.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        On Error GoTo Err
        If blnDecompiled = False Then
            Exit Sub
        End If
        ' This check runs again at save time because txtEntry may have been edited after the
        ' fields were filled.
        If IsCijfer(txtEntry.Text) = False Then
            MsgBox("Wrong entry")
            Exit Sub
        End If

        Dim lngEntry As Long, i As Integer
        Dim dbl As Double, str(10) As String

        If Sect1aUsed = True Then
            If txtEntry.Text < LBound(typarrSect1a) Or txtEntry.Text > UBound(typarrSect1a) Then
                MsgBox("Wrong entry")
                Exit Sub
            End If

            lngEntry = txtEntry.Text
            i = lngEntry

            ' Fields are assigned one at a time, so if a later box fails to convert, the earlier
            ' fields of the record are already written, and the dialog stays open with the error
            ' shown.
            typarrSect1a(i).lngUnk1 = txtUnk1.Text
            typarrSect1a(i).lngUnk2 = txtUnk2.Text
            typarrSect1a(i).lngUnk3 = txtUnk3.Text
            ' This reverses the division by 8 made for display, so entering 12.5 stores 100.
            dbl = txtX.Text * 8
            typarrSect1a(i).dblX = dbl
            dbl = txtY.Text * 8
            typarrSect1a(i).dblY = dbl
            dbl = txtZ.Text * 8
            typarrSect1a(i).dblZ = dbl
            typarrSect1a(i).lngUnk4 = txtUnk4.Text
            typarrSect1a(i).lngLinkID = txtLinkID.Text
            typarrSect1a(i).lngAreaID = txtAreaID.Text
            typarrSect1a(i).lngNodeID = txtNodeID.Text
            typarrSect1a(i).lngPathWidth = txtPathW.Text
            typarrSect1a(i).lngNodeType = txtNodeType.Text
            ' txtFlags is cut into four 8-character pieces starting at positions 1, 9, 17 and 25,
            ' and each piece goes through BinToDec into bytFlags1 to bytFlags4.
            str(1) = Mid(txtFlags.Text, 1, 8)
            typarrSect1a(i).bytFlags1 = BinToDec(str(1))
            str(2) = Mid(txtFlags.Text, 9, 8)
            typarrSect1a(i).bytFlags2 = BinToDec(str(2))
            str(3) = Mid(txtFlags.Text, 17, 8)
            typarrSect1a(i).bytFlags3 = BinToDec(str(3))
            str(4) = Mid(txtFlags.Text, 25, 8)
            typarrSect1a(i).bytFlags4 = BinToDec(str(4))
            ' Marks this index as changed in the array that belongs to section a, keyed by the
            ' same entry number.
            blnarr1aEChan(lngEntry) = True
        End If

        If Sect1aUsed = False Then
            If txtEntry.Text < LBound(typarrSect1b) Or txtEntry.Text > UBound(typarrSect1b) Then
                MsgBox("Wrong entry")
                Exit Sub
            End If

            lngEntry = txtEntry.Text
            i = lngEntry

            typarrSect1b(i).lngUnk1 = txtUnk1.Text
            typarrSect1b(i).lngUnk2 = txtUnk2.Text
            typarrSect1b(i).lngUnk3 = txtUnk3.Text
            dbl = txtX.Text * 8
            typarrSect1b(i).dblX = dbl
            dbl = txtY.Text * 8
            typarrSect1b(i).dblY = dbl
            dbl = txtZ.Text * 8
            typarrSect1b(i).dblZ = dbl
            typarrSect1b(i).lngUnk4 = txtUnk4.Text
            typarrSect1b(i).lngLinkID = txtLinkID.Text
            typarrSect1b(i).lngAreaID = txtAreaID.Text
            typarrSect1b(i).lngNodeID = txtNodeID.Text
            typarrSect1b(i).lngPathWidth = txtPathW.Text
            typarrSect1b(i).lngNodeType = txtNodeType.Text
            str(1) = Mid(txtFlags.Text, 1, 8)
            typarrSect1b(i).bytFlags1 = BinToDec(str(1))
            str(2) = Mid(txtFlags.Text, 9, 8)
            typarrSect1b(i).bytFlags2 = BinToDec(str(2))
            str(3) = Mid(txtFlags.Text, 17, 8)
            typarrSect1b(i).bytFlags3 = BinToDec(str(3))
            str(4) = Mid(txtFlags.Text, 25, 8)
            typarrSect1b(i).bytFlags4 = BinToDec(str(4))
            blnarr1bEChan(lngEntry) = True
        End If

        ' The dialog closes and Label4 is cleared only after a full successful write; any early
        ' Exit Sub leaves both unchanged.
        Me.Close()
        Form1.DefInstance.Label4.Text = ""
        Exit Sub
Err:
        StatusBar1.Text = "Error: " & Err.Number & ", " & Err.Description
        Exit Sub
    End Sub

    ''' <summary>
    ''' The dialog closes without writing anything; edits that were typed but not confirmed with OK
    ''' are discarded.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Centers the form on the primary screen and starts with every box blank. For example, a
    ''' 400×300 form on a 1024×768 screen gets Top 234 and Left 312.
    ''' </summary>
    Private Sub frmUndefEdit1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intTop As Integer
        Dim intLeft As Integer
        'Get height/width of screen resolution applicaion is running on.
        'Divide the height/width by 2. Next, we subtract half the hight/width of the form.
        'This effectively centers the form across the screen.
        intTop = (Screen.PrimaryScreen.Bounds.Height / 2) - Me.Height / 2
        Me.Top = intTop
        intLeft = (Screen.PrimaryScreen.Bounds.Width / 2) - Me.Width / 2
        Me.Left = intLeft
        ' Clearing txtEntry first raises TextChanged, which blanks the other boxes as well, but
        ' each one is still cleared explicitly along with the status bar.
        txtEntry.Text = ""
        txtUnk1.Text = ""
        txtUnk2.Text = ""
        txtUnk3.Text = ""
        txtX.Text = ""
        txtY.Text = ""
        txtZ.Text = ""
        txtUnk4.Text = ""
        txtLinkID.Text = ""
        txtAreaID.Text = ""
        txtNodeID.Text = ""
        txtPathW.Text = ""
        txtNodeType.Text = ""
        txtFlags.Text = ""
        StatusBar1.Text = ""
    End Sub

    ''' <summary>
    ''' Focus goes to the index box each time the dialog becomes active, so the user can type an
    ''' entry number straight away.
    ''' </summary>
    Private Sub frmUndefEdit1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        txtEntry.Focus()
    End Sub
End Class
