<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToneSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ddlNote = New System.Windows.Forms.ComboBox()
        Me.nudOctave = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.nudOctave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Note"
        '
        'ddlNote
        '
        Me.ddlNote.FormattingEnabled = True
        Me.ddlNote.Location = New System.Drawing.Point(36, 3)
        Me.ddlNote.Name = "ddlNote"
        Me.ddlNote.Size = New System.Drawing.Size(46, 21)
        Me.ddlNote.TabIndex = 15
        '
        'nudOctave
        '
        Me.nudOctave.Location = New System.Drawing.Point(151, 3)
        Me.nudOctave.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudOctave.Name = "nudOctave"
        Me.nudOctave.Size = New System.Drawing.Size(43, 20)
        Me.nudOctave.TabIndex = 16
        Me.nudOctave.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(103, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Octave"
        '
        'ToneSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nudOctave)
        Me.Controls.Add(Me.ddlNote)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ToneSelector"
        Me.Size = New System.Drawing.Size(197, 26)
        CType(Me.nudOctave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ddlNote As System.Windows.Forms.ComboBox
    Friend WithEvents nudOctave As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
