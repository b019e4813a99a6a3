' A four-step dialog that pairs each of the ids Roads, Streams, Culverts and DEM with one layer
' name from a map and passes the four choices to a clsStart object. AddLayers must be called
' first, because it stores that parent and fills lsbAvailable. lsbIds and lsbUserDecisions are
' parallel lists indexed by m_iCurrentIndex, and an empty string in lsbUserDecisions marks an
' unassigned id. Choosing a layer moves its name out of lsbAvailable, and removing a choice moves
' it back. After the dialog hides, the caller reads CompletedSuccessfuly.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmSetData
	Inherits System.Windows.Forms.Form
    Private m_pAoInitialize As ESRI.ArcGIS.esriSystem.AoInitialize
	''' <summary>
	''' The step now shown, which is also the row index into both lsbIds and lsbUserDecisions.
	''' </summary>
	Private m_iCurrentIndex As Short
	''' <summary>
	''' Set True only after a validated Finish and False on Cancel; CompletedSuccessfuly returns it.
	''' </summary>
	Private m_bSucces As Boolean
	Private m_pParent As clsStart
    Public Sub New()
        MyBase.New()
        '    Load event occurs after this code in the forms
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        '
        Try
            InitializeComponent()
            m_pAoInitialize = New ESRI.ArcGIS.esriSystem.AoInitialize
            ' A licensing failure is only reported in a message box, and construction still goes
            ' on to fill the lists below.
            m_pAoInitialize.Initialize(ESRI.ArcGIS.esriSystem.esriLicenseProductCode.esriLicenseProductCodeArcInfo)
        Catch ex As Exception
            Dim strErr As String = "ErrProcedure=New()" & vbNewLine _
                & "ErrNumber=" & CStr(Err.Number) & vbNewLine _
                & "ErrDescription=" & Err.Description
            MsgBox(strErr)
        End Try
        Form_Initialize_Renamed()
        ' btnNext has no Handles clause, so this line is the only thing that wires up its click
        ' handler.
        AddHandler btnNext.Click, AddressOf btnNext_Click
    End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmSetData
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmSetData
		Get
			' Creates a new form lazily the first time, and again once the previous form is
			' disposed. The flag tells the constructor to register itself.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmSetData()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmSetData)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 

    Private Sub btnAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAdd.Click

        PromoteLayer()

    End Sub

	Private Sub btnBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBack.Click
		' Going back from the Finish step to the one before it restores the "Next" caption. With
		' four ids, moving from index 3 to 2 sets "Next", and reaching index 0 disables Back.
		If m_iCurrentIndex > 0 Then
			m_iCurrentIndex = m_iCurrentIndex - 1
			
			' Update the HeadLine
			lsbIds.SetSelected(m_iCurrentIndex, True)
			lblHead.Text = "Select " & VB6.GetItemString(lsbIds, m_iCurrentIndex) & " Layer"
			' Configure the Add / Remove method
			If "" = VB6.GetItemString(lsbUserDecisions, m_iCurrentIndex) Then
				' An empty slot means the user can add a layer; a filled slot can only be removed.
				btnAdd.Enabled = True
				btnRemove.Enabled = False
			Else
				btnAdd.Enabled = False
				btnRemove.Enabled = True
			End If
			' Check if at last index
			If m_iCurrentIndex = lsbIds.Items.Count - 2 Then
				btnNext.Text = "Next"
			Else
				If m_iCurrentIndex = 0 Then
					btnBack.Enabled = False
				End If
			End If
		End If

	End Sub

	Private Sub btnNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' With four ids, index 3 is the last step, so its button reads "Finish" and the next click
		' goes to validation instead of advancing.
		If m_iCurrentIndex < lsbIds.Items.Count - 1 Then
			m_iCurrentIndex = m_iCurrentIndex + 1

			' Update the HeadLine
			lsbIds.SetSelected(m_iCurrentIndex, True)
			lblHead.Text = "Select " & VB6.GetItemString(lsbIds, m_iCurrentIndex) & " Layer"
			' Configure the Add / Remove method
			If "" = VB6.GetItemString(lsbUserDecisions, m_iCurrentIndex) Then
				btnAdd.Enabled = True
				btnRemove.Enabled = False
			Else
				btnAdd.Enabled = False
				btnRemove.Enabled = True
			End If
			btnBack.Enabled = True
			' Check if at last index
			If m_iCurrentIndex = lsbIds.Items.Count - 1 Then
				btnNext.Text = "Finish"
			End If
		ElseIf ValidateLayers() Then
			' Slots 0 to 3 follow the lsbIds order: Roads, Streams, Culverts, DEM. The copy
			' checkbox state is passed through as well.
			m_pParent.ReceiveLayers(VB6.GetItemString(lsbUserDecisions, 0), VB6.GetItemString(lsbUserDecisions, 1), VB6.GetItemString(lsbUserDecisions, 2), VB6.GetItemString(lsbUserDecisions, 3), ckbCopy.CheckState)
			m_bSucces = True
			Me.Hide()
		Else
			MsgBox("Assign a layer to every id before finishing")
		End If

	End Sub

	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click

        Me.Hide()
		' Cancel leaves the choices in place and only marks the run as not completed.
		m_bSucces = False

	End Sub

	Private Sub btnRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnRemove.Click

        ' The freed name is appended to the end of lsbAvailable, so the list order can change
        ' after a remove and re-add.
        lsbAvailable.Items.Add(VB6.GetItemString(lsbUserDecisions, m_iCurrentIndex))
        VB6.SetItemString(lsbUserDecisions, m_iCurrentIndex, "")
		btnAdd.Enabled = True
		btnRemove.Enabled = False

	End Sub
	Private Sub Form_Initialize_Renamed()

		' Fill lsbIds with necessary layers
		lsbIds.Items.Insert(0, "Roads")
		' Every decision row is an empty string, so inserting each one at position 0 still gives
		' four unassigned slots that line up with the four ids.
		lsbUserDecisions.Items.Insert(0, "")
		lsbIds.Items.Insert(1, "Streams")
		lsbUserDecisions.Items.Insert(0, "")
		lsbIds.Items.Insert(2, "Culverts")
		lsbUserDecisions.Items.Insert(0, "")
        lsbIds.Items.Insert(3, "DEM")
        lsbUserDecisions.Items.Insert(0, "")

		m_iCurrentIndex = 0

		' Set first item selected
		lsbIds.SetSelected(m_iCurrentIndex, True)

        ' The checkbox is disabled from the start, yet its state is still read on Finish.
        ckbCopy.Enabled = False


    End Sub
	Public Sub AddLayers(ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef pStartButt As clsStart)
		Dim iLayer As Integer

		m_pParent = pStartButt

		' Add layers to combo box
		For iLayer = 0 To pMap.LayerCount - 1
			' Only top-level map layers are listed, by their display names.
			lsbAvailable.Items.Add(pMap.Layer(iLayer).Name)
		Next 

	End Sub

	Private Function ValidateLayers() As Boolean

		Dim i As Short

		' Returns False at the first empty slot, so Finish is accepted only when all four ids have
		' a layer.
		For i = 0 To lsbUserDecisions.Items.Count - 1
			If "" = VB6.GetItemString(lsbUserDecisions, i) Then
				ValidateLayers = False
				Exit Function
			End If
		Next 

		ValidateLayers = True

	End Function

	Public ReadOnly Property CompletedSuccessfuly() As Boolean
		Get
			CompletedSuccessfuly = m_bSucces
		End Get
	End Property

	Private Sub lsbAvailable_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsbAvailable.DoubleClick

        ' The enabled Add button stands for an empty current slot, so a double-click never
        ' overwrites a choice whose name would then be lost from both lists.
        If btnAdd.Enabled = True Then
            PromoteLayer()
        End If

    End Sub
    Private Sub PromoteLayer()

        ' Does nothing when no available layer is selected.
        If lsbAvailable.SelectedIndex > -1 Then
            VB6.SetItemString(lsbUserDecisions, m_iCurrentIndex, VB6.GetItemString(lsbAvailable, lsbAvailable.SelectedIndex))
            ' The name is copied into the current slot before it is removed, because removal
            ' changes SelectedIndex.
            lsbAvailable.Items.RemoveAt(lsbAvailable.SelectedIndex)
            btnAdd.Enabled = False
            btnRemove.Enabled = True
        End If

    End Sub

#Region "User Generated Events"
    Private Sub frmSetData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub lsbIds_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsbIds.SelectedIndexChanged

    End Sub

#End Region
End Class
