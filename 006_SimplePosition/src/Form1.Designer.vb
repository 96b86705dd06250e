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
        Me.TrackBarPOS = New System.Windows.Forms.TrackBar()
        Me.TxtBoxPOS = New System.Windows.Forms.TextBox()
        Me.UpDownACCEL = New System.Windows.Forms.NumericUpDown()
        Me.btnSTOP = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MiCOM = New DaldeTia.Com.MiCom(Me.components)
        Me.MyBMAC = New DaldeTia.Axe.BMac(Me.components)
        CType(Me.TrackBarPOS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpDownACCEL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TrackBarPOS
        '
        Me.TrackBarPOS.Location = New System.Drawing.Point(12, 115)
        Me.TrackBarPOS.Minimum = -10
        Me.TrackBarPOS.Name = "TrackBarPOS"
        Me.TrackBarPOS.Size = New System.Drawing.Size(334, 45)
        Me.TrackBarPOS.TabIndex = 0
        '
        'TxtBoxPOS
        '
        Me.TxtBoxPOS.Location = New System.Drawing.Point(129, 203)
        Me.TxtBoxPOS.Name = "TxtBoxPOS"
        Me.TxtBoxPOS.Size = New System.Drawing.Size(100, 20)
        Me.TxtBoxPOS.TabIndex = 1
        '
        'UpDownACCEL
        '
        Me.UpDownACCEL.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.UpDownACCEL.Location = New System.Drawing.Point(129, 177)
        Me.UpDownACCEL.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.UpDownACCEL.Name = "UpDownACCEL"
        Me.UpDownACCEL.Size = New System.Drawing.Size(100, 20)
        Me.UpDownACCEL.TabIndex = 2
        Me.UpDownACCEL.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'btnSTOP
        '
        Me.btnSTOP.Location = New System.Drawing.Point(129, 229)
        Me.btnSTOP.Name = "btnSTOP"
        Me.btnSTOP.Size = New System.Drawing.Size(100, 23)
        Me.btnSTOP.TabIndex = 3
        Me.btnSTOP.Text = "STOP"
        Me.btnSTOP.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 99)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "-100"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(318, 99)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "+100"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 179)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "ACCEL_TIME (ms)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(65, 206)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "POSITION"
        '
        'MiCOM
        '
        Me.MiCOM.baudratesCanEnabled = New String() {"1000"}
        Me.MiCOM.baudratesEnabled = New String() {"38400"}
        Me.MiCOM.DesignName = "MiCOM [DaldeTia.Com.MiCom]"
        Me.MiCOM.portsAddress = New String(-1) {}
        Me.MiCOM.portsDisabled = New String() {"CAN", "ETH"}
        Me.MiCOM.portsEnabled = New String(-1) {}
        Me.MiCOM.protocolesEnabled = New String() {"XON"}
        Me.MiCOM.typesModuleEnabled = New String() {"µMAC", "DMAC17", "DMAC23", "DMAC34", "BMAC", "BMAC_H"}
        Me.MiCOM.visualComponentsRefreshPeriod = 2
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
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.Simple_Position.My.Resources.Resources.logomidi
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(358, 272)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSTOP)
        Me.Controls.Add(Me.UpDownACCEL)
        Me.Controls.Add(Me.TxtBoxPOS)
        Me.Controls.Add(Me.TrackBarPOS)
        Me.Name = "Form1"
        Me.Text = "Simple Position"
        CType(Me.TrackBarPOS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpDownACCEL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TrackBarPOS As System.Windows.Forms.TrackBar
    Friend WithEvents TxtBoxPOS As System.Windows.Forms.TextBox
    Friend WithEvents UpDownACCEL As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSTOP As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MiCOM As DaldeTia.Com.MiCom
    Private WithEvents MyBMAC As DaldeTia.Axe.BMac
End Class
