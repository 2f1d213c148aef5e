''' <summary>
''' Draws its Text as a row of seven-segment LED glyphs. OnPaint clamps the segment thickness to a
''' range set by SegmentHeight, walks the characters left to right to place each one, and passes
''' each to DrawChar. DrawChar either draws a punctuation shape or colours each of seven hexagonal
''' segments through DrawSegment. Every property setter invalidates, so any change repaints. Each
''' Timer1 tick flips m_bFlashSync, and while the timer runs with the flag set, every glyph is
''' painted in ColorOFF.
''' </summary>
Public Class SegmentLabel

	Public Sub New()
		MyBase.New()
		InitializeComponent()

		m_iLEDHeight = 12
		' Thickness is stored doubled, so the default 4 reads back as SegmentWidth = 2.
		m_iLEDWidth = 4
		m_clrLED = Color.Yellow
		m_colorOFF = Color.LightGray
		m_bAutoSize = False
		Text = ""

		' The transparent style must be enabled before BackColor is set to Transparent, or
		' WinForms rejects that colour with an exception.
		Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
		Me.BackColor = Color.Transparent
	End Sub

	''' <summary>
	''' Segment length in pixels: the height of vertical segments and the width of horizontal ones.
	''' </summary>
	Private m_iLEDHeight As Integer
	''' <summary>
	''' Holds twice the SegmentWidth value. OnPaint clamps a local copy, so the stored value can
	''' fall outside the drawn range.
	''' </summary>
	Private m_iLEDWidth As Integer
	Private m_clrLED As Color
	''' <summary>
	''' Colour of unlit segments, and of every segment during the off phase of a blink.
	''' </summary>
	Private m_colorOFF As Color

	Public Property SegmentHeight() As Integer
		Get
			Return m_iLEDHeight
		End Get
		Set(ByVal Value As Integer)
			m_iLEDHeight = Value
			Me.Invalidate()
		End Set
	End Property

	Public Property SegmentWidth() As Integer
		Get
			' The setter only ever stores even values, so this / division returns exactly the
			' value that was set.
			Return m_iLEDWidth / 2
		End Get
		Set(ByVal Value As Integer)
			m_iLEDWidth = Value * 2
			Me.Invalidate()
		End Set
	End Property

	Public Property ColorON() As Color
		Get
			Return m_clrLED
		End Get
		Set(ByVal Value As Color)
			m_clrLED = Value
			Me.Invalidate()
		End Set
	End Property

	Public Property ColorOFF() As Color
		Get
			Return m_colorOFF
		End Get
		Set(ByVal Value As Color)
			m_colorOFF = Value
			Me.Invalidate()
		End Set
	End Property

	Public Property BlinkEnabled() As Boolean
		Get
			' Blink on/off state lives entirely in Timer1; no separate field mirrors it.
			Return Timer1.Enabled
		End Get
		Set(ByVal Value As Boolean)
			Timer1.Enabled = Value
			Me.Invalidate()
		End Set
	End Property

	Public Property BlinkInterval() As Double
		Get
			Return Timer1.Interval
		End Get
		Set(ByVal Value As Double)
			' The interval is in milliseconds, and each tick flips the phase, so a full on-and-off
			' cycle takes two intervals.
			Timer1.Interval = Value
		End Set
	End Property

	Private m_bAutoSize As Boolean
	Public Property AutoSize() As Boolean
		Get
			Return m_bAutoSize
		End Get
		Set(ByVal Value As Boolean)
			m_bAutoSize = Value
			Me.Invalidate()
		End Set
	End Property

	Public Overrides Property Text() As String
		Get
			Return MyBase.Text
		End Get
		Set(ByVal Value As String)
			MyBase.Text = Value
			Me.Invalidate()
		End Set

	End Property

	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		Dim I As Integer = 0
		Dim iXPos As Integer
		Dim chText As Char() = Me.Text.ToCharArray
		' Clamped copy, so painting never changes the SegmentWidth property.
		Dim iLEDWidth As Integer = m_iLEDWidth

		' The allowed thickness grows with segment length: a height of 30 falls to the "> 29"
		' branch and is limited to 4..12, while the default height of 12 allows 2..4.
		If m_iLEDHeight > 59 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 26 Then iLEDWidth = 26

		ElseIf m_iLEDHeight > 54 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 24 Then iLEDWidth = 24

		ElseIf m_iLEDHeight > 49 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 22 Then iLEDWidth = 22

		ElseIf m_iLEDHeight > 46 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 20 Then iLEDWidth = 20

		ElseIf m_iLEDHeight > 44 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 18 Then iLEDWidth = 18

		ElseIf m_iLEDHeight > 39 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 16 Then iLEDWidth = 16

		ElseIf m_iLEDHeight > 34 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 14 Then iLEDWidth = 14

		ElseIf m_iLEDHeight > 29 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 12 Then iLEDWidth = 12

		ElseIf m_iLEDHeight > 24 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 10 Then iLEDWidth = 10

		ElseIf m_iLEDHeight > 19 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 8 Then iLEDWidth = 8

		ElseIf m_iLEDHeight > 14 Then
			If iLEDWidth < 4 Then iLEDWidth = 4
			If iLEDWidth > 6 Then iLEDWidth = 6

		ElseIf m_iLEDHeight > 8 Then
			If iLEDWidth < 2 Then iLEDWidth = 2
			If iLEDWidth > 4 Then iLEDWidth = 4

		ElseIf m_iLEDHeight < 9 Then
			iLEDWidth = 2

		End If

		iXPos = 0
		Do While I <= chText.Length - 1
			If I > 0 Then
				' Each glyph advances by length + 2×thickness + 2; the defaults give 12 + 8 + 2 =
				' 22 pixels.
				iXPos = iXPos + m_iLEDHeight + iLEDWidth * 2 + 2
				' A colon is narrow: with height 12 this subtracts 8 + 2, so the next character
				' starts only 12 pixels later.
				If chText(I - 1) = ":" Then iXPos = iXPos - (m_iLEDHeight * 2 / 3) - 2
				' After a period or comma the whole advance is removed, so the next character
				' shares the dot's cell and the dot sits in the gap to its left.
				If chText(I - 1) = "." Or chText(I - 1) = "," Then iXPos = iXPos - (m_iLEDHeight + iLEDWidth * 2 + 2)
			End If
			' While blinking and in the off phase, all segments are drawn in ColorOFF, so the text
			' disappears against the unlit pattern.
			If (Me.Timer1.Enabled And m_bFlashSync) Then
				DrawChar(chText(I), e.Graphics, iXPos, 0, iLEDWidth, m_iLEDHeight, m_colorOFF)
			Else
				DrawChar(chText(I), e.Graphics, iXPos, 0, iLEDWidth, m_iLEDHeight)
			End If
			I += 1
		Loop

		' Fits the control to the painted text. For a single "8" with defaults, the width is 0 +
		' 12 + 4 + 5 = 21 and the height is 24 + 4 + 7 = 35. Empty text skips resizing.
		If m_bAutoSize And Text <> "" Then
			' A differing size causes a resize and another paint; on that pass the sizes match and
			' nothing is assigned.
			If Me.Width <> iXPos + m_iLEDHeight + iLEDWidth + 5 Then
				Me.Width = iXPos + m_iLEDHeight + iLEDWidth + 5
			End If
			If Me.Height <> (m_iLEDHeight * 2) + iLEDWidth + 7 Then
				Me.Height = (m_iLEDHeight * 2) + iLEDWidth + 7
			End If
		End If
	End Sub

	''' <summary>
	''' Repaints on every TextChanged notification, not only through the overridden Text setter.
	''' </summary>
	Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
		MyBase.OnTextChanged(e)
		Me.Invalidate()
	End Sub

	Private m_bFlashSync As Boolean

	''' <summary>
	''' Toggles the blink phase that OnPaint reads; this has no effect unless the timer is enabled.
	''' </summary>
	Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
		m_bFlashSync = Not m_bFlashSync
		Me.Invalidate()
	End Sub

	#Region "Dibujo de caracteres"

	''' <summary>
	''' Normal drawing, with lit segments in ColorON.
	''' </summary>
	Private Sub DrawChar(ByVal sChar As Char, ByRef g As Graphics, ByVal xBase As Integer, ByVal yBase As Integer, ByVal wBase As Integer, ByVal hBase As Integer)
		DrawChar(sChar, g, xBase, yBase, wBase, hBase, m_clrLED)
	End Sub

	''' <summary>
	''' Layout: vertical segments sit at x+1 (left) and x+3+h (right), and horizontal ones at y+1,
	''' y+3+h and y+5+2h. Punctuation is drawn as a special shape and returns early.
	''' </summary>
	Private Sub DrawChar(ByVal sChar As Char, ByRef g As Graphics, ByVal xBase As Integer, ByVal yBase As Integer, ByVal wBase As Integer, ByVal hBase As Integer, ByVal colControl As Color)
		If sChar = ":" Then
			DrawColon(g, colControl, xBase + 1, yBase + 2 + wBase / 2, wBase, hBase)
			Exit Sub
		End If
		If sChar = "-" Then
			DrawMinus(g, colControl, xBase + 1, yBase + 2 + wBase / 2, wBase, hBase)
			Exit Sub
		End If
		If sChar = "+" Then
			DrawPlus(g, colControl, xBase + 1, yBase + 2 + wBase / 2, wBase, hBase)
			Exit Sub
		End If
		If sChar = "." Then
			DrawHighComma(g, colControl, xBase + 1, yBase + 2 + wBase / 2, wBase, hBase)
			Exit Sub
		End If
		If sChar = "," Then
			DrawLowComma(g, colControl, xBase + 1, yBase + 2 + wBase / 2, wBase, hBase)
			Exit Sub
		End If

		' Any character not listed, such as a space, shows all seven segments in the off colour.
		Dim c As Color = m_colorOFF
		Select Case sChar
			' Upper-left vertical. Each letter's lower-case form appears beside its upper-case
			' form in every list, so case never changes the shape.
			Case "0", "4", "5", "6", "8", "9", "A", "B", "C", "E", "F", "G", "H", "L", "P", "S", "T", "X", "a", "b", "c", "e", "f", "g", "h", "l", "p", "s", "t", "x"
				c = colControl
		End Select
		DrawSegment(g, c, xBase + 1, yBase + 2 + wBase / 2, wBase, hBase)

		c = m_colorOFF
		Select Case sChar
			Case "0", "2", "6", "8", "A", "B", "C", "D", "E", "F", "G", "H", "I", "L", "N", "O", "P", "R", "T", "U", "X", "a", "b", "c", "d", "e", "f", "g", "h", "i", "l", "n", "o", "p", "r", "t", "u", "x"
				c = colControl
		End Select
		' Lower-left vertical.
		DrawSegment(g, c, xBase + 1, yBase + 4 + wBase / 2 + hBase, wBase, hBase)

		c = m_colorOFF
		Select Case sChar
			Case "0", "1", "2", "3", "4", "7", "8", "9", "A", "D", "P", "X", "a", "d", "p", "x"
				c = colControl
		End Select
		' Upper-right vertical.
		DrawSegment(g, c, xBase + 3 + hBase, yBase + 2 + wBase / 2, wBase, hBase)

		c = m_colorOFF
		Select Case sChar
			Case "0", "1", "3", "4", "5", "6", "7", "8", "9", "A", "B", "D", "G", "H", "N", "O", "S", "U", "X", "a", "b", "d", "g", "h", "n", "o", "s", "u", "x"
				c = colControl
		End Select
		' Lower-right vertical.
		DrawSegment(g, c, xBase + 3 + hBase, yBase + 4 + wBase / 2 + hBase, wBase, hBase)

		c = m_colorOFF
		Select Case sChar
			Case "0", "2", "3", "5", "6", "7", "8", "9", "A", "C", "E", "F", "G", "P", "S", "T", "a", "c", "e", "f", "g", "p", "s", "t"
				c = colControl
		End Select
		' Top horizontal. The length and thickness arguments are swapped, so DrawSegment takes its
		' wide-shape branch.
		DrawSegment(g, c, xBase + 2 + wBase / 2, yBase + 1, hBase, wBase)

		c = m_colorOFF
		Select Case sChar
			Case "2", "3", "4", "5", "6", "8", "9", "A", "B", "D", "E", "F", "H", "N", "O", "P", "R", "S", "X", "a", "b", "d", "e", "f", "h", "n", "o", "p", "r", "s", "x"
				c = colControl
		End Select
		' Middle horizontal.
		DrawSegment(g, c, xBase + 2 + wBase / 2, yBase + 3 + hBase, hBase, wBase)

		c = m_colorOFF
		Select Case sChar
			Case "0", "2", "3", "5", "6", "8", "9", "B", "C", "D", "E", "G", "L", "O", "S", "U", "b", "c", "d", "e", "g", "l", "o", "s", "u"
				c = colControl
		End Select
		' Bottom horizontal.
		DrawSegment(g, c, xBase + 2 + wBase / 2, yBase + 5 + hBase * 2, hBase, wBase)
	End Sub

	Private Sub DrawSegment(ByRef g As Graphics, ByVal colControl As Color, ByVal xBase As Integer, ByVal yBase As Integer, ByVal wBase As Integer, ByVal hBase As Integer)
		Dim p(5) As Point, pen As Pen = New Pen(colControl), brush As Brush = pen.Brush
		' A tall box gives a hexagon pointed at top and bottom. With thickness 4 and length 12 the
		' points are (x,y+2), (x+2,y), (x+4,y+2), (x+4,y+10), (x+2,y+12) and (x,y+10).
		If (hBase >= wBase) Then
			p(0) = New Point(xBase, yBase + CInt(wBase / 2))
			p(1) = New Point(xBase + CInt(wBase / 2), yBase)
			p(2) = New Point(xBase + wBase, yBase + CInt(wBase / 2))
			p(3) = New Point(xBase + wBase, yBase + hBase - CInt(wBase / 2))
			p(4) = New Point(xBase + CInt(wBase / 2), yBase + hBase)
			p(5) = New Point(xBase, yBase + hBase - CInt(wBase / 2))
		Else
			' A wide box gives a hexagon pointed at its left and right ends.
			p(0) = New Point(xBase, yBase + CInt(hBase / 2))
			p(1) = New Point(xBase + CInt(hBase / 2), yBase)
			p(2) = New Point(xBase + wBase - CInt(hBase / 2), yBase)
			p(3) = New Point(xBase + wBase, yBase + CInt(hBase / 2))
			p(4) = New Point(xBase + wBase - CInt(hBase / 2), yBase + hBase)
			p(5) = New Point(xBase + CInt(hBase / 2), yBase + hBase)
		End If
		' Outlining and then filling the same points paints the border pixels as well as the
		' interior in one colour.
		g.DrawPolygon(pen, p)
		g.FillPolygon(brush, p)
		brush.Dispose()
		pen.Dispose()
	End Sub

	Private Sub DrawColon(ByRef g As Graphics, ByVal colControl As Color, ByVal xBase As Integer, ByVal yBase As Integer, ByVal wBase As Integer, ByVal hBase As Integer)
		Dim p(3) As Point, pen As Pen = New Pen(colControl), brush As Brush = pen.Brush

		' Two diamonds, one in each half. With h=12, w=4 and y=4, x shifts by 3, the first dot is
		' at y=10 and the second at y=22.
		xBase = xBase + CInt(hBase / 6) + 1
		yBase = yBase + hBase - CInt(hBase / 2)
		p(0) = New Point(xBase, yBase + CInt(wBase / 2))
		p(1) = New Point(xBase + CInt(wBase / 2), yBase)
		p(2) = New Point(xBase + wBase, yBase + wBase - CInt(wBase / 2))
		p(3) = New Point(xBase + CInt(wBase / 2), yBase + wBase)
		g.DrawPolygon(pen, p)
		g.FillPolygon(brush, p)
		' The second dot sits one full segment length below the first.
		yBase = yBase + 2 * CInt(hBase / 2)
		p(0) = New Point(xBase, yBase + CInt(wBase / 2))
		p(1) = New Point(xBase + CInt(wBase / 2), yBase)
		p(2) = New Point(xBase + wBase, yBase + wBase - CInt(wBase / 2))
		p(3) = New Point(xBase + CInt(wBase / 2), yBase + wBase)
		g.DrawPolygon(pen, p)
		g.FillPolygon(brush, p)
		brush.Dispose()
		pen.Dispose()
	End Sub

	Private Sub DrawPlus(ByRef g As Graphics, ByVal colControl As Color, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
		Dim p(3) As Point, pen As Pen = New Pen(colControl), brush As Brush = pen.Brush
		' An odd length is trimmed to even, because CInt rounds halves to even, which would push
		' the bars off centre. For example, 15/2 gives 8.
		If (CInt(h / 2) <> h / 2) Then h = h - 1
		y = y + h - CInt(w / 2)
		p(0) = New Point(x + CInt(w / 2), y)
		p(1) = New Point(x + h + CInt(w / 2), y)
		p(2) = New Point(x + h + CInt(w / 2), y + w)
		p(3) = New Point(x + CInt(w / 2), y + w)
		g.DrawPolygon(pen, p)
		g.FillPolygon(brush, p)
		' The vertical bar is shifted half a length so its centre lands on the horizontal bar's
		' centre: with h=12 both centres are at x+8, y+16.
		x = x + CInt(h / 2)
		y = y - CInt(h / 2)
		p(0) = New Point(x, y + CInt(w / 2))
		p(1) = New Point(x + w, y + CInt(w / 2))
		p(2) = New Point(x + w, y + h + CInt(w / 2))
		p(3) = New Point(x, y + h + CInt(w / 2))
		g.DrawPolygon(pen, p)
		g.FillPolygon(brush, p)
		brush.Dispose()
		pen.Dispose()
	End Sub

	Private Sub DrawMinus(ByRef g As Graphics, ByVal colControl As Color, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
		Dim p(5) As Point, pen As Pen = New Pen(colControl), brush As Brush = pen.Brush
		' Two corners are repeated, so these six points outline the same rectangle as the
		' horizontal bar of the plus sign.
		y = y + h - CInt(w / 2)
		p(0) = New Point(x + CInt(w / 2), y)
		p(1) = New Point(x + CInt(w / 2), y)
		p(2) = New Point(x + h + CInt(w / 2), y)
		p(3) = New Point(x + h + CInt(w / 2), y)
		p(4) = New Point(x + h + CInt(w / 2), y + w)
		p(5) = New Point(x + CInt(w / 2), y + w)
		g.DrawPolygon(pen, p)
		g.FillPolygon(brush, p)
		brush.Dispose()
		pen.Dispose()
	End Sub

	Private Sub DrawHighComma(ByRef g As Graphics, ByVal colControl As Color, ByVal xBase As Integer, ByVal yBase As Integer, ByVal wBase As Integer, ByVal hBase As Integer)
		Dim p(3) As Point, pen As Pen = New Pen(colControl), brush As Brush = pen.Brush

		xBase = xBase - wBase
		' Places the diamond near the bottom segment, one thickness left of the cell. With h=12
		' and yBase=4, the top is 4 + 22.8 + 4, converted to 31.
		yBase = yBase + hBase * 1.9 + 4
		p(0) = New Point(xBase, yBase + CInt(wBase / 2))
		p(1) = New Point(xBase + CInt(wBase / 2), yBase)
		p(2) = New Point(xBase + wBase, yBase + wBase - CInt(wBase / 2))
		p(3) = New Point(xBase + CInt(wBase / 2), yBase + wBase)
		g.DrawPolygon(pen, p)
		g.FillPolygon(brush, p)
		brush.Dispose()
		pen.Dispose()

	End Sub

	Private Sub DrawLowComma(ByRef g As Graphics, ByVal colControl As Color, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
		Dim p(3) As Point, pen As Pen = New Pen(colControl), brush As Brush = pen.Brush
		x = x - w
		y = y + h * 1.9 + 4
		p(0) = New Point(x, y + CInt(w / 2))
		p(1) = New Point(x + CInt(w / 2), y)
		p(2) = New Point(x + w, y + w - CInt(w / 2))
		' Unlike the point drawn for ".", the last corner is at x rather than x+w/2, which gives
		' the shape a tail at its lower left.
		p(3) = New Point(x, y + w)
		g.DrawPolygon(pen, p)
		g.FillPolygon(brush, p)
		brush.Dispose()
		pen.Dispose()
	End Sub

	#End Region

End Class
