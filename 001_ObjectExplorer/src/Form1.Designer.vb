<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.MiCOM = New DaldeTia.Com.MiCom(Me.components)
        Me.MyBMAC = New DaldeTia.Axe.BMac(Me.components)
        Me.SuspendLayout()
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Location = New System.Drawing.Point(13, 75)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.SelectedObject = Me.MyBMAC
        Me.PropertyGrid1.Size = New System.Drawing.Size(406, 441)
        Me.PropertyGrid1.TabIndex = 0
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
        Me.BackgroundImage = My.Resources.Resources.logomidi
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(431, 528)
        Me.Controls.Add(Me.PropertyGrid1)
        Me.Name = "Form1"
        Me.Text = "Object Explorer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents MiCOM As DaldeTia.Com.MiCom
    Private WithEvents MyBMAC As DaldeTia.Axe.BMac

End Class
