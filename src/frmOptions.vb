' Lets the user pick a sediment model from the loaded extensions and set default road and slope
' values, then writes them back into a clsExt parameter object. A caller normally gets the shared
' DefInstance, calls SetUpBoxes to fill the lists from the current values, and shows the form. The
' Set button copies the selections back and closes the form. On close, the references to the
' application and parameter object are dropped. The shared fields keep one reusable default form.
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmOptions
	Inherits System.Windows.Forms.Form

	' Local vars

	' -- Storage Objects
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
	Private m_pPar As clsExt
	Private m_pAoInitialize As ESRI.ArcGIS.esriSystem.AoInitialize

	''' <summary>
	''' Shared form returned by DefInstance; it is rebuilt whenever it is missing or disposed.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmOptions
	''' <summary>
	''' True only while the DefInstance getter is constructing, so that the new form registers
	''' itself as the default.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean

	Public Sub New()
		MyBase.New()
		' A form becomes the default only when DefInstance creates it or when its type declares
		' the assembly's entry point. In a library, EntryPoint is Nothing, and the resulting
		' exception is swallowed by the empty Catch.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					' For the start-up form, the first instance created is the default instance
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		Try
			InitializeComponent()
			m_pAoInitialize = New ESRI.ArcGIS.esriSystem.AoInitializeClass
			' If licensing or InitializeComponent throws, the error is reported in a message box
			' and construction still completes.
			m_pAoInitialize.Initialize(ESRI.ArcGIS.esriSystem.esriLicenseProductCode.esriLicenseProductCodeArcInfo)
		Catch ex As System.Exception
			' VB fills the Err object from the caught exception, so its number and description
			' describe ex.
			Dim strErr As String = "ErrProcedure=New()" & vbCrLf & "ErrNumber=" & CStr(Err.Number) & vbCrLf & "ErrDescription=" & Err.Description
			MsgBox(strErr)
		End Try
	End Sub

	Public Shared Property DefInstance() As frmOptions
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmOptions
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmOptions)
			m_vb6FormDefInstance = Value
		End Set
	End Property

    ''' <summary>
    ''' Must run before the form is used, because btnSet writes through m_pPar, which is stored only
    ''' here.
    ''' </summary>
    Public Sub SetUpBoxes(ByRef pPar As clsExt, ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        m_pApp = pApp
		m_pPar = pPar

		' The sed modeller pull down	
		Dim iSedCnt, iIndex As Short
        Dim pExt As ESRI.ArcGIS.esriSystem.IExtension
        ' Relies on late conversion of the application object to its extension manager interface.
        Dim pExtMgr As ESRI.ArcGIS.esriSystem.IExtensionManager = m_pApp
        For iSedCnt = 0 To pExtMgr.ExtensionCount - 1
            pExt = pExtMgr.Extension(iSedCnt)
            ' Only extensions that implement ISedimentModel are listed, and each is shown by its
            ' Name.
            If TypeOf pExt Is Sediment.ISedimentModel Then
                lsbSedModel.Items.Add(pExt.Name)
            End If
        Next

        lsbSedModel.SelectedIndex = Util.FindItemInListBox(lsbSedModel, m_pPar.SedModelName)
		' If the stored model name is not matched, the first listed model is selected, provided
		' any exist.
		If lsbSedModel.SelectedIndex = - 1 And lsbSedModel.Items.Count > 0 Then lsbSedModel.SelectedIndex = 0

		' Default road properties
		cboAge.Items.Add("0")
		cboAge.Items.Add("3")
		' Grades run from 0 to 18 inclusive, giving 19 items.
		For iIndex = 0 To 18
            cboGrade.Items.Add(CStr(iIndex))
		Next 
		cboSurface.Items.Add("P")
        cboSurface.Items.Add("DO")
        cboSurface.Items.Add("G2")
        cboSurface.Items.Add("G6")
        cboSurface.Items.Add("N")

        For iIndex = 1 To 24
            cboWidth.Items.Add(CStr(iIndex))
		Next 
		cboTraffic.Items.Add("H")
		cboTraffic.Items.Add("M")
        cboTraffic.Items.Add("L")
        cboTraffic.Items.Add("A")

		' Cover values run from 0 to 100 in steps of 10, for example index 3 gives "30".
		For iIndex = 0 To 10
            cboCover.Items.Add(CStr(iIndex * 10))
		Next 

        ' Stored numbers are matched by their string form; for example, a width of 12 matches the
        ' item "12".
        cboAge.SelectedIndex = Util.FindItemInComboBox(cboAge, CStr(m_pPar.DefaultRoadAge))
        cboGrade.SelectedIndex = Util.FindItemInComboBox(cboGrade, CStr(m_pPar.DefaultRoadGrade))
        cboSurface.SelectedIndex = Util.FindItemInComboBox(cboSurface, m_pPar.DefaultRoadSurface)
        cboWidth.SelectedIndex = Util.FindItemInComboBox(cboWidth, CStr(m_pPar.DefaultRoadWidth))
        cboTraffic.SelectedIndex = Util.FindItemInComboBox(cboTraffic, m_pPar.DefaultRoadTraffic)
        cboCover.SelectedIndex = Util.FindItemInComboBox(cboCover, CStr(m_pPar.DefaultSlopeCover))

	End Sub

	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub


	Private Sub btnSet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSet.Click
		' Any failure below shows the error number and leaves the form open.
		On Error GoTo LocalErr

		' Set the values in the parameter object
		m_pPar.SedModelName = GetItemString(Me.lsbSedModel, lsbSedModel.SelectedIndex)

		' Val reads the leading number of the item text, so "18" becomes 18 before CShort narrows
		' it.
		m_pPar.DefaultRoadAge = CShort(Val(GetItemString(cboAge, cboAge.SelectedIndex)))
		m_pPar.DefaultRoadGrade = CShort(Val(GetItemString(cboGrade, cboGrade.SelectedIndex)))
		m_pPar.DefaultRoadSurface = GetItemString(cboSurface, cboSurface.SelectedIndex)
		m_pPar.DefaultRoadWidth = CShort(Val(GetItemString(cboWidth, cboWidth.SelectedIndex)))
		m_pPar.DefaultRoadTraffic = GetItemString(cboTraffic, cboTraffic.SelectedIndex)
		m_pPar.DefaultSlopeCover = CShort(Val(GetItemString(cboCover, cboCover.SelectedIndex)))

		Me.Close()
		Exit Sub

LocalErr:
		MsgBox("error in set button action" & CStr(Err.Number))
	End Sub


	Private Sub frmOptions_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		' The following AddIn object must be set to nothing when the form has closed or ArcMap will crash!

        m_pApp = Nothing
		m_pPar = Nothing
	End Sub


	Private Sub _tabSSTab_TabPage0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tabSSTab_TabPage0.Click

	End Sub

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub lblSedModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSedModel.Click

    End Sub
End Class
