Namespace Driver.Cosem
    Public Class OctetString : Inherits SubPDU

#Region " Constructors "

        ''' <summary>
        ''' Every constructor creates this list, so it is never Nothing afterwards.
        ''' </summary>
        Protected mValue As List(Of Byte)


        Public Sub New()
            MyBase.New(SubPduType.OctetString)
            mValue = New List(Of Byte)
        End Sub

        Public Sub New(ByVal bytes As Byte())
            MyBase.New(SubPduType.OctetString)
            mValue = New List(Of Byte)
            mValue.AddRange(bytes)
        End Sub

        ''' <summary>
        ''' Decodes a length prefix, copies that many following bytes and removes them from the
        ''' caller's list. If fewer bytes remain than the prefix states, GetRange throws.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(SubPduType.OctetString)
            mValue = New List(Of Byte)
            Dim numBytes As Integer = DecodeVarLengthUnsignedInteger(bytes)
            mValue.AddRange(bytes.GetRange(0, numBytes))
            bytes.RemoveRange(0, numBytes)
        End Sub

        ''' <summary>
        ''' No prefix is read here; the caller supplies the count, and exactly that many bytes are
        ''' taken and removed.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte), ByVal numBytes As Integer)
            MyBase.New(SubPduType.OctetString)
            mValue = New List(Of Byte)
            Dim len As Integer = numBytes
            mValue.AddRange(bytes.GetRange(0, numBytes))
            bytes.RemoveRange(0, len)
        End Sub

        ''' <summary>
        ''' mValue has to exist before the ValueString setter runs, because that setter clears and
        ''' refills it.
        ''' </summary>
        Public Sub New(valueString As String)
            MyBase.New(SubPduType.OctetString)
            mValue = New List(Of Byte)
            Me.ValueString = valueString
        End Sub


#End Region

#Region " Properties "

        <System.Xml.Serialization.XmlIgnore()>
        Public Overloads Property Value() As Byte()
            Get
                ' Returns a copy, so changing the returned array does not change the stored bytes.
                Return mValue.ToArray
            End Get
            Set(value() As Byte)
                ' Refills the same list instance rather than replacing it.
                mValue.Clear()
                mValue.AddRange(value)
            End Set
        End Property

        Public Overridable Overloads Property ValueString() As String
            Get
                Return ByteArrayToHexStr(Value)
            End Get
            Set(value As String)
                Me.Value = HexStrToByteArray(value)
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnore()>
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim res As New List(Of Byte)
                If mValue IsNot Nothing Then
                    ' Count prefix, then the raw bytes. For example, three bytes encode as the
                    ' prefix for 3 followed by those three bytes.
                    res.AddRange(EncodeVarLengthUnsignedInteger(mValue.Count))
                    res.AddRange(mValue)
                End If
                Return res
            End Get
        End Property

#End Region

#Region " Methods "

        Public Overrides Function ToString() As String
            ' BitConverter gives dash-separated uppercase hex, for example "01-0A-FF".
            Return BitConverter.ToString(Value)
        End Function

        Public Function ToStringDec() As String
            Return ByteArrayToDecStr(Value)
        End Function

        Public Sub FromStringDec(s As String)
            mValue.Clear()
            mValue.AddRange(DecStrToByteArray(s))
        End Sub

        Public Function ObisNotation() As String
            Return ByteArrayToObisNotation(Value)
        End Function

        Public Overrides Function GetValue() As Object
            Return mValue.ToArray
        End Function

#End Region

#Region " Operators "

        ''' <summary>
        ''' Two instances are equal when their dashed hex text matches, that is, when they hold the
        ''' same bytes. Both operands must be non-Nothing, because ToString is called on each.
        ''' </summary>
        Public Shared Operator =(ByVal h1 As OctetString, ByVal h2 As OctetString) As Boolean
            Return h1.ToString = h2.ToString
        End Operator

        Public Shared Operator <>(ByVal h1 As OctetString, ByVal h2 As OctetString) As Boolean
            Return h1.ToString <> h2.ToString
        End Operator

#End Region

        Public Overrides ReadOnly Property ValueToString As String
            Get
                ' Exactly 12 bytes are tried as a date-time through TypeDateTime on a copy of the
                ' bytes. A date of 1 January 2000 shows only the time with milliseconds; any other
                ' date shows the short date as well. If decoding throws, or the length is not 12,
                ' the hex text is returned instead.
                If mValue.Count = 12 Then
                    Try
                        Dim b As New List(Of Byte)
                        b.AddRange(mValue)
                        Dim dt As New TypeDateTime(b)
                        Dim adesso As DateTime = dt.Value
                        If adesso.Year = 2000 AndAlso adesso.Month = 1 AndAlso adesso.Day = 1 Then
                            Return adesso.ToLongTimeString & "." & adesso.Millisecond.ToString("000")
                        Else
                            Return adesso.ToShortDateString & " " & adesso.ToLongTimeString & "." & adesso.Millisecond.ToString("000")
                        End If
                    Catch ex As Exception
                        Return ValueString
                    End Try
                Else
                    Return ValueString
                End If
            End Get
        End Property

    End Class
End Namespace
