''' <summary>
''' Drives the modal forms and message boxes the commands open, as a user would: each expected
''' form is handled, in order, once it is open and the modal loop idles.
''' </summary>
Public Module Ui
    Private ReadOnly m_Expected As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    Private m_Hooked As Boolean

    ''' <summary>Name is the form's Name, or "MsgBox" for a message box.</summary>
    Public Sub Expect(ByVal name As String, ByVal act As Action(Of Form))
        m_Expected.Enqueue(New KeyValuePair(Of String, Action(Of Form))(name, act))
        If Not m_Hooked Then AddHandler Application.Idle, AddressOf OnIdle
        m_Hooked = True
    End Sub

    Public Sub ExpectMessage(ByVal messages As List(Of String))
        Expect("MsgBox", Sub(f)
                             messages.Add(MessageText(f))
                             f.Close()
                         End Sub)
    End Sub

    ''' <summary>Fails when an expected form never opened; clears the queue for the next test.</summary>
    Public Sub AssertAllShown()
        Dim left As Integer = m_Expected.Count
        Dim unexpected = String.Join(" | ", m_Unexpected)
        m_Expected.Clear()
        m_Unexpected.Clear()
        Assert.Equal("", unexpected)
        Assert.Equal(0, left)
    End Sub

    Private ReadOnly m_Unexpected As New List(Of String)
    Private m_Busy As Integer

    ''' <summary>
    ''' Handles the topmost form; a modal one nobody expects is closed and recorded, so a test
    ''' fails instead of hanging.
    ''' </summary>
    Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
        Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible)
        If f Is Nothing Then Exit Sub
        Dim isBox = f.GetType().Name = "MessageBoxForm"
        If m_Expected.Count > 0 AndAlso (f.Name = m_Expected.Peek().Key OrElse (m_Expected.Peek().Key = "MsgBox" AndAlso isBox)) Then
            ' Run from the message loop rather than inside Idle, so a modal form it opens idles too.
            Dim act = m_Expected.Dequeue().Value
            m_Busy += 1
            f.BeginInvoke(Sub()
                              Try
                                  act(f)
                              Finally
                                  m_Busy -= 1
                              End Try
                          End Sub)
        ElseIf isBox OrElse (f.Modal AndAlso m_Busy = 0) Then
            m_Unexpected.Add(If(isBox, MessageText(f), f.Name))
            f.Close()
        End If
    End Sub

    ''' <summary>The code reports its own errors in the error dialog; one shown fails the test.</summary>
    Public Sub AssertNoError()
        Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "ErrorDialog" AndAlso f.Visible)
        If dialog Is Nothing Then Exit Sub
        Dim text = dialog.Controls(0).Text
        dialog.Controls(0).Text = ""
        dialog.Hide()
        Assert.Fail(text)
    End Sub

    Public Function MessageText(ByVal box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
    End Function

    Public Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    Public Sub Press(ByVal f As Form, ByVal name As String)
        Find(Of Button)(f, name).PerformClick()
    End Sub
End Module
