''' <summary>
''' The motor jobs through each program's own Form1 on the stand-in drive, its MiCom pointed at
''' the Ethernet link before Load; the drive is read back through a separate MiCom.
''' </summary>
<Collection("Drive")>
Public Class DriveTests

	' the user moving a slider: its value, then its Scroll event
	Private Shared Sub Slide(bar As TrackBar, value As Integer)
		' Setting Value raises ValueChanged but not Scroll, so without the next line the form's
		' Scroll handler would never run.
		bar.Value = value
		' OnScroll is protected, so it is reached by reflection; it raises Scroll just as a drag
		' by the user would.
		GetType(TrackBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, {EventArgs.Empty})
	End Sub

	<Fact>
	Public Sub ObjectExplorer_grid_reads_the_drive()
		' Run executes the body on its own STA thread; Using disposes the drive and the form after
		' every test, freeing the fixed ports for the next one.
		Run(Sub()
				Using d = Drive(), f As New Object_Explorer.Form1()
					' The ports must change before Show, because Load is what takes the MiCom
					' online.
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Reader().Position = "+4321"
					Dim grid As PropertyGrid = Ctl(f, "PropertyGrid1")
					' The position was written through a separate MiCom, so the grid must re-read
					' its values to show it.
					grid.Refresh()
					Dim item As GridItem = grid.SelectedGridItem
					' SelectedGridItem may be any row, so the walk climbs to the root before
					' searching.
					Do While item.Parent IsNot Nothing
						item = item.Parent
					Loop
					' The search covers two levels, root to category to property, so it finds
					' Position only if that row sits under a category.
					Dim position = item.GridItems.Cast(Of GridItem).SelectMany(Function(c) c.GridItems.Cast(Of GridItem)).
						First(Function(c) c.PropertyDescriptor.Name = "Position")
					Assert.Equal("+4321", position.Value)
				End Using
			End Sub)
	End Sub

	' the editor service of a PropertyGrid, as the user answering the move box with a value
	Private Class MoveBox
		Implements IServiceProvider, System.Windows.Forms.Design.IWindowsFormsEditorService
		''' <summary>
		''' Every service request gets this object, so the editor finds its editor service here
		''' whatever type it asks for.
		''' </summary>
		Public Function GetService(t As Type) As Object Implements IServiceProvider.GetService
			Return Me
		End Function
		Public Function ShowDialog(box As Form) As DialogResult Implements System.Windows.Forms.Design.IWindowsFormsEditorService.ShowDialog
			' Acts as the user: fills the box's first TextBox with 1500 and confirms with OK.
			box.Controls.OfType(Of TextBox)().First().Text = "1500"
			Return DialogResult.OK
		End Function
		Public Sub CloseDropDown() Implements System.Windows.Forms.Design.IWindowsFormsEditorService.CloseDropDown
		End Sub
		Public Sub DropDownControl(c As Control) Implements System.Windows.Forms.Design.IWindowsFormsEditorService.DropDownControl
		End Sub
	End Class

	<Fact>
	Public Sub ObjectExplorer_Move_Speed_row_edits_and_starts_the_move()
		Run(Sub()
				Using d = Drive(), f As New Object_Explorer.Form1()
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Dim axe As Object = CType(Ctl(f, "PropertyGrid1"), PropertyGrid).SelectedObject
					Dim row = System.ComponentModel.TypeDescriptor.GetProperties(axe)("MoveSpeed_pv")
					Dim editor = CType(row.GetEditor(GetType(System.Drawing.Design.UITypeEditor)), System.Drawing.Design.UITypeEditor)
					' The editor runs with no context; its result is written back through the
					' descriptor, and that write is what the test expects to start the move, so
					' Profile_Speed reads "+1500".
					row.SetValue(axe, editor.EditValue(Nothing, New MoveBox(), row.GetValue(axe)))
					Assert.Equal("+1500", Reader().Profile_Speed)
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub BelriVik_Start_sends_the_speed_and_Stop_halts()
		Run(Sub()
				Using d = Drive(), f As New BelriVik.Form1()
					ToEth(Part(f, "MiCom1"))
					Show(f)
					Dim drive = Reader()
					' PerformClick raises Click synchronously, so the drive can be read right
					' after it.
					CType(Ctl(f, "BP_Start"), Button).PerformClick()
					Assert.Equal("+1000", drive.Profile_Speed)
					CType(Ctl(f, "BP_Stop"), Button).PerformClick()
					Assert.Equal("+0", drive.Profile_Speed)
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimplePosition_slider_moves_to_the_position()
		Run(Sub()
				Using d = Drive(), f As New Simple_Position.Form1()
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Dim drive = Reader()
					' Load set the high speed to 10000: one notch, 10000, is reached in a second
					Slide(Ctl(f, "TrackBarPOS"), 1)
					' Reaching the position takes time, so Until pumps messages and polls for up
					' to ten seconds.
					Assert.True(Until(Function() drive.Position = "+10000"))
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimplePosition_accel_box_sets_both_ramps()
		Run(Sub()
				Using d = Drive(), f As New Simple_Position.Form1()
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Dim drive = Reader()
					' Checks the ramp value Load left, before the box changes it.
					Assert.Equal("500", drive.Accel_Time)
					CType(Ctl(f, "UpDownACCEL"), NumericUpDown).Value = 700
					Assert.Equal("700", drive.Accel_Time)
					Assert.Equal("700", drive.Decel_Time)
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimplePosition_STOP_stops_and_powers_off()
		Run(Sub()
				Using d = Drive(), f As New Simple_Position.Form1()
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Dim drive = Reader()
					' Power and speed are set through the reader first, so STOP has a running
					' state to undo.
					drive.Power = MIAxe.OnOffOptions.ON
					drive.Move_Speed = "500"
					CType(Ctl(f, "btnSTOP"), Button).PerformClick()
					Assert.Equal("+0", drive.Profile_Speed)
					Assert.Equal(MIAxe.OnOffOptions.OFF, drive.Power)
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimplePosition_refresh_shows_the_position()
		Run(Sub()
				Using d = Drive(), f As New Simple_Position.Form1()
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Reader().Position = "+1234"
					' The text box is updated only by MiCom's refresh timer, so it is polled
					' rather than read once.
					Assert.True(Until(Function() Ctl(f, "TxtBoxPOS").Text = "+1234"))
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimpleSpeed_slider_sets_the_speed()
		Run(Sub()
				Using d = Drive(), f As New Simple_Speed.Form1()
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Dim drive = Reader()
					Slide(Ctl(f, "TrackBarSpeed"), -25)
					' A slider value of -25 is expected to give -2500, a scale of 100 per notch.
					Assert.Equal("-2500", drive.Profile_Speed)
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimpleSpeed_STOP_stops_and_powers_off()
		Run(Sub()
				Using d = Drive(), f As New Simple_Speed.Form1()
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Dim drive = Reader()
					drive.Power = MIAxe.OnOffOptions.ON
					Slide(Ctl(f, "TrackBarSpeed"), 25)
					CType(Ctl(f, "btnSTOP"), Button).PerformClick()
					Assert.Equal("+0", drive.Profile_Speed)
					Assert.Equal(MIAxe.OnOffOptions.OFF, drive.Power)
					' STOP must also return the slider to zero.
					Assert.Equal(0, CType(Ctl(f, "TrackBarSpeed"), TrackBar).Value)
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimpleSpeed_refresh_shows_the_position()
		Run(Sub()
				Using d = Drive(), f As New Simple_Speed.Form1()
					ToEth(Part(f, "MiCOM"))
					Show(f)
					Reader().Position = "+1234"
					Assert.True(Until(Function() Ctl(f, "TxtBoxPOS").Text = "+1234"))
				End Using
			End Sub)
	End Sub

End Class
