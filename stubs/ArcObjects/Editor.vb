' Stand-in for the map program's editor extension (Editor): edit sessions and operations go to the
' edited workspace's own session (IWorkspaceEdit), however that session was started; the snap
' environment holds its agents in a list.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Editor
    <Runtime.InteropServices.ProgId("esriEditor.editor")>
    Public Class Editor
        Implements esriSystem.IExtension, IEditor, ISnapEnvironment
        Private m_Workspace As IWorkspaceEdit
        Private m_App As Framework.IApplication
        Public ReadOnly Property SnapAgents As New List(Of ISnapAgent)
        Public Property SnapTolerance As Double Implements ISnapEnvironment.SnapTolerance
        Public Property SnapToleranceUnits As esriSnapToleranceUnits Implements ISnapEnvironment.SnapToleranceUnits

        Public ReadOnly Property Name As String Implements esriSystem.IExtension.Name
            Get
                Return "ESRI Object Editor"
            End Get
        End Property
        Public Sub Startup(ByRef initializationData As Object) Implements esriSystem.IExtension.Startup
            m_App = initializationData
        End Sub
        Public Sub Shutdown() Implements esriSystem.IExtension.Shutdown
        End Sub

        ''' <summary>The workspace edited: a map layer's workspace whose session runs is the editor's, however it was started.</summary>
        Private ReadOnly Property Workspace As IWorkspaceEdit
            Get
                Dim map = m_App.Document.FocusMap
                For i = 0 To map.LayerCount - 1
                    If Not TypeOf map.Layer(i) Is Carto.IFeatureLayer Then Continue For
                    Dim ws As IWorkspaceEdit = CType(CType(map.Layer(i), Carto.IFeatureLayer).FeatureClass, IDataset).Workspace
                    If ws.IsBeingEdited Then m_Workspace = ws
                Next
                Return m_Workspace
            End Get
        End Property
        Public ReadOnly Property EditState As esriEditState Implements IEditor.EditState
            Get
                Return If(Workspace IsNot Nothing AndAlso Workspace.IsBeingEdited, esriEditState.esriStateEditing, esriEditState.esriStateNotEditing)
            End Get
        End Property
        Public Sub StartEditing(ByVal workspace As IWorkspace) Implements IEditor.StartEditing
            m_Workspace = CType(workspace, IWorkspaceEdit)
            m_Workspace.StartEditing(True)
        End Sub
        Public Sub StopEditing(ByVal saveChanges As Boolean) Implements IEditor.StopEditing
            If Workspace IsNot Nothing Then Workspace.StopEditing(saveChanges)
        End Sub
        Public Sub StartOperation() Implements IEditor.StartOperation
            Workspace.StartEditOperation()
        End Sub
        ''' <summary>As the library documents, stopping an operation that was never started raises an error.</summary>
        Public Sub StopOperation(ByVal menuText As String) Implements IEditor.StopOperation
            If Not CType(Workspace, IWorkspaceEdit2).IsInEditOperation Then Throw New InvalidOperationException("No edit operation is open")
            Workspace.StopEditOperation()
        End Sub

        Public Sub AddSnapAgent(ByVal snapAgent As ISnapAgent) Implements ISnapEnvironment.AddSnapAgent
            SnapAgents.Add(snapAgent)
        End Sub
        Public Sub ClearSnapAgents() Implements ISnapEnvironment.ClearSnapAgents
            SnapAgents.Clear()
        End Sub
    End Class
End Namespace
