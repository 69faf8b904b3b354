Imports System.Reflection

''' <summary>
''' Answers the modal boxes that the form under test opens, from a timer that ticks inside their
''' modal loop, and keeps what each one said (Mono's message box keeps its text in msgbox_text).
''' A file dialog is accepted with the name already set on it, as a user pressing Open.
''' </summary>
Friend Class ModalBoxes
    Implements IDisposable
    Private ReadOnly timer As New Timer With {.Interval = 100}
    Public ReadOnly Said As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK

    Public Sub New(main As Form)
        AddHandler timer.Tick, Sub() Close(main)
        timer.Start()
    End Sub

    Private Sub Close(main As Form)
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(fm) fm IsNot main AndAlso fm.Modal).ToArray()
            Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Said.Add(If(text Is Nothing, box.GetType().Name, CStr(text.GetValue(box))))
            Dim open = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Open")
            If open IsNot Nothing Then open.PerformClick() Else box.DialogResult = Answer
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
