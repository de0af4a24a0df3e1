<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSecurityError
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSecurityError))
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblContactInfo = New System.Windows.Forms.Label()
        Me.lblModule = New System.Windows.Forms.Label()
        Me.txtModule = New System.Windows.Forms.TextBox()
        Me.txtRoutine = New System.Windows.Forms.TextBox()
        Me.lblRoutine = New System.Windows.Forms.Label()
        Me.txtClass = New System.Windows.Forms.TextBox()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.txtLineNumber = New System.Windows.Forms.TextBox()
        Me.lblLineNumber = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnRequestAccess = New System.Windows.Forms.Button()
        Me.btnEnterAccessCode = New System.Windows.Forms.Button()
        Me.pnlHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Image = CType(resources.GetObject("lblHeader.Image"), System.Drawing.Image)
        Me.lblHeader.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblHeader.Size = New System.Drawing.Size(462, 41)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "Access Denied"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlHeader
        '
        Me.pnlHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader.Controls.Add(Me.lblContactInfo)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(464, 116)
        Me.pnlHeader.TabIndex = 1
        '
        'lblContactInfo
        '
        Me.lblContactInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblContactInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblContactInfo.Location = New System.Drawing.Point(0, 41)
        Me.lblContactInfo.Name = "lblContactInfo"
        Me.lblContactInfo.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblContactInfo.Size = New System.Drawing.Size(462, 73)
        Me.lblContactInfo.TabIndex = 1
        Me.lblContactInfo.Text = "You have been denied access to the following  procedure. If you feel this is in e" & _
            "rror, please contact the system administrator"
        '
        'lblModule
        '
        Me.lblModule.AutoSize = True
        Me.lblModule.BackColor = System.Drawing.Color.Transparent
        Me.lblModule.Location = New System.Drawing.Point(12, 133)
        Me.lblModule.Name = "lblModule"
        Me.lblModule.Size = New System.Drawing.Size(37, 13)
        Me.lblModule.TabIndex = 2
        Me.lblModule.Text = "Module"
        '
        'txtModule
        '
        Me.txtModule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtModule.Location = New System.Drawing.Point(12, 149)
        Me.txtModule.Name = "txtModule"
        Me.txtModule.ReadOnly = True
        Me.txtModule.Size = New System.Drawing.Size(442, 21)
        Me.txtModule.TabIndex = 3
        '
        'txtRoutine
        '
        Me.txtRoutine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRoutine.Location = New System.Drawing.Point(12, 194)
        Me.txtRoutine.Name = "txtRoutine"
        Me.txtRoutine.ReadOnly = True
        Me.txtRoutine.Size = New System.Drawing.Size(442, 21)
        Me.txtRoutine.TabIndex = 5
        '
        'lblRoutine
        '
        Me.lblRoutine.AutoSize = True
        Me.lblRoutine.BackColor = System.Drawing.Color.Transparent
        Me.lblRoutine.Location = New System.Drawing.Point(12, 178)
        Me.lblRoutine.Name = "lblRoutine"
        Me.lblRoutine.Size = New System.Drawing.Size(40, 13)
        Me.lblRoutine.TabIndex = 4
        Me.lblRoutine.Text = "Routine"
        '
        'txtClass
        '
        Me.txtClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtClass.Location = New System.Drawing.Point(13, 240)
        Me.txtClass.Name = "txtClass"
        Me.txtClass.ReadOnly = True
        Me.txtClass.Size = New System.Drawing.Size(442, 21)
        Me.txtClass.TabIndex = 7
        '
        'lblClass
        '
        Me.lblClass.AutoSize = True
        Me.lblClass.BackColor = System.Drawing.Color.Transparent
        Me.lblClass.Location = New System.Drawing.Point(13, 224)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(28, 13)
        Me.lblClass.TabIndex = 6
        Me.lblClass.Text = "Class"
        '
        'txtLineNumber
        '
        Me.txtLineNumber.Location = New System.Drawing.Point(14, 288)
        Me.txtLineNumber.Name = "txtLineNumber"
        Me.txtLineNumber.ReadOnly = True
        Me.txtLineNumber.Size = New System.Drawing.Size(77, 21)
        Me.txtLineNumber.TabIndex = 9
        Me.txtLineNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLineNumber
        '
        Me.lblLineNumber.AutoSize = True
        Me.lblLineNumber.BackColor = System.Drawing.Color.Transparent
        Me.lblLineNumber.Location = New System.Drawing.Point(14, 272)
        Me.lblLineNumber.Name = "lblLineNumber"
        Me.lblLineNumber.Size = New System.Drawing.Size(62, 13)
        Me.lblLineNumber.TabIndex = 8
        Me.lblLineNumber.Text = "Line Number"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Location = New System.Drawing.Point(377, 288)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "&Ok"
        '
        'btnRequestAccess
        '
        Me.btnRequestAccess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRequestAccess.Location = New System.Drawing.Point(266, 288)
        Me.btnRequestAccess.Name = "btnRequestAccess"
        Me.btnRequestAccess.Size = New System.Drawing.Size(105, 23)
        Me.btnRequestAccess.TabIndex = 11
        Me.btnRequestAccess.Text = "&Request Access"
        Me.btnRequestAccess.Visible = False
        '
        'btnEnterAccessCode
        '
        Me.btnEnterAccessCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEnterAccessCode.Location = New System.Drawing.Point(155, 288)
        Me.btnEnterAccessCode.Name = "btnEnterAccessCode"
        Me.btnEnterAccessCode.Size = New System.Drawing.Size(105, 23)
        Me.btnEnterAccessCode.TabIndex = 12
        Me.btnEnterAccessCode.Text = "&Enter Access Code"
        '
        'frmSecurityError
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(464, 327)
        Me.Controls.Add(Me.btnEnterAccessCode)
        Me.Controls.Add(Me.btnRequestAccess)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtLineNumber)
        Me.Controls.Add(Me.lblLineNumber)
        Me.Controls.Add(Me.txtClass)
        Me.Controls.Add(Me.lblClass)
        Me.Controls.Add(Me.txtRoutine)
        Me.Controls.Add(Me.lblRoutine)
        Me.Controls.Add(Me.txtModule)
        Me.Controls.Add(Me.lblModule)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSecurityError"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Security Error"
        Me.pnlHeader.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblContactInfo As System.Windows.Forms.Label
    Friend WithEvents lblModule As System.Windows.Forms.Label
    Friend WithEvents txtModule As System.Windows.Forms.TextBox
    Friend WithEvents txtRoutine As System.Windows.Forms.TextBox
    Friend WithEvents lblRoutine As System.Windows.Forms.Label
    Friend WithEvents txtClass As System.Windows.Forms.TextBox
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents txtLineNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblLineNumber As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnRequestAccess As System.Windows.Forms.Button
    Friend WithEvents btnEnterAccessCode As System.Windows.Forms.Button
End Class
