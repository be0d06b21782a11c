Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class ExceptionDialog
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
	Friend WithEvents txtDebugOutput As System.Windows.Forms.TextBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.txtDebugOutput = New System.Windows.Forms.TextBox
		Me.SuspendLayout()
		'
		'txtDebugOutput
		'
		Me.txtDebugOutput.BackColor = System.Drawing.Color.Black
		Me.txtDebugOutput.ForeColor = System.Drawing.Color.Lime
		Me.txtDebugOutput.Location = New System.Drawing.Point(8, 8)
		Me.txtDebugOutput.Multiline = True
		Me.txtDebugOutput.Name = "txtDebugOutput"
		Me.txtDebugOutput.ReadOnly = True
		Me.txtDebugOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtDebugOutput.Size = New System.Drawing.Size(496, 248)
		Me.txtDebugOutput.TabIndex = 0
		Me.txtDebugOutput.Text = ""
		'
		'ExceptionDialog
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.ClientSize = New System.Drawing.Size(512, 269)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtDebugOutput})
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "ExceptionDialog"
		Me.Text = "Exception Dialog"
		Me.ResumeLayout(False)

	End Sub

End Class
