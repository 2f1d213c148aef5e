Partial Class SegmentLabel : Inherits System.Windows.Forms.UserControl

	#Region " Component Designer generated code "

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents Timer1 As System.Timers.Timer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.Timer1 = New System.Timers.Timer
		Me.components.Add(Me.Timer1)
		CType(Me.Timer1, System.ComponentModel.ISupportInitialize).BeginInit()
		'
		'Timer1
		'
		Me.Timer1.Interval = 600
		Me.Timer1.SynchronizingObject = Me
		'
		'SegmentLabel
		'
		Me.Name = "SegmentLabel"
		Me.Size = New System.Drawing.Size(224, 56)
		CType(Me.Timer1, System.ComponentModel.ISupportInitialize).EndInit()

	End Sub

	#End Region

End Class
