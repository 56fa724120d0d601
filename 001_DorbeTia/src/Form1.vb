''' <summary>
''' Dialog for editing combo box rows, one row per line of TextBox1.
''' </summary>
Public Class Form1

End Class
