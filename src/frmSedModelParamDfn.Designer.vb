Partial Friend Class frmSedModelParam
    Inherits System.Windows.Forms.Form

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
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents chkSmooth As System.Windows.Forms.CheckBox
    Public WithEvents tboRadius As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents tboMaxDist As System.Windows.Forms.TextBox
    Public WithEvents lblLabel3 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents tboMinContrib As System.Windows.Forms.TextBox
    Public WithEvents lblLabel2 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents cboParMat As System.Windows.Forms.ComboBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents cboPrecip As System.Windows.Forms.ComboBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdBack As System.Windows.Forms.Button
    Public WithEvents cmdNext As System.Windows.Forms.Button
    Public WithEvents cmdOut As System.Windows.Forms.Button
    Public WithEvents cmdIn As System.Windows.Forms.Button
    Public WithEvents lsbChoices As System.Windows.Forms.ListBox
    Public WithEvents lsbWanted As System.Windows.Forms.ListBox
    Public WithEvents lsbFields As System.Windows.Forms.ListBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblLabel1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame6 = New System.Windows.Forms.GroupBox
        Me.chkSmooth = New System.Windows.Forms.CheckBox
        Me.tboRadius = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.tboMaxDist = New System.Windows.Forms.TextBox
        Me.lblLabel3 = New System.Windows.Forms.Label
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.tboMinContrib = New System.Windows.Forms.TextBox
        Me.lblLabel2 = New System.Windows.Forms.Label
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.cboParMat = New System.Windows.Forms.ComboBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.cboPrecip = New System.Windows.Forms.ComboBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdOut = New System.Windows.Forms.Button
        Me.cmdIn = New System.Windows.Forms.Button
        Me.lsbChoices = New System.Windows.Forms.ListBox
        Me.lsbWanted = New System.Windows.Forms.ListBox
        Me.lsbFields = New System.Windows.Forms.ListBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.Frame6.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me.chkSmooth)
        Me.Frame6.Controls.Add(Me.tboRadius)
        Me.Frame6.Controls.Add(Me.Label1)
        Me.Frame6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(8, 312)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(185, 49)
        Me.Frame6.TabIndex = 22
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Flow Modeling"
        '
        'chkSmooth
        '
        Me.chkSmooth.BackColor = System.Drawing.SystemColors.Control
        Me.chkSmooth.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSmooth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSmooth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSmooth.Location = New System.Drawing.Point(8, 24)
        Me.chkSmooth.Name = "chkSmooth"
        Me.chkSmooth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSmooth.Size = New System.Drawing.Size(89, 13)
        Me.chkSmooth.TabIndex = 25
        Me.chkSmooth.Text = "Smooth DEM"
        '
        'tboRadius
        '
        Me.tboRadius.AcceptsReturn = True
        Me.tboRadius.AutoSize = False
        Me.tboRadius.BackColor = System.Drawing.SystemColors.Window
        Me.tboRadius.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboRadius.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboRadius.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboRadius.Location = New System.Drawing.Point(144, 16)
        Me.tboRadius.MaxLength = 0
        Me.tboRadius.Name = "tboRadius"
        Me.tboRadius.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboRadius.Size = New System.Drawing.Size(33, 19)
        Me.tboRadius.TabIndex = 23
        Me.tboRadius.Text = ""
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(104, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(49, 25)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Cell Radius"
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.tboMaxDist)
        Me.Frame5.Controls.Add(Me.lblLabel3)
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(200, 256)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(185, 49)
        Me.Frame5.TabIndex = 19
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Sediment Delivery"
        '
        'tboMaxDist
        '
        Me.tboMaxDist.AcceptsReturn = True
        Me.tboMaxDist.AutoSize = False
        Me.tboMaxDist.BackColor = System.Drawing.SystemColors.Window
        Me.tboMaxDist.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboMaxDist.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboMaxDist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboMaxDist.Location = New System.Drawing.Point(136, 16)
        Me.tboMaxDist.MaxLength = 0
        Me.tboMaxDist.Name = "tboMaxDist"
        Me.tboMaxDist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboMaxDist.Size = New System.Drawing.Size(41, 19)
        Me.tboMaxDist.TabIndex = 20
        Me.tboMaxDist.Text = ""
        Me.tboMaxDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLabel3
        '
        Me.lblLabel3.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel3.Location = New System.Drawing.Point(8, 16)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel3.Size = New System.Drawing.Size(137, 25)
        Me.lblLabel3.TabIndex = 21
        Me.lblLabel3.Text = "Max. sediment travel dist.                             (map units)"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.tboMinContrib)
        Me.Frame4.Controls.Add(Me.lblLabel2)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(8, 256)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(185, 48)
        Me.Frame4.TabIndex = 7
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Stream Generation "
        '
        'tboMinContrib
        '
        Me.tboMinContrib.AcceptsReturn = True
        Me.tboMinContrib.AutoSize = False
        Me.tboMinContrib.BackColor = System.Drawing.SystemColors.Window
        Me.tboMinContrib.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboMinContrib.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboMinContrib.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboMinContrib.Location = New System.Drawing.Point(120, 16)
        Me.tboMinContrib.MaxLength = 0
        Me.tboMinContrib.Name = "tboMinContrib"
        Me.tboMinContrib.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboMinContrib.Size = New System.Drawing.Size(57, 19)
        Me.tboMinContrib.TabIndex = 10
        Me.tboMinContrib.Text = ""
        Me.tboMinContrib.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLabel2
        '
        Me.lblLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel2.Location = New System.Drawing.Point(8, 16)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel2.Size = New System.Drawing.Size(105, 24)
        Me.lblLabel2.TabIndex = 11
        Me.lblLabel2.Text = "Min. contributing cells"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.cboParMat)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(200, 200)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(185, 49)
        Me.Frame3.TabIndex = 6
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Parent Material"
        '
        'cboParMat
        '
        Me.cboParMat.BackColor = System.Drawing.SystemColors.Window
        Me.cboParMat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboParMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParMat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboParMat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboParMat.Location = New System.Drawing.Point(8, 16)
        Me.cboParMat.Name = "cboParMat"
        Me.cboParMat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboParMat.Size = New System.Drawing.Size(169, 22)
        Me.cboParMat.TabIndex = 8
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cboPrecip)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 200)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(185, 49)
        Me.Frame2.TabIndex = 5
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Annual Precipitation - mm/yr"
        '
        'cboPrecip
        '
        Me.cboPrecip.BackColor = System.Drawing.SystemColors.Window
        Me.cboPrecip.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboPrecip.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrecip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPrecip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboPrecip.Location = New System.Drawing.Point(8, 16)
        Me.cboPrecip.Name = "cboPrecip"
        Me.cboPrecip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboPrecip.Size = New System.Drawing.Size(169, 22)
        Me.cboPrecip.TabIndex = 9
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmdBack)
        Me.Frame1.Controls.Add(Me.cmdNext)
        Me.Frame1.Controls.Add(Me.cmdOut)
        Me.Frame1.Controls.Add(Me.cmdIn)
        Me.Frame1.Controls.Add(Me.lsbChoices)
        Me.Frame1.Controls.Add(Me.lsbWanted)
        Me.Frame1.Controls.Add(Me.lsbFields)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 32)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(377, 161)
        Me.Frame1.TabIndex = 4
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Road Fields"
        '
        'cmdBack
        '
        Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBack.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBack.Location = New System.Drawing.Point(208, 128)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBack.Size = New System.Drawing.Size(57, 25)
        Me.cmdBack.TabIndex = 18
        Me.cmdBack.Text = "Back"
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(272, 128)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(57, 25)
        Me.cmdNext.TabIndex = 17
        Me.cmdNext.Text = "Next"
        '
        'cmdOut
        '
        Me.cmdOut.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOut.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOut.Location = New System.Drawing.Point(168, 80)
        Me.cmdOut.Name = "cmdOut"
        Me.cmdOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOut.Size = New System.Drawing.Size(33, 17)
        Me.cmdOut.TabIndex = 16
        Me.cmdOut.Text = "<--"
        '
        'cmdIn
        '
        Me.cmdIn.BackColor = System.Drawing.SystemColors.Control
        Me.cmdIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdIn.Location = New System.Drawing.Point(168, 56)
        Me.cmdIn.Name = "cmdIn"
        Me.cmdIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIn.Size = New System.Drawing.Size(33, 17)
        Me.cmdIn.TabIndex = 15
        Me.cmdIn.Text = "-->"
        '
        'lsbChoices
        '
        Me.lsbChoices.BackColor = System.Drawing.SystemColors.Window
        Me.lsbChoices.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsbChoices.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsbChoices.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsbChoices.ItemHeight = 14
        Me.lsbChoices.Location = New System.Drawing.Point(272, 32)
        Me.lsbChoices.Name = "lsbChoices"
        Me.lsbChoices.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lsbChoices.Size = New System.Drawing.Size(96, 74)
        Me.lsbChoices.TabIndex = 14
        '
        'lsbWanted
        '
        Me.lsbWanted.BackColor = System.Drawing.SystemColors.Window
        Me.lsbWanted.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsbWanted.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsbWanted.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsbWanted.ItemHeight = 14
        Me.lsbWanted.Location = New System.Drawing.Point(208, 32)
        Me.lsbWanted.Name = "lsbWanted"
        Me.lsbWanted.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lsbWanted.Size = New System.Drawing.Size(64, 74)
        Me.lsbWanted.TabIndex = 13
        '
        'lsbFields
        '
        Me.lsbFields.BackColor = System.Drawing.SystemColors.Window
        Me.lsbFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsbFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsbFields.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsbFields.ItemHeight = 14
        Me.lsbFields.Location = New System.Drawing.Point(8, 24)
        Me.lsbFields.Name = "lsbFields"
        Me.lsbFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lsbFields.Size = New System.Drawing.Size(153, 116)
        Me.lsbFields.TabIndex = 12
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(328, 336)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(57, 25)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "Help"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(264, 336)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(200, 336)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(57, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'lblLabel1
        '
        Me.lblLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel1.Location = New System.Drawing.Point(16, 8)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel1.Size = New System.Drawing.Size(353, 17)
        Me.lblLabel1.TabIndex = 0
        Me.lblLabel1.Text = "Please provide as much information as you can:"
        Me.lblLabel1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmSedModelParam
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(393, 378)
        Me.ControlBox = False
        Me.Controls.Add(Me.Frame6)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblLabel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSedModelParam"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sediment Modeler Parameters"
        Me.Frame6.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
