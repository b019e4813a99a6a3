Partial Class frmGradeField
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents tboGradeField As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGradeField))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ToolTip1.Active = True
		Me.tboGradeField = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Text = "Adjust Grade"
		Me.ClientSize = New System.Drawing.Size(79, 54)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.ControlBox = False
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmGradeField"
		tboGradeField.AutoSize = False
		tboGradeField.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		tboGradeField.Size = New System.Drawing.Size(41, 19)
		tboGradeField.Location = New System.Drawing.Point(24, 8)
		tboGradeField.TabIndex = 0
		tboGradeField.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		tboGradeField.AcceptsReturn = True
		tboGradeField.BackColor = System.Drawing.SystemColors.Window
		tboGradeField.CausesValidation = True
		tboGradeField.Enabled = True
		tboGradeField.ForeColor = System.Drawing.SystemColors.WindowText
		tboGradeField.HideSelection = True
		tboGradeField.ReadOnly = False
		tboGradeField.Maxlength = 0
		tboGradeField.Cursor = System.Windows.Forms.Cursors.IBeam
		tboGradeField.MultiLine = False
		tboGradeField.RightToLeft = System.Windows.Forms.RightToLeft.No
		tboGradeField.ScrollBars = System.Windows.Forms.ScrollBars.None
		tboGradeField.TabStop = True
		tboGradeField.Visible = True
		tboGradeField.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		tboGradeField.Name = "tboGradeField"
		Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Label1.Text = "Right Click"
		Label1.Size = New System.Drawing.Size(65, 17)
		Label1.Location = New System.Drawing.Point(8, 32)
		Label1.TabIndex = 1
		Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Label1.BackColor = System.Drawing.SystemColors.Control
		Label1.Enabled = True
		Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Label1.Cursor = System.Windows.Forms.Cursors.Default
		Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label1.UseMnemonic = True
		Label1.Visible = True
		Label1.AutoSize = False
		Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Label1.Name = "Label1"
		Me.Controls.Add(tboGradeField)
		Me.Controls.Add(Label1)
	End Sub
#End Region 
End Class
