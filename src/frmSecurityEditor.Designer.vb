<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSecurityEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lstRoles = New System.Windows.Forms.ListBox()
        Me.lstUsers = New System.Windows.Forms.ListBox()
        Me.lstComponents = New System.Windows.Forms.ListBox()
        Me.btnOpenAssembly = New System.Windows.Forms.Button()
        Me.lstMethods = New System.Windows.Forms.ListBox()
        Me.tipDescription = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lstRoles
        '
        Me.lstRoles.FormattingEnabled = True
        Me.lstRoles.Location = New System.Drawing.Point(12, 12)
        Me.lstRoles.Name = "lstRoles"
        Me.lstRoles.Size = New System.Drawing.Size(171, 238)
        Me.lstRoles.TabIndex = 0
        '
        'lstUsers
        '
        Me.lstUsers.FormattingEnabled = True
        Me.lstUsers.Location = New System.Drawing.Point(12, 256)
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.Size = New System.Drawing.Size(171, 108)
        Me.lstUsers.TabIndex = 1
        '
        'lstComponents
        '
        Me.lstComponents.FormattingEnabled = True
        Me.lstComponents.Location = New System.Drawing.Point(189, 12)
        Me.lstComponents.Name = "lstComponents"
        Me.lstComponents.Size = New System.Drawing.Size(239, 355)
        Me.lstComponents.TabIndex = 2
        '
        'btnOpenAssembly
        '
        Me.btnOpenAssembly.Location = New System.Drawing.Point(12, 409)
        Me.btnOpenAssembly.Name = "btnOpenAssembly"
        Me.btnOpenAssembly.Size = New System.Drawing.Size(101, 23)
        Me.btnOpenAssembly.TabIndex = 3
        Me.btnOpenAssembly.Text = "Open Assembly"
        '
        'lstMethods
        '
        Me.lstMethods.FormattingEnabled = True
        Me.lstMethods.Location = New System.Drawing.Point(434, 12)
        Me.lstMethods.Name = "lstMethods"
        Me.lstMethods.Size = New System.Drawing.Size(226, 355)
        Me.lstMethods.TabIndex = 4
        '
        'frmSecurityEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(688, 444)
        Me.Controls.Add(Me.lstMethods)
        Me.Controls.Add(Me.btnOpenAssembly)
        Me.Controls.Add(Me.lstComponents)
        Me.Controls.Add(Me.lstUsers)
        Me.Controls.Add(Me.lstRoles)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSecurityEditor"
        Me.Text = "Security Editor"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstRoles As System.Windows.Forms.ListBox
    Friend WithEvents lstUsers As System.Windows.Forms.ListBox
    Friend WithEvents lstComponents As System.Windows.Forms.ListBox
    Friend WithEvents btnOpenAssembly As System.Windows.Forms.Button
    Friend WithEvents lstMethods As System.Windows.Forms.ListBox
    Friend WithEvents tipDescription As System.Windows.Forms.ToolTip
End Class
