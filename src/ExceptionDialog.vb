Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class ExceptionDialog

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Private Sub ExceptionDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Cancel and hide, keeping the dialog and its text for the next show.
		e.Cancel = True
		Me.Hide()
	End Sub

End Class
