<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlasticGuitarSynthesizer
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
        Me.ddlGameControllers = New System.Windows.Forms.ComboBox
        Me.btnLaunch = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ddlGameControllers
        '
        Me.ddlGameControllers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddlGameControllers.FormattingEnabled = True
        Me.ddlGameControllers.Location = New System.Drawing.Point(12, 12)
        Me.ddlGameControllers.Name = "ddlGameControllers"
        Me.ddlGameControllers.Size = New System.Drawing.Size(283, 21)
        Me.ddlGameControllers.TabIndex = 9
        '
        'btnLaunch
        '
        Me.btnLaunch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLaunch.Location = New System.Drawing.Point(301, 12)
        Me.btnLaunch.Name = "btnLaunch"
        Me.btnLaunch.Size = New System.Drawing.Size(75, 23)
        Me.btnLaunch.TabIndex = 10
        Me.btnLaunch.Text = "Launch"
        Me.btnLaunch.UseVisualStyleBackColor = True
        '
        'PlasticGuitarSynthesizer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(388, 51)
        Me.Controls.Add(Me.ddlGameControllers)
        Me.Controls.Add(Me.btnLaunch)
        Me.Name = "PlasticGuitarSynthesizer"
        Me.Text = "Plastic Guitar Synthesizer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ddlGameControllers As System.Windows.Forms.ComboBox
    Friend WithEvents btnLaunch As System.Windows.Forms.Button

End Class
