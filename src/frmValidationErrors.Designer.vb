<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValidationErrors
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
		Me.lvwErrors = New System.Windows.Forms.ListView
		Me.colField = New System.Windows.Forms.ColumnHeader
		Me.colMessage = New System.Windows.Forms.ColumnHeader
		Me.colHelp = New System.Windows.Forms.ColumnHeader
		Me.btnOK = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lvwErrors
		'
		Me.lvwErrors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lvwErrors.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colField, Me.colMessage, Me.colHelp})
		Me.lvwErrors.FullRowSelect = True
		Me.lvwErrors.Location = New System.Drawing.Point(12, 12)
		Me.lvwErrors.Name = "lvwErrors"
		Me.lvwErrors.Size = New System.Drawing.Size(540, 240)
		Me.lvwErrors.TabIndex = 0
		Me.lvwErrors.View = System.Windows.Forms.View.Details
		'
		'colField
		'
		Me.colField.Text = "Field"
		Me.colField.Width = 120
		'
		'colMessage
		'
		Me.colMessage.Text = "Message"
		Me.colMessage.Width = 240
		'
		'colHelp
		'
		Me.colHelp.Text = "Help"
		Me.colHelp.Width = 170
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnOK.Location = New System.Drawing.Point(477, 262)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(75, 23)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "&Ok"
		'
		'frmValidationErrors
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.btnOK
		Me.ClientSize = New System.Drawing.Size(564, 297)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.lvwErrors)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmValidationErrors"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Validation Errors"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents lvwErrors As System.Windows.Forms.ListView
	Friend WithEvents colField As System.Windows.Forms.ColumnHeader
	Friend WithEvents colMessage As System.Windows.Forms.ColumnHeader
	Friend WithEvents colHelp As System.Windows.Forms.ColumnHeader
	Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
