Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class Filter

	''' <summary>
	''' Set only by the constructor that takes a MainForm.
	''' </summary>
	Private m_mainForm As MainForm

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Public Sub New(ByVal mainForm As MainForm)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		m_mainForm = mainForm
	End Sub

	Private Sub Filter_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Cancelling the close keeps the form alive, so the same instance can be shown again.
		e.Cancel = True
		Me.Hide()
	End Sub

	Private Sub btnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter.Click
		Dim filterString As String = Me.txtFilterBy.Text
		Me.Hide()
		m_mainForm.LViewFilter(filterString)
	End Sub

End Class
