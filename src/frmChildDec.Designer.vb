<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChildDec
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents btnFinish As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOut As System.Windows.Forms.Button
    Public WithEvents btnIn As System.Windows.Forms.Button
    Public WithEvents lsbList2 As System.Windows.Forms.ListBox
    Public WithEvents lsbList1 As System.Windows.Forms.ListBox
    Public WithEvents lblLabel1 As System.Windows.Forms.Label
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.btnFinish = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnOut = New System.Windows.Forms.Button
		Me.btnIn = New System.Windows.Forms.Button
		Me.lsbList2 = New System.Windows.Forms.ListBox
		Me.lsbList1 = New System.Windows.Forms.ListBox
		Me.lblLabel1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.btnFinish.BackColor = System.Drawing.SystemColors.Control
		Me.btnFinish.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnFinish.Enabled = False
		Me.btnFinish.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnFinish.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnFinish.Location = New System.Drawing.Point(108, 136)
		Me.btnFinish.Name = "btnFinish"
		Me.btnFinish.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnFinish.Size = New System.Drawing.Size(57, 25)
		Me.btnFinish.TabIndex = 6
		Me.btnFinish.Text = "Finish"
		Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnCancel.Location = New System.Drawing.Point(4, 136)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnCancel.Size = New System.Drawing.Size(57, 25)
		Me.btnCancel.TabIndex = 5
		Me.btnCancel.Text = "Cancel"
		Me.btnOut.BackColor = System.Drawing.SystemColors.Control
		Me.btnOut.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnOut.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnOut.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnOut.Location = New System.Drawing.Point(72, 88)
		Me.btnOut.Name = "btnOut"
		Me.btnOut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnOut.Size = New System.Drawing.Size(33, 17)
		Me.btnOut.TabIndex = 4
		Me.btnOut.Text = "<--"
		Me.btnIn.BackColor = System.Drawing.SystemColors.Control
		Me.btnIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnIn.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnIn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnIn.Location = New System.Drawing.Point(72, 64)
		Me.btnIn.Name = "btnIn"
		Me.btnIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnIn.Size = New System.Drawing.Size(33, 17)
		Me.btnIn.TabIndex = 3
		Me.btnIn.Text = "-->"
		Me.lsbList2.BackColor = System.Drawing.SystemColors.Window
		Me.lsbList2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lsbList2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lsbList2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lsbList2.ItemHeight = 14
		Me.lsbList2.Location = New System.Drawing.Point(108, 56)
		Me.lsbList2.Name = "lsbList2"
		Me.lsbList2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lsbList2.Size = New System.Drawing.Size(61, 60)
		Me.lsbList2.TabIndex = 2
		Me.lsbList1.BackColor = System.Drawing.SystemColors.Window
		Me.lsbList1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lsbList1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lsbList1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lsbList1.ItemHeight = 14
		Me.lsbList1.Location = New System.Drawing.Point(4, 56)
		Me.lsbList1.Name = "lsbList1"
		Me.lsbList1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lsbList1.Size = New System.Drawing.Size(61, 60)
		Me.lsbList1.TabIndex = 1
		Me.lblLabel1.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabel1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabel1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLabel1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLabel1.Location = New System.Drawing.Point(4, 0)
		Me.lblLabel1.Name = "lblLabel1"
		Me.lblLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabel1.Size = New System.Drawing.Size(165, 56)
		Me.lblLabel1.TabIndex = 0
		Me.lblLabel1.Text = "Use the SELECT tool to follow the ditch line downstream from seg. on left list. P" & _
		"romote to the right list"
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(173, 169)
		Me.ControlBox = False
		Me.Controls.Add(btnFinish)
		Me.Controls.Add(btnCancel)
		Me.Controls.Add(btnOut)
		Me.Controls.Add(btnIn)
		Me.Controls.Add(lsbList2)
		Me.Controls.Add(lsbList1)
		Me.Controls.Add(lblLabel1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(464, 282)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmChildDec"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Set Up Road Intersections"
		Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
