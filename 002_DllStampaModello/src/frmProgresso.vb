''' <summary>
''' Shows the progress of a print in its caption.
''' </summary>
Public Class frmProgresso
    Inherits Form

    Public Sub New()
        Width = 500
        Height = 80
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
