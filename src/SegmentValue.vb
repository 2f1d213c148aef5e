''' <summary>
''' Shows a value as text formatted by a mask. Setting Value, ValueTypeCode, Mask or Text stores the
''' new setting and then calls CalculateTextValueAndInvalidate, which rebuilds the base Text. It
''' converts the stored value to the type named by the TypeCode and formats it with Mask. If no
''' TypeCode has been set, it is taken from the first non-null value.
''' </summary>
Public Class SegmentValue

    'True value of Value property.
    Private m_oValue As Object
    'True value of Mask property.
    Private m_sMask As String
    'True value of ValueTypeCode property.
    Private m_tcValueTypeCode As TypeCode
    'Default Constructor
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Value to display.
    Public Property Value() As Object
        Get
            Return m_oValue
        End Get
        Set(ByVal Value As Object)
            m_oValue = Value
            CalculateTextValueAndInvalidate()
        End Set
    End Property

    'TypeCode of value to be displayed.
    Public Property ValueTypeCode() As System.TypeCode
        Get
            Return m_tcValueTypeCode
        End Get
        Set(ByVal Value As System.TypeCode)
            ' Setting Empty here lets the next recalculation infer the type code again from the
            ' current value.
            m_tcValueTypeCode = Value
            CalculateTextValueAndInvalidate()
        End Set
    End Property

    'It determines how to transform the value in text.
    Public Property Mask() As String
        Get
            Return m_sMask
        End Get
        Set(ByVal Value As String)
            m_sMask = Value
            CalculateTextValueAndInvalidate()
        End Set
    End Property

    'Override of Text property.
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' The recalculation that follows replaces this text with the formatted value for every
            ' handled type code, so a direct assignment only survives the Case Else path.
            MyBase.Text = Value
            CalculateTextValueAndInvalidate()
        End Set
    End Property

    Private Sub CalculateTextValueAndInvalidate()
        ' Inference happens only while the code is Empty, so once it is fixed, later values of
        ' other types are converted to the first type. For example, Value = 5 fixes Int32, and a
        ' later Value = 2.7 is shown as 3.
        If m_tcValueTypeCode = TypeCode.Empty And m_oValue IsNot Nothing Then
            m_tcValueTypeCode = System.Type.GetTypeCode(m_oValue.GetType())
        End If
        Dim o As Object
        Try
            Select Case m_tcValueTypeCode
                Case TypeCode.Empty
                    ' With no value and no type code, a single space is formatted with the mask.
                    MyBase.Text = Format(" ", m_sMask)
                Case TypeCode.Boolean
                    o = CBool(m_oValue)
                    ' Booleans ignore the mask and always show lowercase "true" or "false".
                    If o Then
                        MyBase.Text = "true"
                    Else
                        MyBase.Text = "false"
                    End If
                Case TypeCode.Byte
                    o = CByte(m_oValue)
                    If ((Mid(m_sMask, 1, 1) = "+") And o < 0) Then
                        MyBase.Text = Format(o, Mid(m_sMask, 2))
                    Else
                        MyBase.Text = Format(o, m_sMask)
                    End If
                Case TypeCode.Char
                    o = CChar(m_oValue)
                    MyBase.Text = Format(o, m_sMask)
                Case TypeCode.DateTime
                    o = CDate(m_oValue)
                    MyBase.Text = Format(o, m_sMask)
                Case TypeCode.DBNull
                    ' DBNull shows an underscore whatever the mask is.
                    MyBase.Text = "_"
                ' UInt64 is read as Decimal, because its range goes past Long.
                Case TypeCode.Decimal, TypeCode.UInt64
                    o = CDec(m_oValue)
                    ' A mask starting with "+" is meant for signed output. For a negative value
                    ' the "+" is dropped, so with "+0.00", -3.5 gives "-3.50". Otherwise the full
                    ' mask is used, and 3.5 gives "+3.50".
                    If ((Mid(m_sMask, 1, 1) = "+") And o < 0) Then
                        MyBase.Text = Format(o, Mid(m_sMask, 2))
                    Else
                        MyBase.Text = Format(o, m_sMask)
                    End If
                Case TypeCode.Double
                    o = CDbl(m_oValue)
                    If ((Mid(m_sMask, 1, 1) = "+") And o < 0) Then
                        MyBase.Text = Format(o, Mid(m_sMask, 2))
                    Else
                        MyBase.Text = Format(o, m_sMask)
                    End If
                Case TypeCode.Int16
                    o = CShort(m_oValue)
                    If ((Mid(m_sMask, 1, 1) = "+") And o < 0) Then
                        MyBase.Text = Format(o, Mid(m_sMask, 2))
                    Else
                        MyBase.Text = Format(o, m_sMask)
                    End If
                ' UInt16 and SByte fit in Integer, and UInt32 (below) fits in Long, so they share
                ' these branches.
                Case TypeCode.Int32, TypeCode.UInt16, TypeCode.SByte
                    o = CInt(m_oValue)
                    If ((Mid(m_sMask, 1, 1) = "+") And o < 0) Then
                        MyBase.Text = Format(o, Mid(m_sMask, 2))
                    Else
                        MyBase.Text = Format(o, m_sMask)
                    End If
                Case TypeCode.Int64, TypeCode.UInt32
                    o = CLng(m_oValue)
                    If ((Mid(m_sMask, 1, 1) = "+") And o < 0) Then
                        MyBase.Text = Format(o, Mid(m_sMask, 2))
                    Else
                        MyBase.Text = Format(o, m_sMask)
                    End If
                Case TypeCode.Object
                    MyBase.Text = Format(m_oValue, m_sMask)
                Case TypeCode.Single
                    o = CSng(m_oValue)
                    If ((Mid(m_sMask, 1, 1) = "+") And o < 0) Then
                        MyBase.Text = Format(o, Mid(m_sMask, 2))
                    Else
                        MyBase.Text = Format(o, m_sMask)
                    End If
                Case TypeCode.String
                    o = CStr(m_oValue)
                    MyBase.Text = Format(o, m_sMask)
                Case Else
                    ' Every named TypeCode member has a case above, so this branch is reached only
                    ' for a numeric code outside them. Text then keeps its previous content.
                    Invalidate()
                    Exit Sub
            End Select
        Catch ex As Exception
            ' Any conversion or formatting failure, such as a non-numeric string under Int32,
            ' shows "Err" instead of throwing.
            MyBase.Text = "Err"
        End Try
    End Sub
End Class
