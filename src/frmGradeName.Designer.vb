Partial Class frmGradeName
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Static fTerminateCalled As Boolean
        If Disposing Then
            If Not fTerminateCalled Then
                Form_Terminate_Renamed()
                fTerminateCalled = True
            End If
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ckOverride As System.Windows.Forms.CheckBox
    Public WithEvents tboName As System.Windows.Forms.TextBox
    Public WithEvents cboFields As System.Windows.Forms.ComboBox
    Public WithEvents optCreate As System.Windows.Forms.RadioButton
    Public WithEvents optExists As System.Windows.Forms.RadioButton
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblC As System.Windows.Forms.Label
    Public WithEvents lblE As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGradeName))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ToolTip1.Active = True
        Me.ckOverride = New System.Windows.Forms.CheckBox
        Me.tboName = New System.Windows.Forms.TextBox
        Me.cboFields = New System.Windows.Forms.ComboBox
        Me.optCreate = New System.Windows.Forms.RadioButton
        Me.optExists = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblC = New System.Windows.Forms.Label
        Me.lblE = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Text = "Set Up Road"
        Me.ClientSize = New System.Drawing.Size(294, 157)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Enabled = True
        Me.KeyPreview = False
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmGradeName"
        Me.ckOverride.Text = "Override Existing Values"
        Me.ckOverride.Size = New System.Drawing.Size(185, 13)
        Me.ckOverride.Location = New System.Drawing.Point(96, 72)
        Me.ckOverride.TabIndex = 9
        Me.ckOverride.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckOverride.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckOverride.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ckOverride.BackColor = System.Drawing.SystemColors.Control
        Me.ckOverride.CausesValidation = True
        Me.ckOverride.Enabled = True
        Me.ckOverride.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckOverride.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckOverride.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckOverride.Appearance = System.Windows.Forms.Appearance.Normal
        Me.ckOverride.TabStop = True
        Me.ckOverride.Visible = True
        Me.ckOverride.Name = "ckOverride"
        Me.tboName.AutoSize = False
        Me.tboName.Enabled = False
        Me.tboName.Size = New System.Drawing.Size(185, 19)
        Me.tboName.Location = New System.Drawing.Point(96, 94)
        Me.tboName.TabIndex = 6
        Me.tboName.Text = "RSAGrade"
        Me.tboName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboName.AcceptsReturn = True
        Me.tboName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.tboName.BackColor = System.Drawing.SystemColors.Window
        Me.tboName.CausesValidation = True
        Me.tboName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboName.HideSelection = True
        Me.tboName.ReadOnly = False
        Me.tboName.Maxlength = 0
        Me.tboName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboName.MultiLine = False
        Me.tboName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.tboName.TabStop = True
        Me.tboName.Visible = True
        Me.tboName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tboName.Name = "tboName"
        Me.cboFields.Size = New System.Drawing.Size(185, 21)
        Me.cboFields.Location = New System.Drawing.Point(96, 40)
        Me.cboFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFields.TabIndex = 5
        Me.cboFields.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFields.BackColor = System.Drawing.SystemColors.Window
        Me.cboFields.CausesValidation = True
        Me.cboFields.Enabled = True
        Me.cboFields.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFields.IntegralHeight = True
        Me.cboFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFields.Sorted = False
        Me.cboFields.TabStop = True
        Me.cboFields.Visible = True
        Me.cboFields.Name = "cboFields"
        Me.optCreate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optCreate.Size = New System.Drawing.Size(17, 17)
        Me.optCreate.Location = New System.Drawing.Point(8, 96)
        Me.optCreate.TabIndex = 4
        Me.optCreate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCreate.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optCreate.BackColor = System.Drawing.SystemColors.Control
        Me.optCreate.CausesValidation = True
        Me.optCreate.Enabled = True
        Me.optCreate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCreate.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCreate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCreate.Appearance = System.Windows.Forms.Appearance.Normal
        Me.optCreate.TabStop = True
        Me.optCreate.Checked = False
        Me.optCreate.Visible = True
        Me.optCreate.Name = "optCreate"
        Me.optExists.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optExists.Size = New System.Drawing.Size(17, 17)
        Me.optExists.Location = New System.Drawing.Point(8, 40)
        Me.optExists.TabIndex = 3
        Me.optExists.Checked = True
        Me.optExists.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExists.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optExists.BackColor = System.Drawing.SystemColors.Control
        Me.optExists.CausesValidation = True
        Me.optExists.Enabled = True
        Me.optExists.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExists.Cursor = System.Windows.Forms.Cursors.Default
        Me.optExists.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optExists.Appearance = System.Windows.Forms.Appearance.Normal
        Me.optExists.TabStop = True
        Me.optExists.Visible = True
        Me.optExists.Name = "optExists"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Size = New System.Drawing.Size(65, 25)
        Me.cmdOK.Location = New System.Drawing.Point(216, 120)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Enabled = True
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.TabStop = True
        Me.cmdOK.Name = "cmdOK"
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(65, 25)
        Me.cmdCancel.Location = New System.Drawing.Point(144, 120)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        Me.lblC.Text = "Create New"
        Me.lblC.Enabled = False
        Me.lblC.Size = New System.Drawing.Size(65, 17)
        Me.lblC.Location = New System.Drawing.Point(32, 96)
        Me.lblC.TabIndex = 8
        Me.lblC.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblC.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblC.BackColor = System.Drawing.SystemColors.Control
        Me.lblC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblC.UseMnemonic = True
        Me.lblC.Visible = True
        Me.lblC.AutoSize = False
        Me.lblC.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblC.Name = "lblC"
        Me.lblE.Text = "Use Existing"
        Me.lblE.Size = New System.Drawing.Size(65, 25)
        Me.lblE.Location = New System.Drawing.Point(32, 40)
        Me.lblE.TabIndex = 7
        Me.lblE.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblE.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblE.BackColor = System.Drawing.SystemColors.Control
        Me.lblE.Enabled = True
        Me.lblE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblE.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblE.UseMnemonic = True
        Me.lblE.Visible = True
        Me.lblE.AutoSize = False
        Me.lblE.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblE.Name = "lblE"
        Me.Label1.Text = "Please give the name of an attribute field to hold grade info."
        Me.Label1.Size = New System.Drawing.Size(281, 17)
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.TabIndex = 2
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Enabled = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        Me.Label1.AutoSize = False
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Name = "Label1"
        Me.Controls.Add(ckOverride)
        Me.Controls.Add(tboName)
        Me.Controls.Add(cboFields)
        Me.Controls.Add(optCreate)
        Me.Controls.Add(optExists)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(lblC)
        Me.Controls.Add(lblE)
        Me.Controls.Add(Label1)
    End Sub
#End Region 
End Class
