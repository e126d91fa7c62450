<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GuitarInterface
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GuitarInterface))
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnLoad = New System.Windows.Forms.Button
        Me.lblSwitch = New System.Windows.Forms.Label
        Me.chkSquareWave = New System.Windows.Forms.CheckBox
        Me.tbDuration = New System.Windows.Forms.TrackBar
        Me.Label2 = New System.Windows.Forms.Label
        Me.grbGuitar = New System.Windows.Forms.GroupBox
        Me.tsGuitar = New GuitarControls.ToneSelector
        Me.grbSolo = New System.Windows.Forms.GroupBox
        Me.tsSolo = New GuitarControls.ToneSelector
        Me.chkAutoPlay = New System.Windows.Forms.CheckBox
        CType(Me.tbDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbGuitar.SuspendLayout()
        Me.grbSolo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(141, 181)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 14
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnLoad
        '
        Me.btnLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoad.Location = New System.Drawing.Point(60, 181)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnLoad.TabIndex = 15
        Me.btnLoad.Text = "Load"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'lblSwitch
        '
        Me.lblSwitch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSwitch.AutoSize = True
        Me.lblSwitch.Location = New System.Drawing.Point(14, 186)
        Me.lblSwitch.Name = "lblSwitch"
        Me.lblSwitch.Size = New System.Drawing.Size(0, 13)
        Me.lblSwitch.TabIndex = 11
        '
        'chkSquareWave
        '
        Me.chkSquareWave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSquareWave.AutoSize = True
        Me.chkSquareWave.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSquareWave.Location = New System.Drawing.Point(14, 157)
        Me.chkSquareWave.Name = "chkSquareWave"
        Me.chkSquareWave.Size = New System.Drawing.Size(89, 17)
        Me.chkSquareWave.TabIndex = 22
        Me.chkSquareWave.Text = "SquareWave"
        Me.chkSquareWave.UseVisualStyleBackColor = True
        '
        'tbDuration
        '
        Me.tbDuration.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbDuration.LargeChange = 25
        Me.tbDuration.Location = New System.Drawing.Point(59, 123)
        Me.tbDuration.Maximum = 500
        Me.tbDuration.Name = "tbDuration"
        Me.tbDuration.Size = New System.Drawing.Size(157, 45)
        Me.tbDuration.SmallChange = 5
        Me.tbDuration.TabIndex = 21
        Me.tbDuration.TickFrequency = 50
        Me.tbDuration.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.tbDuration.Value = 150
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Duration"
        '
        'grbGuitar
        '
        Me.grbGuitar.Controls.Add(Me.tsGuitar)
        Me.grbGuitar.Location = New System.Drawing.Point(12, 12)
        Me.grbGuitar.Name = "grbGuitar"
        Me.grbGuitar.Size = New System.Drawing.Size(205, 50)
        Me.grbGuitar.TabIndex = 16
        Me.grbGuitar.TabStop = False
        Me.grbGuitar.Text = "Guitar Notes"
        '
        'tsGuitar
        '
        Me.tsGuitar.Location = New System.Drawing.Point(4, 18)
        Me.tsGuitar.Name = "tsGuitar"
        Me.tsGuitar.Note = CType(0, Byte)
        Me.tsGuitar.Octave = CType(1, Byte)
        Me.tsGuitar.Size = New System.Drawing.Size(197, 26)
        Me.tsGuitar.TabIndex = 0
        Me.tsGuitar.Tone = CType(resources.GetObject("tsGuitar.Tone"), GuitarControls.Tone)
        '
        'grbSolo
        '
        Me.grbSolo.Controls.Add(Me.tsSolo)
        Me.grbSolo.Location = New System.Drawing.Point(12, 68)
        Me.grbSolo.Name = "grbSolo"
        Me.grbSolo.Size = New System.Drawing.Size(205, 50)
        Me.grbSolo.TabIndex = 27
        Me.grbSolo.TabStop = False
        Me.grbSolo.Text = "Solo Notes"
        '
        'tsSolo
        '
        Me.tsSolo.Location = New System.Drawing.Point(4, 17)
        Me.tsSolo.Name = "tsSolo"
        Me.tsSolo.Note = CType(0, Byte)
        Me.tsSolo.Octave = CType(1, Byte)
        Me.tsSolo.Size = New System.Drawing.Size(197, 26)
        Me.tsSolo.TabIndex = 1
        Me.tsSolo.Tone = CType(resources.GetObject("tsSolo.Tone"), GuitarControls.Tone)
        '
        'chkAutoPlay
        '
        Me.chkAutoPlay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAutoPlay.AutoEllipsis = True
        Me.chkAutoPlay.AutoSize = True
        Me.chkAutoPlay.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAutoPlay.Location = New System.Drawing.Point(127, 157)
        Me.chkAutoPlay.Name = "chkAutoPlay"
        Me.chkAutoPlay.Size = New System.Drawing.Size(68, 17)
        Me.chkAutoPlay.TabIndex = 28
        Me.chkAutoPlay.Text = "AutoPlay"
        Me.chkAutoPlay.UseVisualStyleBackColor = True
        '
        'GuitarInterface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 214)
        Me.Controls.Add(Me.chkAutoPlay)
        Me.Controls.Add(Me.chkSquareWave)
        Me.Controls.Add(Me.tbDuration)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblSwitch)
        Me.Controls.Add(Me.grbGuitar)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.grbSolo)
        Me.Name = "GuitarInterface"
        Me.Text = "Plastic Guitar Synthesizer"
        CType(Me.tbDuration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbGuitar.ResumeLayout(False)
        Me.grbSolo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents lblSwitch As System.Windows.Forms.Label
    Friend WithEvents chkSquareWave As System.Windows.Forms.CheckBox
    Friend WithEvents tbDuration As System.Windows.Forms.TrackBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grbGuitar As System.Windows.Forms.GroupBox
    Friend WithEvents grbSolo As System.Windows.Forms.GroupBox
    Friend WithEvents tsGuitar As GuitarControls.ToneSelector
    Friend WithEvents tsSolo As GuitarControls.ToneSelector
    Friend WithEvents chkAutoPlay As System.Windows.Forms.CheckBox
End Class
