' Brings the module link online when the form loads, warns if no module is installed, and
' registers ScanPosition for periodic refresh so the text box keeps showing MyBMAC.Position. The
' acceleration spinner sets both ramp times, the trackbar sends absolute move targets, and Stop
' halts the motor and then switches power off after a pause.
Imports System.Threading

Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        MiCOM.SetOnLine()

        ' Only a warning is shown here, and loading continues even with zero modules.
        If MiCOM.modulesInstalled.Count = 0 Then
            MessageBox.Show("No module found." & Environment.NewLine & "Please check supply and connections", _
                            "SimpleSpeed Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' define the periodical swap 
        MiCOM.AddVisualComponentsRefresh(AddressOf ScanPosition)
        ' Start  the periodical swap 
        MiCOM.StartVisualComponentsRefresh()

        MyBMAC.Accel_Time = UpDownACCEL.Value.ToString
        MyBMAC.Decel_Time = MyBMAC.Accel_Time
        MyBMAC.High_Speed = "10000"
        MyBMAC.Position = "0"

    End Sub

    ''' <summary>
    ''' Runs on each periodic refresh registered in Form1_Load.
    ''' </summary>
    Private Sub ScanPosition()

        TxtBoxPOS.Text = MyBMAC.Position

    End Sub

    ''' <summary>
    ''' The one-second sleep runs on the form's thread, so the form does not respond until power is
    ''' switched off.
    ''' </summary>
    Private Sub btnSTOP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTOP.Click

        ' stop the motor
        MyBMAC.Stop()
        ' wait the stop to be done
        Thread.Sleep(1000)
        ' disable supply
        MyBMAC.Power = DaldeTia.Axe.MIAxe.OnOffOptions.OFF

    End Sub

    Private Sub UpDownACCEL_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpDownACCEL.ValueChanged

        MyBMAC.Accel_Time = UpDownACCEL.Value.ToString
        MyBMAC.Decel_Time = MyBMAC.Accel_Time

    End Sub

    Private Sub TrackBarPOS_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarPOS.Scroll

        ' Each trackbar step is 10000 position units, so a value of 3 sends "30000".
        MyBMAC.Move_To = (TrackBarPOS.Value * 10000).ToString

    End Sub


End Class
