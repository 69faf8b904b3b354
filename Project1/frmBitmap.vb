Public Class frmBitmap

    ' Each time the map is shown it is drawn again from the nodes loaded now.
    Private Sub frmBitmap_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            MaakBitmap()
            PictureBox1.Image = bmpBitmap
            PictureBox1.Invalidate()
        End If
    End Sub
End Class
