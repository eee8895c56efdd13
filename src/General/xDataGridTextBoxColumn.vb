' Makes a grid text column's protected GetPreferredSize callable, so callers can measure a
' string's display size.
Imports System.Windows.Forms
Namespace General
Public Class xDataGridTextBoxColumn
    Inherits DataGridTextBoxColumn

    Public Function GetPrefSize(ByVal g As Graphics, ByVal thisString As String) As Size
        Return Me.GetPreferredSize(g, thisString)
    End Function
End Class
End Namespace
