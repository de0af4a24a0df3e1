<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AlphaColorSlider
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents trkAlphaLevel As System.Windows.Forms.TrackBar

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.trkAlphaLevel = New System.Windows.Forms.TrackBar
        CType(Me.trkAlphaLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trkAlphaLevel
        '
        Me.trkAlphaLevel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trkAlphaLevel.Location = New System.Drawing.Point(0, 0)
        Me.trkAlphaLevel.Maximum = 255
        Me.trkAlphaLevel.Name = "trkAlphaLevel"
        Me.trkAlphaLevel.Size = New System.Drawing.Size(187, 40)
        Me.trkAlphaLevel.TabIndex = 0
        '
        'AlphaColorSlider
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.trkAlphaLevel)
        Me.Name = "AlphaColorSlider"
        Me.Size = New System.Drawing.Size(187, 40)
        CType(Me.trkAlphaLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
