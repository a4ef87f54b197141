''' <summary>
''' The dialog that Form1.HelpToolStripMenuItem1_Click shows. Nothing gives it content, so it is
''' a plain form.
''' </summary>
Public Class Model
    Inherits Form
End Class
