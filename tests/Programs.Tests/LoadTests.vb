''' <summary>
''' Each program's Form1 made and its Load run to the end as the designer sets it: COM only, so
''' no drive is found here.
''' </summary>
Public Class LoadTests

	<Fact>
	Public Sub ObjectExplorer_goes_online()
		Run(Sub()
				Using f As New Object_Explorer.Form1()
					Assert.Empty(Show(f))
					Assert.True(CType(Part(f, "MiCOM"), MiCom).isOnLine)
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub BelriVik_shows_the_version_then_goes_online()
		Run(Sub()
				Using f As New BelriVik.Form1()
					Dim com As MiCom = Part(f, "MiCom1")
					Assert.Equal(1, Show(f).Count)
					Assert.Equal(com.version, f.Text)
					Assert.True(com.isOnLine)
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimplePosition_warns_and_refreshes()
		Run(Sub()
				Using f As New Simple_Position.Form1()
					Assert.Equal({"SimpleSpeed Warning"}, Show(f))
					' the position Load sets last, shown by the refresh Load started
					Assert.True(Until(Function() Ctl(f, "TxtBoxPOS").Text = "0"))
				End Using
			End Sub)
	End Sub

	<Fact>
	Public Sub SimpleSpeed_warns_and_refreshes()
		Run(Sub()
				Using f As New Simple_Speed.Form1()
					Assert.Equal({"SimpleSpeed Warning"}, Show(f))
					Assert.True(Until(Function() Ctl(f, "TxtBoxPOS").Text = "+0"))
				End Using
			End Sub)
	End Sub

End Class
