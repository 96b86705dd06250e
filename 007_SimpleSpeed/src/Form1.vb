' Connects to the modules on load, warns if none are installed, then refreshes the position box
' periodically, sets speed from the trackbar and stops the axis before powering it off.
Imports DaldeTia

Public Class Form1
	
	Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		MiCOM.SetOnLine
		If (MiCOM.modulesInstalled.Count = 0) Then
			MessageBox.Show("No module found." & _
			                Environment.NewLine & "Please check supply and connections", _
			                "SimpleSpeed Warning", _
			                MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End If
		' ScanPosition is registered before the refresh starts.
		MiCOM.AddVisualComponentsRefresh(AddressOf ScanPosition)
		MiCOM.StartVisualComponentsRefresh
	End Sub
	
	'Launches position read and display
	Private Sub ScanPosition
		TxtBoxPOS.Text = Me.MyBMAC.Position
	End Sub
	
	'Launches moving
	Private Sub TrackBarSpeed_Scroll(sender As Object, e As EventArgs) Handles TrackBarSpeed.Scroll
		' The trackbar value is scaled by 100 and sent as text, so a value of 5 sends "500".
		Me.MyBMAC.Move_Speed = (TrackBarSpeed.Value * 100).ToString
	End Sub
	
	'Launches Stop
	Private Sub btnSTOP_Click(sender As Object, e As EventArgs) Handles btnSTOP.Click
		Me.MyBMAC.Stop
		TrackBarSpeed.Value = 0
		Threading.Thread.Sleep(500)
		Me.MyBMAC.Power = Axe.BMac.OnOffOptions.Off
	End Sub
	
End Class
