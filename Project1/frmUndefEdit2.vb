Option Strict Off
Option Explicit On
Public Class frmUndefEdit2
	Inherits System.Windows.Forms.Form
	
	Private Sub frmUndefEdit2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
           ' Centres the form on the primary screen. For example, a 1080-pixel-high screen and a
           ' 400-pixel form give Top = 540 - 200 = 340.
           Me.Top = (Screen.PrimaryScreen.Bounds.Height / 2) - (Me.Height / 2)
           Me.Left = (Screen.PrimaryScreen.Bounds.Width / 2) - (Me.Width / 2)

           ' Every box starts empty, and nothing is shown until the entry text changes.
           txtEntry.Text = vbNullString
		txtUnkA1.Text = vbNullString
		txtUnkA2.Text = vbNullString
		txtUnkA3.Text = vbNullString
		txtUnkA4.Text = vbNullString
		txtAreaID.Text = vbNullString
		txtNodeID.Text = vbNullString
		txtUnkB1.Text = vbNullString
		txtUnkB2.Text = vbNullString
		txtUnkB3.Text = vbNullString
		txtUnkB4.Text = vbNullString
		txtUnkB5.Text = vbNullString
		txtUnkB6.Text = vbNullString
		StatusBar1.Text = vbNullString
       End Sub

       Private Sub txtEntry_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEntry.TextChanged
           ' A failed conversion jumps to the handler, which reports it in the status bar. Any
           ' boxes filled before the failure keep their new values.
           On Error GoTo IhaveError
           ' While the flag is False, typing changes nothing and the boxes keep whatever they
           ' showed before.
           If blnDecompiled = True Then
               ' Text that IsCijfer rejects clears every box, so values from an earlier index are
               ' not left on screen.
               If IsCijfer(txtEntry.Text) = False Then
                   txtUnkA1.Text = vbNullString
                   txtUnkA2.Text = vbNullString
                   txtUnkA3.Text = vbNullString
                   txtUnkA4.Text = vbNullString
                   txtAreaID.Text = vbNullString
                   txtNodeID.Text = vbNullString
                   txtUnkB1.Text = vbNullString
                   txtUnkB2.Text = vbNullString
                   txtUnkB3.Text = vbNullString
                   txtUnkB4.Text = vbNullString
                   txtUnkB5.Text = vbNullString
                   txtUnkB6.Text = vbNullString
               Else
                   ' The index must lie inside the array bounds. With bounds 0..9, "12" clears the
                   ' boxes and "3" loads record 3.
                   If CLng(txtEntry.Text) < LBound(typarrSect2) Or CLng(txtEntry.Text) > UBound(typarrSect2) Then
                       txtUnkA1.Text = vbNullString
                       txtUnkA2.Text = vbNullString
                       txtUnkA3.Text = vbNullString
                       txtUnkA4.Text = vbNullString
                       txtAreaID.Text = vbNullString
                       txtNodeID.Text = vbNullString
                       txtUnkB1.Text = vbNullString
                       txtUnkB2.Text = vbNullString
                       txtUnkB3.Text = vbNullString
                       txtUnkB4.Text = vbNullString
                       txtUnkB5.Text = vbNullString
                       txtUnkB6.Text = vbNullString
                   Else
                       Dim j As Integer
                       j = CLng(txtEntry.Text)

                       txtUnkA1.Text = CStr(typarrSect2(j).bytUnkA1)
                       txtUnkA2.Text = CStr(typarrSect2(j).bytUnkA2)
                       txtUnkA3.Text = CStr(typarrSect2(j).bytUnkA3)
                       txtUnkA4.Text = CStr(typarrSect2(j).bytUnkA4)
                       txtAreaID.Text = CStr(typarrSect2(j).lngAreaID)
                       txtNodeID.Text = CStr(typarrSect2(j).lngNodeID)
                       txtUnkB1.Text = CStr(typarrSect2(j).bytUnkB1)
                       txtUnkB2.Text = CStr(typarrSect2(j).bytUnkB2)
                       txtUnkB3.Text = CStr(typarrSect2(j).bytUnkB3)
                       txtUnkB4.Text = CStr(typarrSect2(j).bytUnkB4)
                       txtUnkB5.Text = CStr(typarrSect2(j).bytUnkB5)
                       txtUnkB6.Text = CStr(typarrSect2(j).bytUnkB6)
                   End If
               End If
           End If
           Exit Sub
IhaveError: 
           StatusBar1.Text = "Error: " & CStr(Err.Number) & ", " & Err.Description
       End Sub

       Private Sub frmUndefEdit2_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
           ' Focus returns to the entry box each time the form becomes active.
           txtEntry.Focus()
       End Sub

       Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
           ' Closes without writing, so typarrSect2 keeps its current contents.
           Me.Close()
       End Sub
	
	Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
		Dim j As Integer
           On Error GoTo IhaveError
           If blnDecompiled = True Then
               ' Applies the same checks as the text-changed handler, but reports a bad index with
               ' a message box and leaves the form open.
               If IsCijfer(txtEntry.Text) = False Then
                   MsgBox("Wrong entry")
               Else
                   If CLng(txtEntry.Text) < LBound(typarrSect2) Or CLng(txtEntry.Text) > UBound(typarrSect2) Then
                       MsgBox("Wrong entry")
                   Else
                       ' Fields are written one at a time into a copy of the record, which
                       ' replaces it once all have converted. If a conversion fails, the record
                       ' keeps its old values and the error shows in the status bar.
                       j = CLng(txtEntry.Text)
                       Dim rec As typSect2 = typarrSect2(j)
                       'turn text into variable
                       rec.bytUnkA1 = CByte(txtUnkA1.Text)
                       rec.bytUnkA2 = CByte(txtUnkA2.Text)
                       rec.bytUnkA3 = CByte(txtUnkA3.Text)
                       rec.bytUnkA4 = CByte(txtUnkA4.Text)
                       ' CShort limits the area and node IDs to -32768..32767, while the byte
                       ' fields accept only 0..255. For example, "256" in a byte box raises an
                       ' overflow and goes to the handler.
                       rec.lngAreaID = CShort(txtAreaID.Text)
                       rec.lngNodeID = CShort(txtNodeID.Text)
                       rec.bytUnkB1 = CByte(txtUnkB1.Text)
                       rec.bytUnkB2 = CByte(txtUnkB2.Text)
                       rec.bytUnkB3 = CByte(txtUnkB3.Text)
                       rec.bytUnkB4 = CByte(txtUnkB4.Text)
                       rec.bytUnkB5 = CByte(txtUnkB5.Text)
                       rec.bytUnkB6 = CByte(txtUnkB6.Text)
                       typarrSect2(j) = rec
                       ' Close does not end this procedure, so Label4 on the main form's default
                       ' instance is still cleared afterwards.
                       Me.Close()
                       Form1.DefInstance.Label4.Text = vbNullString
                   End If
               End If
           End If
           Exit Sub
IhaveError: 
           ' The form stays open after an error, so the user can correct the offending box and
           ' press OK again.
           StatusBar1.Text = "Error: " & CStr(Err.Number) & ", " & Err.Description
       End Sub
End Class
