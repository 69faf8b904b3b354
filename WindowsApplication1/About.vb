' The about box that Form1's About button opens.
Public Class About

End Class
