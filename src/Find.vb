Option Strict Off
Option Explicit On
Public Class Find

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal mainForm As MainForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.m_mainForm = mainForm
    End Sub

    Private m_mainForm As MainForm

    ''' <summary>
    ''' Cancelling the close and hiding keeps this instance reusable with its typed text.
    ''' </summary>
    Private Sub Find_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Requires the MainForm constructor; Enter also lands here through AcceptButton.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Dim str As String = txtStringToSearch.Text

        m_mainForm.LViewSearch(str)
    End Sub
End Class
