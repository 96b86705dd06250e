''' <summary>
''' Buttons drive BMac1 by setting its speed to "1000" or calling Halt; loading shows both
''' components' versions, then calls SetOnLine.
''' </summary>
Public Class Form1
    

    Private Sub BP_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BP_Start.Click
        BMac1.Move_Speed = "1000"
    End Sub

    Private Sub BP_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BP_Stop.Click
        BMac1.Halt()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.MiCom1.version
        MsgBox(Me.BMac1.Version)
        ' MsgBox is modal, so this runs only after the version box is closed.
        Me.MiCom1.SetOnLine()
    End Sub
End Class
