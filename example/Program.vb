' The library's example: a form holding a blinking SegmentLabel and a SegmentValue.
Module Program

	Sub Main()
		Dim lblClock As New SegmentLabel()
		lblClock.Location = New Point(10, 10)
		lblClock.AutoSize = True
		lblClock.Text = "12:34"
		lblClock.BlinkEnabled = True

		Dim valTemperature As New SegmentValue()
		valTemperature.Location = New Point(10, 60)
		valTemperature.Mask = "+0.00"
		valTemperature.Value = -3.5

		Dim frmMain As New Form()
		frmMain.Text = "DalviVoLED"
		frmMain.BackColor = Color.Black
		frmMain.Controls.Add(lblClock)
		frmMain.Controls.Add(valTemperature)
		Application.Run(frmMain)
	End Sub

End Module
