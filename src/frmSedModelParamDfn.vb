' Collects sediment model parameters for a line feature class and hides itself on OK or Cancel:
' the parent material and precipitation categories, the minimum contributing cells, the maximum
' delivery distance, an optional smoothing radius, and which field of the feature class supplies
' each of six road attributes. The caller must pass the feature class to InitializeData before the
' form loads, because Load fills the field pool from it. After the form hides, the caller checks
' WasCanceled and reads the properties. The field mapping keeps lsbWanted (attribute labels) and
' lsbChoices (chosen field name or empty) paired by index, with lsbFields as the pool of
' unassigned fields.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Partial Friend Class frmSedModelParam
    ''' <summary>
    ''' Created and initialized for the ArcInfo product level in the constructor.
    ''' </summary>
    Private m_pAoInitialize As AoInitialize

    Public Sub New()
        MyBase.New()
        ' While DefInstance is building a form, m_InitializingDefInstance is True, so that new
        ' instance becomes the shared default.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            ' A license or designer failure is only reported in a message box, so the form is
            ' still constructed.
            m_pAoInitialize = New AoInitializeClass
            m_pAoInitialize.Initialize(esriLicenseProductCode.esriLicenseProductCodeArcInfo)
        Catch ex As Exception
            MsgBox("ErrProcedure=New()" & vbCrLf & "ErrNumber=" & CStr(Err.Number) & vbCrLf & "ErrDescription=" & Err.Description)
        End Try
    End Sub

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmSedModelParam
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Lazily builds a new form when none exists or the old one was disposed. The flag is raised
    ''' around the constructor so that New stores the instance.
    ''' </summary>
    Public Shared Property DefInstance() As frmSedModelParam
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmSedModelParam()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmSedModelParam)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Stays within 0 to lsbWanted.Items.Count - 1, and lsbWanted's selection is pinned to it.
    ''' </summary>
    Dim iWIndex As Short '-- index into the Wanted list box

    Private m_pFClass As IFeatureClass
    Private m_bCanceled As Boolean

    ''' <summary>
    ''' At row 0 the click only disables Back. For example, from row 1 one click moves to row 0 and
    ''' a second click disables Back. In and Out are then set by whether the current row already
    ''' holds a field.
    ''' </summary>
    Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
        If iWIndex > 0 Then
            iWIndex = iWIndex - 1
            lsbWanted.SelectedIndex = iWIndex
            cmdNext.Enabled = True
        Else
            cmdBack.Enabled = False
        End If
        ' StrComp is nonzero when the strings differ, so a non-empty row enables Out and disables
        ' In.
        If StrComp(GetItemString(lsbChoices, iWIndex), "") Then
            Toggle(cmdOut, cmdIn)
        Else
            Toggle(cmdIn, cmdOut)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        m_bCanceled = True
        Me.Hide()
    End Sub

    Private Sub cmdIn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIn.Click
        AddToChoices()
    End Sub

    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        ' With six rows the last index is 5, and a click there disables Next instead of moving.
        If iWIndex < lsbWanted.Items.Count - 1 Then
            iWIndex = iWIndex + 1
            lsbWanted.SelectedIndex = iWIndex
            cmdBack.Enabled = True
        Else
            cmdNext.Enabled = False
        End If
        If StrComp(GetItemString(lsbChoices, iWIndex), "") Then
            Toggle(cmdOut, cmdIn)
        Else
            Toggle(cmdIn, cmdOut)
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure shows its message and focuses its box. The radius
    ''' is checked only while smoothing is on.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If Not (ValidatePosInt(tboMinContrib.Text)) Then
            MsgBox("Minimum contributing cells must be positive integer number!")
            tboMinContrib.Focus()
        ElseIf Not (ValidatePosInt(tboMaxDist.Text)) Then
            MsgBox("Maximum distance must be positive integer number!")
            tboMaxDist.Focus()
        ElseIf tboRadius.Enabled And Not (ValidatePosInt(tboRadius.Text)) Then
            MsgBox("Cell radius must be positive integer number!")
            tboRadius.Focus()
        Else
            ' Reset so that WasCanceled reports an OK even after an earlier Cancel.
            m_bCanceled = False
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Sends the row's field back to the end of the pool and empties the row.
    ''' </summary>
    Private Sub cmdOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOut.Click
        lsbFields.Items.Add(GetItemString(lsbChoices, lsbWanted.SelectedIndex))
        SetItemString(lsbChoices, lsbWanted.SelectedIndex, "")
        Toggle(cmdIn, cmdOut)
    End Sub

    ''' <summary>
    ''' SmoothRadius reads tboRadius.Enabled, so this checkbox alone decides whether a radius is
    ''' returned.
    ''' </summary>
    Private Sub chkSmooth_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSmooth.CheckStateChanged
        If chkSmooth.CheckState = CheckState.Checked Then
            tboRadius.Enabled = True
        Else
            tboRadius.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The six Wanted labels and six empty Choices must stay equal in count and order, because rows
    ''' are matched by index. GetFieldIndex also looks labels up by this exact text.
    ''' </summary>
    Private Sub frmSedModelParam_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'list fields from the line file
        LoadFields()

        ' Wanted fields
        lsbWanted.Items.Add("Width")
        lsbWanted.Items.Add("Grade")
        lsbWanted.Items.Add("Use")
        lsbWanted.Items.Add("Surf.")
        lsbWanted.Items.Add("Age")
        lsbWanted.Items.Add("Veg.") ' 95-09-14

        ' Chosen fields
        lsbChoices.Items.Add("")
        lsbChoices.Items.Add("")
        lsbChoices.Items.Add("")
        lsbChoices.Items.Add("")
        lsbChoices.Items.Add("")
        lsbChoices.Items.Add("") ' 95-09-14

        ' The first row is current, all rows are empty so Out is off, and Back is off at row 0.
        iWIndex = 0
        lsbWanted.SelectedIndex = 0
        cmdOut.Enabled = False
        cmdBack.Enabled = False

        chkSmooth.CheckState = CheckState.Unchecked
        tboRadius.Enabled = False

        ' These strings must match the Case labels in AnnualPrecipCategory exactly, or the
        ' property returns 0.
        cboPrecip.Items.Add("< 1200")
        cboPrecip.Items.Add("1200 - 3000")
        cboPrecip.Items.Add("> 3000")
        cboPrecip.SelectedIndex = 0

        ' These strings, including their spelling, must match the Case labels in
        ' ParMatErosionCategory exactly, or that property returns 0.
        cboParMat.Items.Add("Mica Schist")
        cboParMat.Items.Add("Volcanic Ash")
        cboParMat.Items.Add("Higly Weathered Sedimentary")
        cboParMat.Items.Add("Quartzite")
        cboParMat.Items.Add("Course-grained Granite")
        cboParMat.Items.Add("Fine-grained Granite")
        cboParMat.Items.Add("Moderately Weathered Rock")
        cboParMat.Items.Add("Sedimentary Rocks")
        cboParMat.Items.Add("Compentent Granite")
        cboParMat.Items.Add("Basalt")
        cboParMat.Items.Add("Metamorphic Rocks")
        cboParMat.Items.Add("Relatively Unweathered Rocks")
        cboParMat.SelectedIndex = 0

        ' Numbers are converted to text implicitly under Option Strict Off.
        tboMinContrib.Text = 100
        tboMaxDist.Text = 200
        tboRadius.Text = 3

    End Sub

    '******************************************************************************
    '*                                                                           
    '* Routine:      Toggle                                                                                                                   
    '*                                                                           
    '* Objective: This function is called to change button state                                                                  
    '*                                                                                                                                          
    '******************************************************************************

    Private Sub Toggle(ByRef ButOn As System.Windows.Forms.Button, ByRef ButOff As System.Windows.Forms.Button)
        ButOn.Enabled = True
        ButOff.Enabled = False
    End Sub

    ''' <summary>
    ''' Drops the form's reference to the feature class when it closes.
    ''' </summary>
    Private Sub frmSedModelParam_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        'bug # 42
        m_pFClass = Nothing
    End Sub

    Private Sub lsbFields_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsbFields.DoubleClick
        AddToChoices()
    End Sub

    ''' <summary>
    ''' Clicking a Wanted row cannot change the current row, because the selection is forced back to
    ''' iWIndex. Only Back and Next move it.
    ''' </summary>
    Private Sub lsbWanted_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsbWanted.SelectedIndexChanged
        lsbWanted.SelectedIndex = iWIndex
    End Sub

    Private Sub AddToChoices()
        ' Does nothing unless a pool field is selected; the chosen field is taken out of the pool
        ' and a field the row already held goes back to the end of the pool.
        If lsbFields.SelectedIndex >= 0 Then
            If StrComp(GetItemString(lsbChoices, lsbWanted.SelectedIndex), "") Then lsbFields.Items.Add(GetItemString(lsbChoices, lsbWanted.SelectedIndex))
            ' The selected pool name is read before RemoveAt. Reversing these steps would store
            ' the wrong item or fail on a now-missing index.
            SetItemString(lsbChoices, lsbWanted.SelectedIndex, GetItemString(lsbFields, lsbFields.SelectedIndex))
            lsbFields.Items.RemoveAt(lsbFields.SelectedIndex)
            Toggle(cmdOut, cmdIn)
        End If
    End Sub


    ''' <summary>
    ''' Adds every field of the class in schema order, whatever its type. Nothing is added if
    ''' InitializeData was not called before Load.
    ''' </summary>
    Private Sub LoadFields()
        '--this populates the names of the FIELDS in the lsbFields listbox (the pool of fields left)
        If Not m_pFClass Is Nothing Then
            Dim i As Int16

            Dim pFields As IFields
            pFields = m_pFClass.Fields
            For i = 0 To pFields.FieldCount - 1
                lsbFields.Items.Add(pFields.Field(i).Name)
            Next
        End If
    End Sub

    Public Sub InitializeData(ByVal pFeatClass As IFeatureClass)
        m_pFClass = pFeatClass
    End Sub

    Public ReadOnly Property WasCanceled() As Boolean
        Get
            WasCanceled = m_bCanceled
        End Get
    End Property

    ''' <summary>
    ''' Maps the parent material selection to a category from 1 to 4. For example, "Basalt" gives 1
    ''' and "Quartzite" gives 3. Unmatched text leaves the default 0.
    ''' </summary>
    Public ReadOnly Property ParMatErosionCategory() As Short
        Get
            Dim sParMat As String
            sParMat = GetItemString(cboParMat, cboParMat.SelectedIndex)
            Select Case sParMat
                Case "Mica Schist", "Volcanic Ash", "Higly Weathered Sedimentary"
                    ParMatErosionCategory = 4
                Case "Quartzite", "Course-grained Granite"
                    ParMatErosionCategory = 3
                Case "Fine-grained Granite", "Moderately Weathered Rock", "Sedimentary Rocks"
                    ParMatErosionCategory = 2
                Case "Compentent Granite", "Basalt", "Metamorphic Rocks", "Relatively Unweathered Rocks"
                    ParMatErosionCategory = 1
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Maps the precipitation selection to 1, 2 or 3 in list order. For example, "1200 - 3000"
    ''' gives 2.
    ''' </summary>
    Public ReadOnly Property AnnualPrecipCategory() As Short
        Get
            Dim sPrecip As String
            sPrecip = GetItemString(cboPrecip, cboPrecip.SelectedIndex)
            Select Case sPrecip
                Case "< 1200"
                    AnnualPrecipCategory = 1
                Case "1200 - 3000"
                    AnnualPrecipCategory = 2
                Case "> 3000"
                    AnnualPrecipCategory = 3
            End Select
        End Get
    End Property

    ''' <summary>
    ''' CShort raises an exception for text that is not a number or that exceeds 32767.
    ''' </summary>
    Public ReadOnly Property MinContrib() As Short
        Get
            Return CShort(tboMinContrib.Text)
        End Get
    End Property

    Public ReadOnly Property MaxDeliveryDistance() As Short
        Get
            Return CShort(tboMaxDist.Text)
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 whenever smoothing is unchecked, whatever the box holds.
    ''' </summary>
    Public ReadOnly Property SmoothRadius() As Short
        Get

            If (tboRadius.Enabled = True) Then
                Return CShort(tboRadius.Text)
            Else
                Return 0
            End If
        End Get
    End Property


    Public ReadOnly Property RoadUseFieldIndex() As Integer
        Get
            'data driven dropdown box assumes you don't have two matching fields
            'and puts whatever shows on the screen as a label for the combo box in the frame
            Return GetFieldIndex("Use")
        End Get
    End Property

    Public ReadOnly Property RoadAgeFieldIndex() As Integer
        Get
            Return GetFieldIndex("Age")
        End Get
    End Property

    ' Client insert 1 95/09/15
    Public ReadOnly Property RoadWidthFieldIndex() As Integer
        Get
            Return GetFieldIndex("Width")
        End Get
    End Property

    ' Client insert 95/09/14
    Public ReadOnly Property BankVegFieldIndex() As Integer
        Get
            Return GetFieldIndex("Veg.")
        End Get
    End Property

    Public ReadOnly Property RoadSurfFieldIndex() As Integer
        Get
            Return GetFieldIndex("Surf.")
        End Get
    End Property

    Public ReadOnly Property RoadGradeFieldIndex() As Integer
        Get
            Return GetFieldIndex("Grade")
        End Get
    End Property

    ''' <summary>
    ''' Finds the label's row in lsbWanted, reads the paired field name from lsbChoices, and
    ''' resolves it with FindField. For example, "Use" is row 2, so if row 2 of Choices holds a
    ''' field name, that field's index in the class is returned.
    ''' </summary>
    Public Function GetFieldIndex(ByRef sFieldTypeName As String) As Integer
        If Not m_pFClass Is Nothing Then
            Dim sFldName As String

            'bug#16 if you set a field to a certain choice from the combo, just look in ([chose] what) and find what you want...
            sFldName = GetItemString(lsbChoices, GetItemIndex(lsbWanted, sFieldTypeName))
            ' An empty row, like a missing feature class, falls through to -1.
            If StrComp(sFldName, "") Then
                Return m_pFClass.FindField(sFldName)
            End If

        End If
        Return -1
    End Function

End Class
