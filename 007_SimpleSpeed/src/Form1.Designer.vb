<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
	Inherits System.Windows.Forms.Form

	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer

	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.TrackBarSpeed = New System.Windows.Forms.TrackBar()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.TxtBoxPOS = New System.Windows.Forms.TextBox()
		Me.btnSTOP = New System.Windows.Forms.Button()
		Me.MiCOM = New DaldeTia.Com.MiCom(Me.components)
		Me.MyBMAC = New DaldeTia.Axe.BMac(Me.components)
		CType(Me.TrackBarSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TrackBarSpeed
		'
		Me.TrackBarSpeed.LargeChange = 10
		Me.TrackBarSpeed.Location = New System.Drawing.Point(12, 110)
		Me.TrackBarSpeed.Maximum = 100
		Me.TrackBarSpeed.Minimum = -100
		Me.TrackBarSpeed.Name = "TrackBarSpeed"
		Me.TrackBarSpeed.Size = New System.Drawing.Size(286, 45)
		Me.TrackBarSpeed.TabIndex = 0
		Me.TrackBarSpeed.TickFrequency = 10
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(12, 94)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(55, 13)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "-100 RPM"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(243, 94)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(58, 13)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "+100 RPM"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(127, 94)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(43, 13)
		Me.Label3.TabIndex = 1
		Me.Label3.Text = "SPEED"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(12, 158)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(126, 13)
		Me.Label4.TabIndex = 1
		Me.Label4.Text = "POSITION (1/10.000rev)"
		'
		'TxtBoxPOS
		'
		Me.TxtBoxPOS.Location = New System.Drawing.Point(15, 174)
		Me.TxtBoxPOS.Name = "TxtBoxPOS"
		Me.TxtBoxPOS.Size = New System.Drawing.Size(123, 20)
		Me.TxtBoxPOS.TabIndex = 2
		'
		'btnSTOP
		'
		Me.btnSTOP.Location = New System.Drawing.Point(144, 172)
		Me.btnSTOP.Name = "btnSTOP"
		Me.btnSTOP.Size = New System.Drawing.Size(75, 23)
		Me.btnSTOP.TabIndex = 3
		Me.btnSTOP.Text = "STOP"
		Me.btnSTOP.UseVisualStyleBackColor = True
		'
		'MiCOM
		'
		Me.MiCOM.baudratesCanEnabled = New String() {"1000"}
		Me.MiCOM.baudratesEnabled = New String() {"38400"}
		Me.MiCOM.DesignName = "MiCOM [DaldeTia.Com.MiCom]"
		Me.MiCOM.portsAddress = New String(-1) {}
		Me.MiCOM.portsDisabled = New String() {"CAN", "ETH"}
		Me.MiCOM.portsEnabled = New String() {"COM"}
		Me.MiCOM.protocolesEnabled = New String() {"XON"}
		Me.MiCOM.typesModuleEnabled = New String() {"µMAC", "DMAC17", "DMAC23", "DMAC34", "BMAC", "BMAC_H"}
		Me.MiCOM.visualComponentsRefreshPeriod = CType(2,Short)
		'
		'MyBMAC
		'
		Me.MyBMAC._Dialog = Me.MiCOM
		Me.MyBMAC.Address = 0
		Me.MyBMAC.DesignName = "MyBMAC [DaldeTia.Axe.BMac]"
		Me.MyBMAC.Type = "BMAC"
		'
		'Form1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackgroundImage = My.Resources.Resources.logomidi
		Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.ClientSize = New System.Drawing.Size(310, 223)
		Me.Controls.Add(Me.btnSTOP)
		Me.Controls.Add(Me.TxtBoxPOS)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.TrackBarSpeed)
		Me.Name = "Form1"
		Me.Text = "Form1"
		CType(Me.TrackBarSpeed, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(false)
		Me.PerformLayout

End Sub
    Friend WithEvents TrackBarSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtBoxPOS As System.Windows.Forms.TextBox
	Friend WithEvents btnSTOP As System.Windows.Forms.Button
    Friend WithEvents MiCOM As DaldeTia.Com.MiCom
    Private WithEvents MyBMAC As DaldeTia.Axe.BMac

End Class
