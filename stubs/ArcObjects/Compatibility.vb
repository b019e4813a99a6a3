' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (not on Mono): the Support members the
' extension calls. The project's picture resources are missing, so LoadResPicture gives blank art.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Enum LoadResConstants
        ResBitmap = 0
        ResIcon = 1
        ResCursor = 2
    End Enum
    Public Enum MouseButtonConstants
        LeftButton = 1
        RightButton = 2
        MiddleButton = 4
    End Enum

    Public Module Support
        Private ReadOnly m_ItemData As New System.Runtime.CompilerServices.ConditionalWeakTable(Of Object, Dictionary(Of Object, Integer))

        Private Function Items(ByVal box As Object) As IList
            If TypeOf box Is ListBox Then Return CType(box, ListBox).Items
            Return CType(box, ComboBox).Items
        End Function
        Public Function GetItemString(ByVal box As Object, ByVal index As Integer) As String
            Return CStr(Items(box)(index))
        End Function
        Public Sub SetItemString(ByVal box As Object, ByVal index As Integer, ByVal text As String)
            Items(box)(index) = text
        End Sub
        ''' <summary>Item data follows the item object, as the list control's own item data would.</summary>
        Public Sub SetItemData(ByVal box As Object, ByVal index As Integer, ByVal data As Integer)
            m_ItemData.GetOrCreateValue(box)(Items(box)(index)) = data
        End Sub
        Public Function GetItemData(ByVal box As Object, ByVal index As Integer) As Integer
            Dim data As Integer
            m_ItemData.GetOrCreateValue(box).TryGetValue(Items(box)(index), data)
            Return data
        End Function
        Public Function LoadResPicture(ByVal id As Object, ByVal resType As LoadResConstants) As Object
            Dim blank As New Bitmap(16, 16)
            If resType = LoadResConstants.ResBitmap Then Return blank
            Return Icon.FromHandle(blank.GetHicon())
        End Function
    End Module
End Namespace

Namespace ErrorHandlerUI
    ''' <summary>Stand-in for the error dialog component: a small non-modal form with a text box.</summary>
    Public Class ErrorDialog
        Inherits Form
        Private ReadOnly m_Text As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both}
        Public Sub New()
            Text = "Error"
            Name = "ErrorDialog"
            Controls.Add(m_Text)
        End Sub
        Public Sub AppendErrorText(ByVal text As String)
            m_Text.AppendText(text & Environment.NewLine)
        End Sub
        ''' <summary>The user's close only hides the dialog, so it stays for the next error.</summary>
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If e.CloseReason <> CloseReason.UserClosing Then Return
            e.Cancel = True
            Hide()
        End Sub
    End Class
End Namespace
