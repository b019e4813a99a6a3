Option Strict Off
Option Explicit On

''' <summary>
''' Holds the total-sediment text box that clsSedBox places on the toolbar.
''' </summary>
Friend Class frmTotSed
	Inherits System.Windows.Forms.Form

	Public WithEvents tboTotSed As System.Windows.Forms.TextBox

	Public Sub New()
		MyBase.New()
		' A form built here becomes the shared default only while DefInstance is creating it, so a
		' frmTotSed made with New elsewhere leaves DefInstance's form in place.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			End If
		End If
		Me.tboTotSed = New System.Windows.Forms.TextBox
		' Read-only, so the user cannot type in the box; its text can only be set by code.
		tboTotSed.ReadOnly = True
		tboTotSed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		tboTotSed.Size = New System.Drawing.Size(81, 19)
		tboTotSed.Name = "tboTotSed"
		Me.Text = "Total Sediment"
		Me.Name = "frmTotSed"
		Me.Controls.Add(tboTotSed)
	End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmTotSed
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmTotSed
		Get
			' A form that has been disposed, as after closing, is replaced by a fresh one, so the
			' getter never hands back a disposed form.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmTotSed
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmTotSed)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
End Class
