Public Class SegmentValueTests

	<Fact>
	Public Sub FormatsNumbersByMaskAndKeepsTheFirstType()
		Dim v As New SegmentValue()
		v.Mask = "+0.00"
		v.Value = 3.5
		Assert.Equal("+3.50", v.Text)
		v.Value = -3.5
		Assert.Equal("-3.50", v.Text)
		' The first Value is an Integer, so 2.6 is converted to 3.
		v = New SegmentValue()
		v.Mask = "0.00"
		v.Value = 7
		v.Value = 2.6
		Assert.Equal(TypeCode.Int32, v.ValueTypeCode)
		Assert.Equal("3.00", v.Text)
	End Sub

	<Fact>
	Public Sub ShowsOtherTypes()
		Assert.Equal(" ", New SegmentValue().Text)
		Dim v As New SegmentValue()
		v.Value = True
		Assert.Equal("true", v.Text)
		v.Value = False
		Assert.Equal("false", v.Text)
		v = New SegmentValue()
		v.Mask = "yyyy-MM-dd"
		v.Value = New DateTime(2026, 12, 16)
		Assert.Equal("2026-12-16", v.Text)
		v = New SegmentValue()
		v.Value = DBNull.Value
		Assert.Equal("_", v.Text)
		v = New SegmentValue()
		v.Value = 5
		v.Value = "abc"
		Assert.Equal("Err", v.Text)
		' Any other value, such as a TimeSpan, goes to Format with the mask (Mono's Format cannot
		' format it, so there it shows "Err"), and is not dropped as a blank.
		v = New SegmentValue()
		v.Mask = "c"
		v.Value = New TimeSpan(1, 2, 3)
		Dim sExpected As String = "Err"
		Try
			sExpected = Format(v.Value, v.Mask)
		Catch ex As InvalidCastException
		End Try
		Assert.Equal(sExpected, v.Text)
	End Sub

	<Fact>
	Public Sub PlusMaskIsDroppedForNegativesOfEveryNumericType()
		For Each o As Object In New Object() {-3D, CShort(-3), -3, -3L, -3.0F, CSByte(-3)}
			Dim v As New SegmentValue()
			v.Mask = "+0"
			v.Value = o
			Assert.Equal("-3", v.Text)
		Next
		For Each o As Object In New Object() {CByte(3), CUShort(3), CUInt(3), CULng(3)}
			Dim v As New SegmentValue()
			v.Mask = "+0"
			v.Value = o
			Assert.Equal("+3", v.Text)
		Next
	End Sub

	<Fact>
	Public Sub TextIsReplacedUnlessTheTypeCodeIsOutsideTheEnum()
		Dim v As New SegmentValue()
		v.Value = 5
		v.Text = "12"
		Assert.Equal("5", v.Text)
		v.ValueTypeCode = CType(99, TypeCode)
		v.Text = "12"
		Assert.Equal("12", v.Text)
	End Sub

End Class
