' Windows Forms under Mono runs one message loop, so the tests do not run in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SegmentLabelTests

	' Centres of the seven segments of the first character at the defaults (height 12,
	' thickness 4): top, left upper, right upper, middle, left lower, right lower, bottom.
	Private Shared ReadOnly Segments As Point() = {New Point(10, 3), New Point(3, 10), New Point(17, 10), New Point(10, 17), New Point(3, 24), New Point(17, 24), New Point(10, 31)}

	' Paints the control as a form would, into a bitmap of its size.
	Private Shared Function Render(ByVal l As SegmentLabel) As Bitmap
		Dim b As New Bitmap(l.Width, l.Height)
		l.DrawToBitmap(b, New Rectangle(0, 0, l.Width, l.Height))
		Return b
	End Function

	Private Shared Function Render(ByVal sText As String) As Bitmap
		Dim l As New SegmentLabel()
		l.Text = sText
		Return Render(l)
	End Function

	Private Shared Function Pixel(ByVal b As Bitmap, ByVal x As Integer, ByVal y As Integer) As Integer
		Return b.GetPixel(x, y).ToArgb()
	End Function

	<Fact>
	Public Sub DrawsLitAndUnlitSegmentsInTheChosenColours()
		Dim l As New SegmentLabel()
		l.ColorON = Color.Red
		l.ColorOFF = Color.Blue
		l.Text = "81L?"
		Dim b As Bitmap = Render(l)
		For Each p As Point In Segments
			Assert.Equal(Color.Red.ToArgb(), Pixel(b, p.X, p.Y))
			Assert.Equal(Color.Blue.ToArgb(), Pixel(b, p.X + 66, p.Y))
		Next
		Assert.Equal(Color.Blue.ToArgb(), Pixel(b, 32, 3))
		Assert.Equal(Color.Red.ToArgb(), Pixel(b, 39, 10))
		Assert.Equal(Color.Blue.ToArgb(), Pixel(b, 54, 3))
		Assert.Equal(Color.Red.ToArgb(), Pixel(b, 54, 31))
	End Sub

	<Fact>
	Public Sub MarksTakeNarrowerOrNoCells()
		Dim iOn As Integer = Color.Yellow.ToArgb()
		' The colon's dots, then the next character 12 pixels on instead of 22.
		Dim b As Bitmap = Render("8:8")
		Assert.Equal(iOn, Pixel(b, 28, 12))
		Assert.Equal(iOn, Pixel(b, 28, 24))
		Assert.Equal(iOn, Pixel(b, 37, 10))
		' A dot or comma sits in the gap, and the next character starts where it would without it.
		b = Render("8.8")
		Assert.Equal(iOn, Pixel(b, 21, 33))
		Assert.Equal(iOn, Pixel(b, 32, 3))
		b = Render("8,8")
		Assert.Equal(iOn, Pixel(b, 20, 33))
		Assert.Equal(iOn, Pixel(b, 32, 3))
		' Minus and plus draw only their bars, with no unlit segments behind.
		b = Render("-")
		Assert.Equal(iOn, Pixel(b, 9, 16))
		Assert.NotEqual(iOn, Pixel(b, 9, 11))
		Assert.NotEqual(Color.LightGray.ToArgb(), Pixel(b, 10, 3))
		b = Render("+")
		Assert.Equal(iOn, Pixel(b, 9, 16))
		Assert.Equal(iOn, Pixel(b, 9, 11))
	End Sub

	<Fact>
	Public Sub SegmentHeightAndWidthSetTheDrawnSizeAndThickness()
		Dim l As New SegmentLabel()
		l.Size = New Size(60, 90)
		l.Text = "8"
		l.SegmentHeight = 30
		l.SegmentWidth = 3
		Dim b As Bitmap = Render(l)
		Assert.Equal(Color.Yellow.ToArgb(), Pixel(b, 20, 68))
		Assert.NotEqual(Color.Yellow.ToArgb(), Pixel(b, 20, 11))
		' 20 is held to 12, the most that height 30 allows.
		l.SegmentWidth = 20
		b = Render(l)
		Assert.Equal(Color.Yellow.ToArgb(), Pixel(b, 20, 11))
		Assert.NotEqual(Color.Yellow.ToArgb(), Pixel(b, 20, 14))
	End Sub

	<Theory>
	<InlineData(60, 20, 26)>
	<InlineData(30, 1, 4)>
	<InlineData(12, 1, 2)>
	<InlineData(8, 5, 2)>
	Public Sub ThicknessIsHeldToTheBandOfTheHeight(ByVal iHeight As Integer, ByVal iWidth As Integer, ByVal iDrawn As Integer)
		Dim l As New SegmentLabel()
		l.AutoSize = True
		l.Text = "8"
		l.SegmentHeight = iHeight
		l.SegmentWidth = iWidth
		Render(l)
		Assert.Equal(New Size(iHeight + iDrawn + 5, iHeight * 2 + iDrawn + 7), l.Size)
	End Sub

	<Fact>
	Public Sub AutoSizeFitsTheTextAfterAPaint()
		Dim l As New SegmentLabel()
		l.AutoSize = True
		Render(l)
		Assert.Equal(New Size(224, 56), l.Size)
		l.Text = "12"
		Render(l)
		Assert.Equal(New Size(43, 35), l.Size)
	End Sub

	<Fact>
	Public Sub BlinkingAlternatesTheLitAndUnlitColours()
		Dim l As New SegmentLabel()
		Using f As New Form()
			l.Text = "8"
			l.BlinkInterval = 50
			f.Controls.Add(l)
			f.Show()
			l.BlinkEnabled = True
			WaitForTop(l, Color.LightGray)
			WaitForTop(l, Color.Yellow)
		End Using
		' Disposing the form disposes the label, which stops its timer.
		Assert.False(l.BlinkEnabled)
	End Sub

	' Pumps the message loop until the top segment is drawn in the colour, for at most 10 seconds.
	Private Shared Sub WaitForTop(ByVal l As SegmentLabel, ByVal c As Color)
		Dim dtEnd As DateTime = DateTime.Now.AddSeconds(10)
		Do While Pixel(Render(l), 10, 3) <> c.ToArgb()
			Assert.True(DateTime.Now < dtEnd, "the top segment never turned " & c.Name)
			Application.DoEvents()
			Threading.Thread.Sleep(5)
		Loop
	End Sub

End Class
