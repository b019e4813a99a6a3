' A dialog that shows a grade value in a text box for the caller to read or change, and
' initializes an ArcInfo license when it is built. A shared default instance lets callers reuse
' one form. The constructor registers itself as that instance when DefInstance is building it or
' when the form is the start-up type. On load the window is pinned above other windows.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

Friend Class frmGradeField
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Held for the form's lifetime; set only after InitializeComponent succeeds.
    ''' </summary>
    Private m_pAoInitialize As AoInitialize

	Public Sub New()
		MyBase.New()
		' Only the first instance becomes the default; the flag is true while the DefInstance
		' getter is constructing.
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

		'Declare variables.
		Dim sMsg As String


		'Trap any errors.
		Try
			'This call is required by the Windows Form Designer.
			InitializeComponent()

			'Create the license initialization object.
			m_pAoInitialize = New AoInitialize

			'Initialize the ArcInfo license.
			m_pAoInitialize.Initialize(esriLicenseProductCode.esriLicenseProductCodeArcInfo)

		Catch ex As System.Exception
			'Display an error message.
			sMsg = "ErrProcedure=New()" & vbNewLine
			sMsg = sMsg & "ErrNumber=" & CStr(Err.Number) & vbNewLine
			sMsg = sMsg & "ErrDescription=" & Err.Description
			MsgBox(sMsg)


		End Try

	End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmGradeField
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmGradeField
		Get
			' A form that was closed and disposed is replaced, so callers never get a disposed
			' instance.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmGradeField
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmGradeField)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal CX As Integer, ByVal CY As Integer, ByVal wFlags As Integer) As Integer
    Private Const SWP_NOMOVE As Short = &H2s
    Private Const SWP_NOSIZE As Short = &H1s
    Private Const HWND_TOPMOST As Short = -1
    Private Const HWND_NOTOPMOST As Short = -2

    Private Sub frmGradeField_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.SetOnTop(Me.Handle.ToInt32, True)

    End Sub

    Sub SetOnTop(ByVal hwnd As Integer, ByVal bSetOnTop As Boolean)
        Dim lResult As Integer
        If bSetOnTop = True Then
            ' NOMOVE Or NOSIZE gives 3, so the zero position and size are ignored and only the
            ' Z-order changes.
            lResult = SetWindowPos(hwnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
        Else
            lResult = SetWindowPos(hwnd, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
        End If
    End Sub

    Public Property GradeValue() As String
        Get
            Return Me.tboGradeField.Text
        End Get
        Set(ByVal Value As String)
            Me.tboGradeField.Text = Value
            ' This selects four characters from the current selection start, so typing replaces
            ' them.
            Me.tboGradeField.SelectionLength = 4
        End Set
    End Property

End Class
