Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports RoadSedimentAnalyst

''' <summary>The stand-in application opened on a test folder, as the host opens it.</summary>
Public Class Host
    Public ReadOnly App As MxApplication

    Public Sub New(ByVal folder As String)
        App = New MxApplication(GetType(clsExt).Assembly)
        App.Open(folder)
    End Sub

    Public ReadOnly Property Ext As clsExt
        Get
            Return App.FindExtensionByCLSID(New UID With {.Value = "clsExt_NET.clsExt"})
        End Get
    End Property

    Public Function Cmd(ByVal progId As String) As ICommand
        Return App.Command(progId & "_NET." & progId)
    End Function

    ''' <summary>Clicks the item; an expected form that never opened, or the error dialog, fails.</summary>
    Public Sub Click(ByVal progId As String)
        App.Click(Cmd(progId))
        Ui.AssertAllShown()
        Ui.AssertNoError()
    End Sub

    Public Function Layer(ByVal name As String) As ESRI.ArcGIS.Carto.ILayer
        Dim map = App.Document.FocusMap
        Return Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i)).Single(Function(l) l.Name = name)
    End Function

    ''' <summary>Start with roads, streams, culverts and dem assigned in the dialog's order.</summary>
    Public Sub Start()
        Ui.Expect("frmSetData", Sub(f)
                                    For Each name In {"roads", "streams", "culverts", "dem"}
                                        Dim list = Ui.Find(Of ListBox)(f, "lsbAvailable")
                                        list.SelectedIndex = list.Items.IndexOf(name)
                                        Ui.Press(f, "btnAdd")
                                        Ui.Press(f, "btnNext")
                                    Next
                                End Sub)
        Click("clsStart")
    End Sub

    ''' <summary>The pixel of the map view at a map point.</summary>
    Public Function Pixel(ByVal x As Double, ByVal y As Double) As Drawing.Point
        Dim px, py As Integer
        App.Document.Map.ScreenDisplay.DisplayTransformation.FromMapPoint(TestData.Pt(x, y), px, py)
        Return New Drawing.Point(px, py)
    End Function

    Public ReadOnly Property TotalSedText As String
        Get
            Dim box = Control.FromHandle(New IntPtr(CType(Cmd("clsSedBox"), IToolControl).hWnd))
            Return box.Text
        End Get
    End Property
End Class
