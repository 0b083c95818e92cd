''' <summary>
''' Shows the command-line values and the viewer's version; HZCrystalViewer fills the text boxes.
''' </summary>
Public Class frmInfo
End Class
