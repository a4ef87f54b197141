''' <summary>
''' The preset grid on TabCH. Form1 uses only what DataGridView has.
''' </summary>
Public Class DataGridViewPlus
    Inherits DataGridView
End Class
