<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSetData
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ckbCopy = New System.Windows.Forms.CheckBox
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lsbUserDecisions = New System.Windows.Forms.ListBox
        Me.lsbIds = New System.Windows.Forms.ListBox
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lsbAvailable = New System.Windows.Forms.ListBox
        Me.lblHead = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ckbCopy
        '
        Me.ckbCopy.BackColor = System.Drawing.SystemColors.Control
        Me.ckbCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckbCopy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckbCopy.Location = New System.Drawing.Point(208, 136)
        Me.ckbCopy.Name = "ckbCopy"
        Me.ckbCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckbCopy.Size = New System.Drawing.Size(113, 25)
        Me.ckbCopy.TabIndex = 9
        Me.ckbCopy.Text = "Use Layer Copies"
        '
        'btnRemove
        '
        Me.btnRemove.BackColor = System.Drawing.SystemColors.Control
        Me.btnRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnRemove.Enabled = False
        Me.btnRemove.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRemove.Location = New System.Drawing.Point(152, 96)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnRemove.Size = New System.Drawing.Size(41, 25)
        Me.btnRemove.TabIndex = 8
        Me.btnRemove.Text = "<--"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(160, 168)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(65, 25)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'lsbUserDecisions
        '
        Me.lsbUserDecisions.BackColor = System.Drawing.SystemColors.Window
        Me.lsbUserDecisions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsbUserDecisions.Enabled = False
        Me.lsbUserDecisions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsbUserDecisions.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsbUserDecisions.ItemHeight = 14
        Me.lsbUserDecisions.Location = New System.Drawing.Point(256, 64)
        Me.lsbUserDecisions.Name = "lsbUserDecisions"
        Me.lsbUserDecisions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lsbUserDecisions.Size = New System.Drawing.Size(96, 60)
        Me.lsbUserDecisions.TabIndex = 6
        '
        'lsbIds
        '
        Me.lsbIds.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lsbIds.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsbIds.Enabled = False
        Me.lsbIds.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsbIds.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsbIds.ItemHeight = 14
        Me.lsbIds.Location = New System.Drawing.Point(200, 64)
        Me.lsbIds.Name = "lsbIds"
        Me.lsbIds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lsbIds.Size = New System.Drawing.Size(56, 60)
        Me.lsbIds.TabIndex = 5
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnNext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNext.Location = New System.Drawing.Point(304, 168)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnNext.Size = New System.Drawing.Size(65, 25)
        Me.btnNext.TabIndex = 4
        Me.btnNext.Text = "Next"
        '
        'btnBack
        '
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnBack.Enabled = False
        Me.btnBack.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnBack.Location = New System.Drawing.Point(232, 168)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnBack.Size = New System.Drawing.Size(65, 25)
        Me.btnBack.TabIndex = 3
        Me.btnBack.Text = "Back"
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.SystemColors.Control
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAdd.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAdd.Location = New System.Drawing.Point(152, 64)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAdd.Size = New System.Drawing.Size(41, 25)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "-->"
        '
        'lsbAvailable
        '
        Me.lsbAvailable.BackColor = System.Drawing.SystemColors.Window
        Me.lsbAvailable.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsbAvailable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsbAvailable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsbAvailable.ItemHeight = 14
        Me.lsbAvailable.Location = New System.Drawing.Point(8, 32)
        Me.lsbAvailable.Name = "lsbAvailable"
        Me.lsbAvailable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lsbAvailable.Size = New System.Drawing.Size(137, 158)
        Me.lsbAvailable.TabIndex = 0
        '
        'lblHead
        '
        Me.lblHead.BackColor = System.Drawing.SystemColors.Control
        Me.lblHead.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHead.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHead.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHead.Location = New System.Drawing.Point(168, 16)
        Me.lblHead.Name = "lblHead"
        Me.lblHead.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHead.Size = New System.Drawing.Size(185, 33)
        Me.lblHead.TabIndex = 1
        Me.lblHead.Text = "Select Roads Layer"
        '
        'frmSetData
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(409, 207)
        Me.ControlBox = False
        Me.Controls.Add(Me.ckbCopy)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lsbUserDecisions)
        Me.Controls.Add(Me.lsbIds)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lsbAvailable)
        Me.Controls.Add(Me.lblHead)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetData"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Required Layers"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ckbCopy As System.Windows.Forms.CheckBox
    Public WithEvents btnRemove As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents lsbUserDecisions As System.Windows.Forms.ListBox
    Public WithEvents lsbIds As System.Windows.Forms.ListBox
    Public WithEvents btnNext As System.Windows.Forms.Button
    Public WithEvents btnBack As System.Windows.Forms.Button
    Public WithEvents btnAdd As System.Windows.Forms.Button
    Public WithEvents lsbAvailable As System.Windows.Forms.ListBox
    Public WithEvents lblHead As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
#End Region 
End Class
