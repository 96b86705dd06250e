' the drive tests share the stand-in drive's fixed ports
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a program's Form1 as the program does, on a thread of its own, and reads the stand-in
''' drive back through a separate MiCom.
''' </summary>
Friend Module Ui

	' the body on an STA thread that owns the forms it makes; its failure is the test's
	Friend Sub Run(body As Action)
		Dim failure As Exception = Nothing
		Dim t As New Thread(Sub()
								Try
									body()
								Catch ex As Exception
									failure = ex
								End Try
							End Sub)
		t.SetApartmentState(ApartmentState.STA)
		t.Start()
		t.Join()
		If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
	End Sub

	' a component the designer made (a Friend WithEvents member of the form)
	Friend Function Part(f As Form, name As String) As Object
		Return f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f, Nothing)
	End Function

	Friend Function Ctl(f As Form, name As String) As Control
		Return f.Controls.Find(name, True)(0)
	End Function

	' Shows the form, so its Load runs; a timer on this thread closes each modal box Load opens.
	' Returns the captions of the boxes closed.
	Friend Function Show(f As Form) As List(Of String)
		Dim boxes As New List(Of String)
		Dim closer As New System.Windows.Forms.Timer With {.Interval = 300}
		AddHandler closer.Tick, Sub()
									For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
										If box IsNot f AndAlso box.Modal Then
											boxes.Add(box.Text)
											box.Close()
										End If
									Next
								End Sub
		closer.Start()
		f.Show()
		closer.Dispose()
		Return boxes
	End Function

	' pumps the form's messages (MiCom's refresh timer) until the condition holds
	Friend Function Until(condition As Func(Of Boolean)) As Boolean
		Dim limit As Date = Date.Now.AddSeconds(10)
		Do
			Application.DoEvents()
			If condition() Then Return True
			Thread.Sleep(50)
		Loop While Date.Now < limit
		Return False
	End Function

	' the stand-in drive with one BMAC at address 0, the address the programs' designers give
	Friend Function Drive() As Drive
		Dim ip As String = If(Environment.GetEnvironmentVariable("DALDETIA_ETH_DISCOVERY"), "127.0.0.1")
		Environment.SetEnvironmentVariable("DALDETIA_ETH_DISCOVERY", ip)
		Dim d As New Drive(ip, "0", "BMAC")
		d.Start()
		Return d
	End Function

	' the only change a test makes to a form: its MiCom on the Ethernet link instead of COM
	Friend Sub ToEth(com As MiCom)
		com.portsDisabled = New String() {}
		com.portsEnabled = New String() {"ETH"}
	End Sub

	' the drive's module 0 read through a MiCom of its own
	Friend Function Reader() As BMac
		Dim com As New MiCom()
		ToEth(com)
		Dim axe As New BMac()
		axe._Dialog = com
		axe.Address = 0
		com.SetOnLine()
		Return axe
	End Function

End Module
