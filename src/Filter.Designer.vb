Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class Filter
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents btnFilter As System.Windows.Forms.Button
	Friend WithEvents txtFilterBy As System.Windows.Forms.TextBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.btnFilter = New System.Windows.Forms.Button
		Me.txtFilterBy = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'btnFilter
		'
		Me.btnFilter.Location = New System.Drawing.Point(352, 24)
		Me.btnFilter.Name = "btnFilter"
		Me.btnFilter.Size = New System.Drawing.Size(80, 24)
		Me.btnFilter.TabIndex = 1
		Me.btnFilter.Text = "&Filter"
		'
		'txtFilterBy
		'
		Me.txtFilterBy.Location = New System.Drawing.Point(64, 24)
		Me.txtFilterBy.Name = "txtFilterBy"
		Me.txtFilterBy.Size = New System.Drawing.Size(272, 21)
		Me.txtFilterBy.TabIndex = 0
		Me.txtFilterBy.Text = ""
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(56, 26)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Filter By :"
		'
		'Filter
		'
		Me.AcceptButton = Me.btnFilter
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.ClientSize = New System.Drawing.Size(448, 69)
		Me.Controls.Add(Me.btnFilter)
		Me.Controls.Add(Me.txtFilterBy)
		Me.Controls.Add(Me.Label1)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Filter"
		Me.ShowInTaskbar = False
		Me.Text = "Filter"
		Me.ResumeLayout(False)

	End Sub

End Class
