''' <summary>
''' Asks whether to clear the instrument's file memory; OK or Cancel is its DialogResult.
''' </summary>
Public Class Clear_Memory_Dialog
End Class
