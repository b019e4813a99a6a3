' Lets the user choose the road layer's grade field, either by picking an existing field from the
' combo box or by typing a name for a new integer field to add to the layer's feature class. The
' host must set RSAExtension before the form loads, because Load reads its RoadLayer to fill the
' combo. OK stores the chosen name in the extension's GradeName and records success. Both buttons
' only hide the form, so CompletedOK and OverrideValues can still be read afterwards. DefInstance
' keeps one shared form and builds a new one once the old one is disposed.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports Microsoft.VisualBasic.Compatibility

Friend Class frmGradeName
	Inherits System.Windows.Forms.Form

    Private m_pAoInitialize As AoInitialize
    Private m_pExt As clsExt
    Private m_bCompletedOk As Boolean

    ''' <summary>
    ''' Shared default instance behind DefInstance; the flag below tells the constructor that
    ''' DefInstance itself is creating the form.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmGradeName
    Private Shared m_InitializingDefInstance As Boolean

    Public Sub New()
        MyBase.New()
        ' Only the first qualifying instance becomes the default; later calls to New leave an
        ' existing default in place.
        If m_vb6FormDefInstance Is Nothing Then

            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' If the entry point lookup throws, the exception is swallowed and no default
                ' instance is registered.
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
            ' Licensing is initialized for each instance right after the controls are built; any
            ' failure is shown in a message box, and construction still completes.
            m_pAoInitialize = New AoInitializeClass
            m_pAoInitialize.Initialize(esriLicenseProductCode.esriLicenseProductCodeArcInfo)
        Catch ex As Exception
            Dim errorStr As String = "ErrProcedure=New()" + vbCrLf + "ErrNumber=" & CStr(Err.Number) & vbCrLf & "ErrDescription=" & Err.Description
            MsgBox(errorStr)
        End Try

    End Sub

    Public Shared Property DefInstance() As frmGradeName
        Get
            ' A disposed default is replaced, so after the form is closed, DefInstance does not
            ' hand back a dead object.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmGradeName()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmGradeName)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        m_bCompletedOk = False
        Me.Visible = False
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim bExists As Boolean = False

        Dim name As String
        Dim eType As esriFieldType
        Dim pFClass As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim bFieldMissing As Boolean
        Dim bAdded As Boolean

        ' In existing mode the selected combo entry becomes GradeName directly and no field is
        ' added.
        If Me.optExists.Checked = True Then
            name = VB6.GetItemString(cboFields, cboFields.SelectedIndex)
            m_pExt.GradeName = name
            m_bCompletedOk = True
            bExists = True
        ElseIf Me.optCreate.Checked = True Then
            name = Me.tboName.Text
            pFLayer = m_pExt.RoadLayer
            pFClass = pFLayer.FeatureClass

            ' IsFieldMissing returning False means the name is already taken; the method then
            ' returns with the form still visible so the user can enter another name.
            bFieldMissing = Util.IsFieldMissing(pFClass, name)
            pFLayer.FeatureClass = pFClass

            If bFieldMissing = False Then
                MsgBox("Field " & name & " already exists!", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        End If

        ' Reached on the create path once the name check passes; the new field is always an
        ' integer field, and GradeName is set only when AddField reports success, otherwise
        ' CompletedOK becomes False.
        If Not bExists Then

            pFLayer = m_pExt.RoadLayer
            pFClass = pFLayer.FeatureClass

            eType = esriFieldType.esriFieldTypeInteger

            bAdded = Util.AddField(pFClass, name, eType)
            pFLayer.FeatureClass = pFClass

            If bAdded = True Then
                m_pExt.GradeName = name
                m_bCompletedOk = True
            Else
                m_bCompletedOk = False
            End If

        End If

        ' Hiding rather than closing keeps this instance and its results available to the caller.
        Me.Visible = False

    End Sub

    Private Sub frmGradeName_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Not m_pExt Is Nothing Then
            If Not m_pExt.RoadLayer Is Nothing Then
                With m_pExt.RoadLayer
                    Me.LoadFields(.FeatureClass)
                End With

                ' Preselecting the first field means existing mode starts with a valid selection.
                If cboFields.Items.Count > 0 Then
                    Me.cboFields.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    Private Sub Form_Terminate_Renamed()
        m_pExt = Nothing
    End Sub


    Private Sub optCreate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCreate.CheckedChanged
        ' eventSender is late-bound here because Option Strict is off; the handler acts only for
        ' the button that became checked, enabling its own mode's controls and disabling the other
        ' mode's.
        If eventSender.Checked Then
            Me.cboFields.Enabled = False
            Me.lblE.Enabled = False
            Me.ckOverride.Enabled = False
            Me.tboName.Enabled = True
            Me.tboName.Focus()
            Me.lblC.Enabled = True
        End If
    End Sub

    Private Sub optExists_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optExists.CheckedChanged
        ' Mirror of the create handler, also enabling the override checkbox.
        If eventSender.Checked Then
            Me.tboName.Enabled = False
            Me.lblC.Enabled = False
            Me.cboFields.Enabled = True
            Me.lblE.Enabled = True
            Me.ckOverride.Enabled = True
        End If
    End Sub

    Public WriteOnly Property RSAExtension() As clsExt
        Set(ByVal Value As clsExt)
            m_pExt = Value
        End Set
    End Property

    Public ReadOnly Property CompletedOK() As Boolean
        Get
            CompletedOK = m_bCompletedOk
        End Get
    End Property

    Public ReadOnly Property OverrideValues() As Boolean
        Get
            ' For example, existing mode with the box unchecked returns False, while create mode
            ' disables the box and so returns True regardless of its state.
            If Me.ckOverride.Enabled Then
                If Me.ckOverride.CheckState = CheckState.Checked Then
                    OverrideValues = True
                Else
                    OverrideValues = False
                End If
            Else
                OverrideValues = True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Adds every field name of the class in schema order, whatever its type; a Nothing class
    ''' leaves the combo empty.
    ''' </summary>
    Private Sub LoadFields(ByRef pFClass As IFeatureClass)

        If Not pFClass Is Nothing Then
            Dim pFields As IFields
            Dim i As Short

            pFields = pFClass.Fields
            For i = 0 To pFields.FieldCount - 1
                cboFields.Items.Add(pFields.Field(i).Name)
            Next i

            pFields = Nothing
        End If
    End Sub
End Class
