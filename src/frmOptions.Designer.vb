Option Strict Off
Option Explicit On
Partial Class frmOptions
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnSet = New System.Windows.Forms.Button
		Me.tabSSTab = New System.Windows.Forms.TabControl
		Me._tabSSTab_TabPage0 = New System.Windows.Forms.TabPage
		Me.lblSedModel = New System.Windows.Forms.Label
		Me.lsbSedModel = New System.Windows.Forms.ListBox
		Me._tabSSTab_TabPage1 = New System.Windows.Forms.TabPage
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.cboAge = New System.Windows.Forms.ComboBox
		Me.cboGrade = New System.Windows.Forms.ComboBox
		Me.cboSurface = New System.Windows.Forms.ComboBox
		Me.cboWidth = New System.Windows.Forms.ComboBox
		Me.cboTraffic = New System.Windows.Forms.ComboBox
		Me.cboCover = New System.Windows.Forms.ComboBox
		Me.tabSSTab.SuspendLayout()
		Me._tabSSTab_TabPage0.SuspendLayout()
		Me._tabSSTab_TabPage1.SuspendLayout()
		Me.SuspendLayout()
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(8, 176)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(73, 25)
		Me.cmdHelp.TabIndex = 21
		Me.cmdHelp.Text = "Help"
		Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnCancel.Location = New System.Drawing.Point(232, 176)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnCancel.Size = New System.Drawing.Size(73, 25)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "Cancel"
		Me.btnSet.BackColor = System.Drawing.SystemColors.Control
		Me.btnSet.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnSet.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnSet.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnSet.Location = New System.Drawing.Point(152, 176)
		Me.btnSet.Name = "btnSet"
		Me.btnSet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnSet.Size = New System.Drawing.Size(73, 25)
		Me.btnSet.TabIndex = 1
		Me.btnSet.Text = "Set"
		Me.tabSSTab.Controls.Add(Me._tabSSTab_TabPage0)
		Me.tabSSTab.Controls.Add(Me._tabSSTab_TabPage1)
        Me.tabSSTab.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabSSTab.ItemSize = New System.Drawing.Size(42, 18)
        Me.tabSSTab.Location = New System.Drawing.Point(8, 8)
        Me.tabSSTab.Name = "tabSSTab"
        Me.tabSSTab.SelectedIndex = 0
        Me.tabSSTab.Size = New System.Drawing.Size(297, 161)
        Me.tabSSTab.TabIndex = 0
        Me._tabSSTab_TabPage0.Controls.Add(Me.lblSedModel)
        Me._tabSSTab_TabPage0.Controls.Add(Me.lsbSedModel)
        Me._tabSSTab_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._tabSSTab_TabPage0.Name = "_tabSSTab_TabPage0"
        Me._tabSSTab_TabPage0.Size = New System.Drawing.Size(289, 135)
        Me._tabSSTab_TabPage0.TabIndex = 0
        Me._tabSSTab_TabPage0.Text = "Sed Model"
        Me.lblSedModel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSedModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSedModel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSedModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSedModel.Location = New System.Drawing.Point(32, 40)
        Me.lblSedModel.Name = "lblSedModel"
        Me.lblSedModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSedModel.Size = New System.Drawing.Size(217, 25)
        Me.lblSedModel.TabIndex = 4
        Me.lblSedModel.Text = "Use Sediment Modeler:"
        Me.lsbSedModel.BackColor = System.Drawing.SystemColors.Window
        Me.lsbSedModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsbSedModel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsbSedModel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsbSedModel.ItemHeight = 14
        Me.lsbSedModel.Location = New System.Drawing.Point(32, 72)
        Me.lsbSedModel.Name = "lsbSedModel"
        Me.lsbSedModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lsbSedModel.Size = New System.Drawing.Size(217, 32)
        Me.lsbSedModel.TabIndex = 3
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label1)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label2)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label3)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label4)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label5)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label6)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label7)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label8)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label10)
        Me._tabSSTab_TabPage1.Controls.Add(Me.Label12)
        Me._tabSSTab_TabPage1.Controls.Add(Me.cboAge)
        Me._tabSSTab_TabPage1.Controls.Add(Me.cboGrade)
        Me._tabSSTab_TabPage1.Controls.Add(Me.cboSurface)
        Me._tabSSTab_TabPage1.Controls.Add(Me.cboWidth)
        Me._tabSSTab_TabPage1.Controls.Add(Me.cboTraffic)
        Me._tabSSTab_TabPage1.Controls.Add(Me.cboCover)
        Me._tabSSTab_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._tabSSTab_TabPage1.Name = "_tabSSTab_TabPage1"
        Me._tabSSTab_TabPage1.Size = New System.Drawing.Size(289, 135)
        Me._tabSSTab_TabPage1.TabIndex = 1
        Me._tabSSTab_TabPage1.Text = "Default Road"
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(32, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Age"
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(32, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Grade"
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(32, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Surface material"
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(32, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Width"
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(32, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Traffic"
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(32, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(81, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Side slope cover"
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(204, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "years"
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(204, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(57, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "percent"
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(204, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(57, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "map units"
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(204, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(57, 13)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "percent"
        Me.cboAge.BackColor = System.Drawing.SystemColors.Window
        Me.cboAge.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboAge.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAge.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAge.Location = New System.Drawing.Point(124, 32)
        Me.cboAge.Name = "cboAge"
        Me.cboAge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboAge.Size = New System.Drawing.Size(69, 21)
        Me.cboAge.TabIndex = 11
        Me.cboGrade.BackColor = System.Drawing.SystemColors.Window
        Me.cboGrade.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGrade.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboGrade.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboGrade.Location = New System.Drawing.Point(124, 52)
        Me.cboGrade.Name = "cboGrade"
        Me.cboGrade.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboGrade.Size = New System.Drawing.Size(69, 21)
        Me.cboGrade.TabIndex = 12
        Me.cboSurface.BackColor = System.Drawing.SystemColors.Window
        Me.cboSurface.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSurface.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSurface.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSurface.Location = New System.Drawing.Point(124, 72)
        Me.cboSurface.Name = "cboSurface"
        Me.cboSurface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSurface.Size = New System.Drawing.Size(69, 21)
        Me.cboSurface.TabIndex = 13
        Me.cboWidth.BackColor = System.Drawing.SystemColors.Window
        Me.cboWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboWidth.Location = New System.Drawing.Point(124, 92)
        Me.cboWidth.Name = "cboWidth"
        Me.cboWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboWidth.Size = New System.Drawing.Size(69, 21)
        Me.cboWidth.TabIndex = 14
        Me.cboTraffic.BackColor = System.Drawing.SystemColors.Window
        Me.cboTraffic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTraffic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTraffic.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTraffic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTraffic.Location = New System.Drawing.Point(124, 112)
        Me.cboTraffic.Name = "cboTraffic"
        Me.cboTraffic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTraffic.Size = New System.Drawing.Size(69, 21)
        Me.cboTraffic.TabIndex = 15
        Me.cboCover.BackColor = System.Drawing.SystemColors.Window
        Me.cboCover.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCover.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCover.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCover.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCover.Location = New System.Drawing.Point(124, 12)
        Me.cboCover.Name = "cboCover"
        Me.cboCover.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCover.Size = New System.Drawing.Size(69, 21)
        Me.cboCover.TabIndex = 16
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(312, 213)
		Me.Controls.Add(cmdHelp)
		Me.Controls.Add(btnCancel)
		Me.Controls.Add(btnSet)
		Me.Controls.Add(tabSSTab)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "frmOptions"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "Form1"
		Me.tabSSTab.ResumeLayout(False)
		Me._tabSSTab_TabPage0.ResumeLayout(False)
		Me._tabSSTab_TabPage1.ResumeLayout(False)
		Me.ResumeLayout(False)
	End Sub
	Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnSet As System.Windows.Forms.Button
    Public WithEvents lblSedModel As System.Windows.Forms.Label
    Public WithEvents lsbSedModel As System.Windows.Forms.ListBox
    Public WithEvents _tabSSTab_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents cboAge As System.Windows.Forms.ComboBox
    Public WithEvents cboGrade As System.Windows.Forms.ComboBox
    Public WithEvents cboSurface As System.Windows.Forms.ComboBox
    Public WithEvents cboWidth As System.Windows.Forms.ComboBox
    Public WithEvents cboTraffic As System.Windows.Forms.ComboBox
    Public WithEvents cboCover As System.Windows.Forms.ComboBox
    Public WithEvents _tabSSTab_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents tabSSTab As System.Windows.Forms.TabControl
#End Region
End Class
