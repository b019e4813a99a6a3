' Stand-in for the map program's small helpers (esriSystem, Framework, Catalog, CatalogUI): the cancel
' tracker, progress dialogs (they show nothing), the mouse cursor, and the catalog browse dialog (a
' file dialog over shapefiles or ASCII grids).
Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.esriSystem
    Public Class CancelTracker
        Implements ITrackCancel
        Private m_Cancelled As Boolean
        Public Sub Cancel() Implements ITrackCancel.Cancel
            m_Cancelled = True
        End Sub
        Public Function [Continue]() As Boolean Implements ITrackCancel.Continue
            Return Not m_Cancelled
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.Framework
    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory
        ''' <summary>
        ''' Both arguments are ignored and a new dialog comes back, so cancelling never reaches the
        ''' tracker passed in. In ArcObjects, the dialog's Cancel button is tied to that tracker.
        ''' </summary>
        Public Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Return New ProgressDialog
        End Function
    End Class
    Public Class ProgressDialog
        Implements IProgressDialog2, IStepProgressor
        Public Property Animation As esriProgressAnimationTypes Implements IProgressDialog2.Animation
        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Title As String Implements IProgressDialog2.Title
        Public Property MinRange As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange As Integer Implements IStepProgressor.MaxRange
        Public Property StepValue As Integer Implements IStepProgressor.StepValue
        Public Property Message As String Implements IStepProgressor.Message
        Public Property Position As Integer
        Public Sub [Step]() Implements IStepProgressor.Step
            Position += StepValue
        End Sub
        Public Sub Show() Implements IStepProgressor.Show
        End Sub
        Public Sub Hide() Implements IStepProgressor.Hide
        End Sub
        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
        End Sub
    End Class
    Public Class MouseCursor
        Implements IMouseCursor
        ''' <summary>
        ''' The cursor argument is ignored here, so the pointer keeps its shape. ArcObjects changes
        ''' the mouse pointer to the given cursor.
        ''' </summary>
        Public Sub SetCursor(ByVal cursor As Object) Implements IMouseCursor.SetCursor
        End Sub
    End Class
    Public Class MouseCursorClass
        Inherits MouseCursor
    End Class
End Namespace

Namespace ESRI.ArcGIS.Catalog
    ''' <summary>Shows the datasets whose files have the filter's extension.</summary>
    Public MustInherit Class GxFileFilter
        Implements IGxObjectFilter
        Public ReadOnly Property Extension As String
        Protected Sub New(ByVal extension As String)
            Me.Extension = extension
        End Sub
    End Class
    Public Class GxFilterFeatureClasses
        Inherits GxFileFilter
        Public Sub New()
            MyBase.New(".shp")
        End Sub
    End Class
    Public Class GxFilterRasterDatasets
        Inherits GxFileFilter
        Public Sub New()
            MyBase.New(".asc")
        End Sub
    End Class

    ''' <summary>A chosen dataset file, opened; as an enumeration it gives itself once.</summary>
    Public Class GxDataset
        Implements IGxObject, IGxDataset, IEnumGxObject
        Public ReadOnly Property FullName As String Implements IGxObject.FullName
        Public ReadOnly Property Dataset As IDataset Implements IGxDataset.Dataset
        Private m_Given As Boolean
        Public Sub New(ByVal file As String)
            FullName = file
            If file.EndsWith(".asc", StringComparison.OrdinalIgnoreCase) Then
                Dim layer As Carto.IRasterLayer = New Carto.RasterLayer
                layer.CreateFromFilePath(file)
                Dataset = layer.Raster
            Else
                Dim ws As IFeatureWorkspace = CType(New DataSourcesFile.ShapefileWorkspaceFactory(), IWorkspaceFactory).OpenFromFile(Path.GetDirectoryName(file), 0)
                Dataset = ws.OpenFeatureClass(Path.GetFileNameWithoutExtension(file))
            End If
        End Sub
        Public ReadOnly Property Name As String Implements IGxObject.Name
            Get
                Return Path.GetFileName(FullName)
            End Get
        End Property
        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If m_Given Then Return Nothing
            m_Given = True
            Return Me
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.CatalogUI
    Public Class GxDialog
        Implements IGxDialog
        Public Property Title As String Implements IGxDialog.Title
        Public Property ObjectFilter As Catalog.IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As Catalog.IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Dim ext = If(TypeOf ObjectFilter Is Catalog.GxFileFilter, CType(ObjectFilter, Catalog.GxFileFilter).Extension, ".shp")
            Using dlg As New OpenFileDialog With {.Title = Title, .Filter = "*" & ext & "|*" & ext}
                If dlg.ShowDialog(Control.FromHandle(New IntPtr(parentWindow))) <> DialogResult.OK Then Return False
                selection = New Catalog.GxDataset(dlg.FileName)
                Return True
            End Using
        End Function
    End Class
End Namespace
