Option Strict Off
Option Explicit On
imports System.Runtime.InteropServices
imports ESRI.ArcGIS.Carto
imports ESRI.ArcGIS.Geodatabase
imports ESRI.ArcGIS.ArcMapUI
imports ESRI.ArcGIS.Geometry
imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmChildDec
	Inherits System.Windows.Forms.Form
	'=========================================================================
	'   Creates a form to allow for the setup of parent-child relationships.
    '   Allows the user to select a downstream segment and add all upstream
    '   segments. Unfinished children are removed form the collection when the
    '   finish button is pressed.
    '   Last Modified:  December 9, 2004
    '=========================================================================

    Private m_pAoInitialize As ESRI.ArcGIS.esriSystem.AoInitialize

	Public Sub New()
		MyBase.New()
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
			'Add any initialization after the InitializeComponent() call
			m_pAoInitialize = New ESRI.ArcGIS.esriSystem.AoInitialize
			' If licensing fails, a message is shown but construction still finishes.
			m_pAoInitialize.Initialize(ESRI.ArcGIS.esriSystem.esriLicenseProductCode.esriLicenseProductCodeAdvanced)
		Catch ex As Exception
			MsgBox("ErrProcedure=New()" & vbNewLine & "ErrNumber=" & Err.Number & vbNewLine & "ErrDescription=" & Err.Description)
		End Try

    End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmChildDec
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmChildDec
		Get
			' A disposed default instance is replaced with a new form. The flag makes the
			' constructor register that new form as the default.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmChildDec()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmChildDec)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

	'Class Level Variables
	Private colDecisions As Collection 'The collection of downstream/childeren relationships
    Private pLayer As IFeatureLayer 'The layer from the toc to apply the edits on
    Private pFeatSel As IFeatureSelection
	Private pFilter As IQueryFilter
    Private pFeatCur As IFeatureCursor
	Private pFeat As IFeature
    Private pSelSet As ISelectionSet
	Private pActiveView As IActiveView

    'API calls to make form stay on top
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, _
      ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, _
      ByVal CX As Integer, ByVal CY As Integer, ByVal wFlags As Integer) _
      As Integer
    Const SWP_NOMOVE As Short = 2
    Const SWP_NOSIZE As Short = 1
    Const HWND_TOPMOST As Short = -1
    Const HWND_NOTOPMOST As Short = -2

	'create an event to pass back the value of the Cancel Button clicked
	Public Event HasFinished(ByRef bCancel As Boolean)
    ''' <summary>
    ''' Holds the RSAID of the most recent feature read in btnIn_Click.
    ''' </summary>
    Dim lValue As Integer
    Private Sub LoadUndecided()
        'Purpose: Fill the undecided ditch line with decisions
        'that have not yet been finished
        'Variables
        Dim colTmp As Collection

        'Cycle through the collection and add all items to the undecided list
        For Each colTmp In colDecisions
            'Add the undecided features to the undecided ditch list
            lsbList1.Items.Add(colTmp.Item(1))
            ' Both list boxes must always hold the same number of rows so that row i in one
            ' matches row i in the other. An empty string marks a ditch with no downstream segment
            ' yet.
            lsbList2.Items.Add("") 'Pad out the other list box
        Next

    End Sub

    Private Sub btnIn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnIn.Click
        'Purpose: Add downstream selected feature to the list box
        'Variables
        pSelSet = pFeatSel.SelectionSet
        ' Only the first selected feature is read, so selecting several segments on the map links
        ' just one.
        pSelSet.Search(Nothing, False, pFeatCur)
        pFeat = pFeatCur.NextFeature

        'Determine if a list box item is selected and a feature was selected on the map
        If pFeat Is Nothing = False And lsbList1.SelectedIndex > -1 Then
            'Get the segment number of the selected feature
            lValue = pFeat.Value(pFeat.Fields.FindField("RSAID"))

            'Add the downstream feature
            If Exists(lsbList1.SelectedIndex, lValue) = True Then
                'Set the value in the list box to the correct segment ID
                SetItemString(lsbList2, lsbList1.SelectedIndex, lValue)
            Else
                'Not one of the ditch's downstream segments
                 MsgBox(lValue & " is not a downstream segment of this ditch!")
            End If
        End If

        'Determine if the finish button can be enabled
        If ValidateAllEntries() = True Then btnFinish.Enabled = True

    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        'Purpose: Cancel the set up intersection dialog
        'Clean up and unload form
        Me.Hide()
        ' The selection is cleared, then SelectionChanged is raised so listeners see it, and
        ' finally only this layer's geography is redrawn.
        pFeatSel.Clear()
        pFeatSel.SelectionChanged()
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, pLayer, Nothing)
        'Cancel button was pressed
        RaiseEvent HasFinished(True)

    End Sub

    Private Sub btnFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFinish.Click
        'Purpose: Finish the set up interesection dialog
        'Finish button was pressed
        Me.Hide()
        'Remove all incomplete decisions from the collection
        RemoveFromCollection()
        'Clean up and unload form
        RaiseEvent HasFinished(False)

    End Sub

    Private Sub btnOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOut.Click
        'Purpose: Remove seg from the downstream decision, as ID could change
        If lsbList1.SelectedIndex > -1 Then
            'set the selcted items text to blank
            SetItemString(lsbList2, lsbList1.SelectedIndex, "")
        End If

        ' The row is now blank, so Finish can only come back through the check in btnIn_Click.
        btnFinish.Enabled = False 'Assume no longer finished

    End Sub

    Private Sub frmChildDec_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Purpose: Put the form always on top
        Call SetOnTop(Me.Handle.ToInt32, True)

    End Sub

    Private Sub lsbList1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsbList1.SelectedIndexChanged
        'Purpose: Lets the user select a ditch on the map to the

        'Keep the equivilent list box with the same index selected
        lsbList2.SetSelected(lsbList1.SelectedIndex, True)

        'Change the selection based on the current index in the listbox
        pFilter.WhereClause = "RSAID = " & GetItemString(lsbList1, lsbList1.SelectedIndex)
        ' Replaces any earlier selection, so the map shows only the ditch in the chosen row.
        pFeatSel.SelectFeatures(pFilter, esriSelectionResultEnum.esriSelectionResultNew, False)
        'update selection on map
        pFeatSel.SelectionChanged()
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, pLayer, Nothing)

    End Sub

    ''' <summary>
    ''' Must run before the form is used, because the selection, filter and view used by every
    ''' handler are only set here. colDecisions refers to the caller's collection, so
    ''' RemoveFromCollection changes the caller's data.
    ''' </summary>
    Public Sub SetUpDialog(ByRef colUserDec As Collection, ByRef pFeatLayer As IFeatureLayer, ByRef pMap As IMap)
        'Purpose: Allows the user to set up interesctions
        colDecisions = colUserDec
        pLayer = pFeatLayer
        LoadUndecided() 'Fill the undecided docks into list
        ' The layer must implement IFeatureSelection, or this cast fails.
        pFeatSel = CType(pLayer, IFeatureSelection) 'Used to select current seg.
        pFilter = New QueryFilter
        pSelSet = pFeatSel.SelectionSet
        ' This assignment needs the map object to also implement IActiveView; it compiles only
        ' because Option Strict is Off.
        pActiveView = pMap

    End Sub

    Private Function ValidateAllEntries() As Boolean
        'Purpose: Determine if all entries have been set
        'Variables
        Dim i As Short

        'Cycle through the list and check that all the down stream parents are set
        For i = 0 To lsbList1.Items.Count - 1
            ' Any blank row keeps Finish disabled. With zero decisions this returns True.
            If "" = GetItemString(lsbList2, i) Then Return False
        Next
        Return True

    End Function

    Private Sub RemoveFromCollection()
        'Purpose: Remove unfinished children from the collection
        'Variables
        Dim colTmp As Collection
        ' Short limits the loop to 32767 decisions.
        Dim i As Short, j As Short

        'Cycle through the collection and check the listbox to determin if the
        'child needs to be removed
        'Cycle thorugh the collection
        j = 0 'Start with the first undecided ditch
        ' Item 1 of each decision is the ditch's own segment ID and items 2 onward are its
        ' children. The outer loop keeps j in step with the list rows because LoadUndecided added
        ' one row per decision in this same order.
        For Each colTmp In colDecisions
            ' Stops at 2 so the ditch's own ID is never removed. Going backwards keeps the indexes
            ' still to be visited from shifting when an item is removed.
            For i = colTmp.Count To 2 Step -1 'Work backwards to preserve index
                'Cycle through the collection and process each segment
                'check if removal is needed
                If colTmp.Item(i) = GetItemString(lsbList2, j) Then
                   colTmp.Remove(i)
                End If
            Next
            j = j + 1 'move to the next ditch
        Next

        'Clean up
        colTmp = Nothing

    End Sub

    Private Function Exists(ByRef iIndex As Short, ByRef lValue As Integer) As Boolean
        'Purpose: Determine if the lObjID (feature id) exists within the
        'detected feature boxes that are checked
        'Variables
        Dim colTemp As Collection
        Dim i As Short
        'Check if the value exists

        colTemp = colDecisions.Item(iIndex + 1) 'Get the ditch number collection
        ' Starts at 2 to skip the ditch's own ID. The caller passes a 0-based list index, so the
        ' collection is read at iIndex + 1.
        For i = 2 To colTemp.Count
            'Cycle through the child collectionto find the feature oid
            If lValue = colTemp.Item(i) Then
                Exists = True 'Already decided
                colTemp = Nothing
                Exit Function
            End If
        Next

        'Value not found
        Exists = False

        'Clean up
        colTemp = Nothing

    End Function

    Public Sub SetOnTop(ByVal hwnd As Integer, ByVal bSetOnTop As Boolean)
        'Purpose: Force the form to stay on top
        Dim lRet As Integer
        If bSetOnTop Then
            ' SWP_NOMOVE Or SWP_NOSIZE (2 Or 1 = 3) keeps the current position and size, so the
            ' zero coordinates are ignored.
            lRet = SetWindowPos(hwnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)

        Else
            lRet = SetWindowPos(hwnd, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
        End If

    End Sub

    Private Sub lblLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLabel1.Click

    End Sub
End Class
