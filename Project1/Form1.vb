Public Class Form1

    ' The one running main window: the load thread in Module1 and the edit dialogs reach it here.
    Public Shared DefInstance As Form1

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        DefInstance = Me
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The load thread shows the hidden buttons. Their windows are made here, so that their clicks
        ' are handled on this window's thread. The progress bar, which the load thread repaints at each
        ' step, is left to be made and painted by that thread alone.
        Dim ctl As Control
        Dim hWnd As IntPtr
        For Each ctl In Me.Controls
            If ctl IsNot pbrDecompile Then hWnd = ctl.Handle
        Next
        ' The load thread waits for blnRestart and blnRestartC. It runs once, in the background, so
        ' that closing this window ends the program.
        If thrDecompile.ThreadState = Threading.ThreadState.Unstarted Then
            thrDecompile.IsBackground = True
            thrDecompile.Start()
        End If
    End Sub

    ' The load thread's error handler also catches the abort that ends a background thread when the
    ' program closes, so the program is ended here once this window has closed.
    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        End
    End Sub

    ' Open: the load thread reads strDir once blnRestart is set. This button is not one of those the
    ' thread hides, so another file can be opened after a load that failed.
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            strDir = OpenFileDialog1.FileName
            blnRestart = True
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        frmEdit1a.ShowDialog()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        frmEdit1b.ShowDialog()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        frmEdit2.ShowDialog()
    End Sub

    ' Write: the load thread writes all sections to strFout once blnRestartC is set.
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            strFout = SaveFileDialog1.FileName
            blnRestartC = True
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        frmBMP.ShowDialog()
    End Sub
End Class
