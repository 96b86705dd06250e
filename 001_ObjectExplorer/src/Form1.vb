''' <summary>
''' Calls MiCOM.SetOnLine once, when the form first loads.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MiCOM.SetOnLine()
    End Sub
End Class
