Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Module ErrorHandling
    'use the following code to create and open the dialog when the application starts:
    Private pErrorLog As ErrorHandlerUI.ErrorDialog = New ErrorHandlerUI.ErrorDialog
    ''' <summary>
    ''' True once a lower procedure has formatted the description and raised it upward. It prevents
    ''' the Error Number/Description header from being added again at each level.
    ''' </summary>
    Private m_bErrorExists As Boolean

    Private Sub DisplayVersion2Dialog(ByRef sProcedureName As String, ByRef sErrDescription As String)
        'Put a beep in the code in case the error message comes up behind the ArcGIS application
        Beep()

        MsgBox("An error has occured in the application.   Record the call stack sequence" & vbNewLine & "and the description of the error." & vbNewLine & vbNewLine & "Error Call Stack Sequence " & vbNewLine & vbTab & sProcedureName & vbNewLine & sErrDescription, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Unexpected Program Error")
    End Sub

    Private Sub DisplayVersion3Dialog(ByRef sProcedureName As String, ByRef sErrDescription As String, ByRef parentHWND As Integer, ByRef raiseException As Boolean)
        'Put a beep in the code in case the error message comes up behind the ArcGIS application
        Beep()

        MsgBox("An error has occured in the application.   Record the call stack sequence" & vbNewLine & "and the description of the error." & vbNewLine & vbNewLine & "Error Call Stack Sequence " & vbNewLine & vbTab & sProcedureName & vbNewLine & sErrDescription, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Unexpected Program Error")
    End Sub

    Private Sub DisplayVersion4Dialog(ByRef sProcedureName As String, ByRef sErrDescription As String, ByRef parentHWND As Integer)
        'You must have already created a ErrorDialog object and assigned it to pErrorLogForm 'created in Declarations section of this code.

        'add the  text to the error dialog
        pErrorLog.AppendErrorText("Record Call Stack Sequence - Bottom line is error line." & vbNewLine & vbNewLine & vbTab & sProcedureName & vbNewLine & sErrDescription)

        'make the Error form visible
        pErrorLog.Visible = True

    End Sub

    Public Sub HandleError(ByVal bTopProcedure As Boolean, ByVal sProcedureName As String, _
                   ByVal lErrNumber As Integer, ByVal sErrSource As String, _
                   ByVal sErrDescription As String, _
                   Optional ByVal version As Integer = 1, Optional ByVal parentHWND As Integer = 0, _
                   Optional ByVal reserved1 As Object = 0, Optional ByVal reserved2 As Object = 0, Optional ByVal reserved3 As Object = 0)

        ' The error details were already passed in by value, so clearing Err loses nothing.
        Err.Clear()

        Dim raiseException As Boolean 'optionally used for version three.  
        ' When return from call, if still set to true then raise error to next error handling level

        'Top Procedure or Procedure To Display Error Dialog
        If bTopProcedure = True Then
            'Format the error description by appending the new info to the rest of the description
            If (m_bErrorExists = False) Then
                sErrDescription = vbNewLine & "Error Number " & vbNewLine & vbTab & lErrNumber & vbNewLine & "Description" & vbNewLine & vbTab & sErrDescription & vbNewLine & vbNewLine
            End If
            ' The top procedure ends the chain, so the next error starts with a fresh header.
            m_bErrorExists = False 'Set to false because the procedure is top most and error should be handled by now
            If version = 4 Then
                DisplayVersion4Dialog(sProcedureName, sErrDescription, parentHWND)
            ElseIf version = 3 Then
                DisplayVersion3Dialog(sProcedureName, sErrDescription, parentHWND, raiseException)
                'raise an error as passed in by the error handling.
                If raiseException = True Then
                    Err.Raise(lErrNumber, sErrSource, vbTab & sProcedureName & vbNewLine & sErrDescription)
                End If
            ElseIf version = 2 Then
                DisplayVersion2Dialog(sProcedureName, sErrDescription)
            Else
                'Just Display a simple Windows Message Box to the user
                'Just Display a simple Windows Message Box to the user
                'thought it appropriate to add a beep just in case users
                'are going through the application fast and click OK
                'too fast on the dialog thus never see it.
                Beep()

                MsgBox("An error has occured in the application.   Record the call stack sequence" & vbNewLine & "and the description of the error." & vbNewLine & vbNewLine & "Error Call Stack Sequence " & vbNewLine & vbTab & sProcedureName & vbNewLine & sErrDescription, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Unexpected Program Error")
            End If
        Else
            'it is last an error was raised must have originated from this procedure
            'Add Call Stack and Raise Error
            'Format the error description by appending the new info to the rest of the description
            If (m_bErrorExists = False) Then
                sErrDescription = vbNewLine + "Error Number " & vbNewLine & vbTab & lErrNumber & vbNewLine & "Description" & vbNewLine & vbTab & sErrDescription & vbNewLine & vbNewLine
            End If
            ' Each level prepends its procedure name and raises again, so the text collects the
            ' call stack from the failing procedure upward.
            m_bErrorExists = True 'because the error was already passed to lower levels.

            'Raise the Current Error to the Next Level up for Handling
            Err.Raise(lErrNumber, sErrSource, vbTab & sProcedureName & vbNewLine & sErrDescription)
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing when Erl() is 0, which happens if no numbered line ran before the error.
    ''' Concatenating that Nothing yields an empty string.
    ''' </summary>
    Public Function GetErrorLineNumberString(ByVal lLineNumber As Integer) As String
        If (lLineNumber <> 0) Then
            GetErrorLineNumberString = "Line : " & lLineNumber
        End If
    End Function
End Module
