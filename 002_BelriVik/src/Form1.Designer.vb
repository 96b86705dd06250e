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
        Me.MiCom1 = New DaldeTia.Com.MiCom(Me.components)
        Me.BP_Start = New System.Windows.Forms.Button()
        Me.BMac1 = New DaldeTia.Axe.BMac(Me.components)
        Me.BP_Stop = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'MiCom1
        '
        Me.MiCom1.baudratesCanEnabled = New String() {"1000"}
        Me.MiCom1.baudratesEnabled = New String() {"38400", "115200"}
        Me.MiCom1.portsAddress = New String(-1) {}
        Me.MiCom1.portsDisabled = New String() {"CAN", "ETH"}
        Me.MiCom1.portsEnabled = New String(-1) {}
        Me.MiCom1.protocolesEnabled = New String() {"XON"}
        Me.MiCom1.typesModuleEnabled = New String() {"µMAC", "DMAC17", "DMAC23", "DMAC34", "BMAC", "BMAC_H"}
        '
        'BP_Start
        '
        Me.BP_Start.Location = New System.Drawing.Point(12, 12)
        Me.BP_Start.Name = "BP_Start"
        Me.BP_Start.Size = New System.Drawing.Size(75, 23)
        Me.BP_Start.TabIndex = 0
        Me.BP_Start.Text = "Start"
        Me.BP_Start.UseVisualStyleBackColor = True
        '
        'BMac1
        '
        Me.BMac1._Dialog = Me.MiCom1
        Me.BMac1.Address = 0
        Me.BMac1.DesignName = "BMac1 [DaldeTia.Axe.BMac]"
        Me.BMac1.Label = Nothing
        Me.BMac1.Move_On = "+0"
        Me.BMac1.Move_Speed = "+0"
        Me.BMac1.Move_To = "+0"
        Me.BMac1.Type = "BMAC"
        '
        'BP_Stop
        '
        Me.BP_Stop.Location = New System.Drawing.Point(93, 12)
        Me.BP_Stop.Name = "BP_Stop"
        Me.BP_Stop.Size = New System.Drawing.Size(75, 23)
        Me.BP_Stop.TabIndex = 1
        Me.BP_Stop.Text = "Stop"
        Me.BP_Stop.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(397, 74)
        Me.Controls.Add(Me.BP_Stop)
        Me.Controls.Add(Me.BP_Start)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MiCom1 As DaldeTia.Com.MiCom
    Friend WithEvents BP_Start As System.Windows.Forms.Button
    Private WithEvents BMac1 As DaldeTia.Axe.BMac
    Friend WithEvents BP_Stop As System.Windows.Forms.Button

End Class
