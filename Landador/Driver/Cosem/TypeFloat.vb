' Defines the fixed-size numeric and boolean sub-PDU value types plus ObjectName. Every class has
' the same shape: the parameterless constructor tags the base with the type code, a value
' constructor sets the field, and a byte-list constructor decodes from the front of the caller's
' list. That constructor then removes exactly the bytes it used, so elements can be parsed one
' after another from a single shared list. Bytes returns the matching wire form with the most
' significant byte first, and ObjectName reuses the 16-bit unsigned layout under its own type
' code.
Imports Landador.Extensions.Extensions
Namespace Driver.Cosem
  Public Class TypeFloat64
    Inherits SubPDU

    Protected mValue As Double

    Public Property Value As Double
      Get
        Return mValue
      End Get
      Set(ByVal value As Double)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeFloat64)
    End Sub
    Public Sub New(value As Double)
      Me.New()
      mValue = value
    End Sub
    Public Sub New(bytes As List(Of Byte))
      Me.New()
      ' The length is checked before anything is read or removed, so a short list is left intact
      ' and the exception message carries its bytes as hex.
      If bytes.Count < 8 Then Throw New Exception($"TypeFloat64 - to few bytes: {BitConverter.ToString(bytes.ToArray)}")
      Dim bytesArr As Byte() = bytes.GetRange(0, 8).ToArray
      ' BitConverter works in machine byte order, and the wire order is most significant first, so
      ' the copy is reversed on a little-endian host. For example, 3F F0 00 00 00 00 00 00 decodes
      ' to 1.0.
      Array.Reverse(bytesArr)
      mValue = BitConverter.ToDouble(bytesArr, 0)
      ' The bytes are consumed only after the value has been decoded.
      bytes.RemoveRange(0, 8)
    End Sub

    Public Overrides ReadOnly Property Bytes As List(Of Byte)
      Get
        Dim result As New List(Of Byte)
        Dim arr As Byte() = BitConverter.GetBytes(mValue)
        ' This is the mirror of the decode step: 1.0 is emitted as 3F F0 00 00 00 00 00 00 on a
        ' little-endian host.
        Array.Reverse(arr)
        result.AddRange(arr)
        Return result
      End Get
    End Property
    Public Overrides Function ToString() As String
      Return mValue.ToString
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
  End Class

  Public Class TypeFloat32
    Inherits SubPDU

    Protected mValue As Single

    Public Property Value As Single
      Get
        Return mValue
      End Get
      Set(ByVal value As Single)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeFloat32)
    End Sub
    Public Sub New(value As Single)
      Me.New()
      mValue = value
    End Sub
    Public Sub New(bytes As List(Of Byte))
      Me.New()
      ' Same scheme as the 64-bit float, but with four bytes. For example, 3F 80 00 00 decodes to
      ' 1.0 on a little-endian host.
      If bytes.Count < 4 Then Throw New Exception($"TypeFloat32 - to few bytes: {BitConverter.ToString(bytes.ToArray)}")
      Dim bytesArr As Byte() = bytes.GetRange(0, 4).ToArray
      Array.Reverse(bytesArr)
      mValue = BitConverter.ToSingle(bytesArr, 0)
      bytes.RemoveRange(0, 4)
    End Sub

    Public Overrides ReadOnly Property Bytes As List(Of Byte)
      Get
        Dim result As New List(Of Byte)
        Dim arr As Byte() = BitConverter.GetBytes(mValue)
        ' The reversal gives most-significant-first order, the same order the list constructor
        ' expects.
        Array.Reverse(arr)
        result.AddRange(arr)
        Return result
      End Get
    End Property
    Public Overrides Function ToString() As String
      Return mValue.ToString
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
  End Class

  Public Class TypeUnsigned64
    Inherits SubPDU

    Protected mValue As ULong

    Public Property Value As ULong
      Get
        Return mValue
      End Get
      Set(ByVal value As ULong)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeUnsigned64)
    End Sub
    Public Sub New(value As ULong)
      Me.New()
      mValue = value
    End Sub
    Public Sub New(bytes As List(Of Byte))
      Me.New()
      ' Eight bytes are required. A shorter list throws and is left unchanged.
      If bytes.Count < 8 Then Throw New Exception($"TypeUnsigned64 - to few bytes: {BitConverter.ToString(bytes.ToArray)}")
      Dim bytesArr As Byte() = bytes.GetRange(0, 8).ToArray
      Array.Reverse(bytesArr)
      mValue = BitConverter.ToUInt64(bytesArr, 0)
      bytes.RemoveRange(0, 8)
    End Sub

    Public Overrides ReadOnly Property Bytes As List(Of Byte)
      Get
        Dim result As New List(Of Byte)
        Dim arr As Byte() = BitConverter.GetBytes(mValue)
        Array.Reverse(arr)
        result.AddRange(arr)
        Return result
      End Get
    End Property
    Public Overrides Function ToString() As String
      ' Shows the decimal value followed by the value padded to 16 hex digits, so 255 prints as
      ' "255 (00000000000000FF)".
      Return $"{mValue.ToString} ({mValue.ToString("X16")})"
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
  End Class

  Public Class TypeInteger64
    Inherits SubPDU

    Protected mValue As Long

    Public Property Value As Long
      Get
        Return mValue
      End Get
      Set(ByVal value As Long)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeInteger64)
    End Sub
    Public Sub New(value As Long)
      Me.New()
      mValue = value
    End Sub
    Public Sub New(bytes As List(Of Byte))
      Me.New()
      If bytes.Count < 8 Then Throw New Exception($"TypeInteger64 - to few bytes: {BitConverter.ToString(bytes.ToArray)}")
      Dim bytesArr As Byte() = bytes.GetRange(0, 8).ToArray
      Array.Reverse(bytesArr)
      ' The sign comes from the top bit of the first wire byte, so eight FF bytes decode to -1.
      mValue = BitConverter.ToInt64(bytesArr, 0)
      bytes.RemoveRange(0, 8)
    End Sub

    Public Overrides ReadOnly Property Bytes As List(Of Byte)
      Get
        Dim result As New List(Of Byte)
        Dim arr As Byte() = BitConverter.GetBytes(mValue)
        Array.Reverse(arr)
        result.AddRange(arr)
        Return result
      End Get
    End Property
    Public Overrides Function ToString() As String
      ' Negative values show their two's-complement hex, so -1 prints as "-1 (FFFFFFFFFFFFFFFF)".
      Return $"{mValue.ToString} ({mValue.ToString("X16")})"
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
  End Class

  Public Class TypeUnsigned32
    Inherits SubPDU

    Protected mValue As UInt32

		Public Property Value As UInt32
      Get
        Return mValue
      End Get
      Set(ByVal value As UInt32)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeUnsigned32)
    End Sub
    Public Sub New(value As UInt32)
      Me.New()
      mValue = value
		End Sub
		Public Sub New(bytes As List(Of Byte))
			Me.New()
			' This branch applies only when the whole list is exactly one byte long. {07} yields 7
			' and empties the list, while {00, 07} still reaches the length check below and
			' throws.
			If bytes.Count = 1 Then
				'hack retro
				mValue = bytes(0)
				bytes.RemoveAt(0)
				Exit Sub
			End If
			If bytes.Count < 4 Then Throw New Exception($"TypeUnsigned32 - to few bytes: {BitConverter.ToString(bytes.ToArray)}")
			' bytes(0..1) and bytes(2..3) are paired into two 16-bit halves. The pair built from
			' bytes(0..1) is passed second, and bytes(0) is the position where Bytes writes the
			' high half's high byte.
			mValue = Utils.Converter.Shorts_To_UInteger(Utils.Converter.Bytes_To_Short(bytes(3), bytes(2)), Utils.Converter.Bytes_To_Short(bytes(1), bytes(0)))
			bytes.RemoveRange(0, 4)
		End Sub

		Public Overrides ReadOnly Property Bytes As List(Of Byte)
			Get
				' The bytes are written as high half's high byte, high half's low byte, low half's
				' high byte, low half's low byte. This is the four-byte form the list constructor
				' reads back.
				Return New List(Of Byte) From {mValue.HiShort.HiByte, mValue.HiShort.LoByte, mValue.LoShort.HiByte, mValue.LoShort.LoByte}
			End Get
		End Property
		Public Overrides Function ToString() As String
      Return $"{mValue.ToString} ({mValue.ToString("X8")})"
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
	End Class

	Public Class TypeInteger32
		Inherits SubPDU

		Protected mValue As Int32

		Public Property Value As Int32
			Get
				Return mValue
			End Get
			Set(ByVal value As Int32)
				mValue = value
			End Set
		End Property

		Public Sub New()
			MyBase.new(SubPduType.TypeInteger32)
		End Sub
		Public Sub New(value As Int32)
			Me.New()
			mValue = value
		End Sub
		Public Sub New(bytes As List(Of Byte))
			Me.New()
			' Unlike the unsigned 32-bit type, there is no single-byte shortcut here: any list
			' shorter than four bytes throws.
			If bytes.Count < 4 Then Throw New Exception($"TypeInteger32 - to few bytes: {BitConverter.ToString(bytes.ToArray)}")
			mValue = Utils.Converter.Shorts_To_Integer(Utils.Converter.Bytes_To_Short(bytes(3), bytes(2)), Utils.Converter.Bytes_To_Short(bytes(1), bytes(0)))
			bytes.RemoveRange(0, 4)
		End Sub

		Public Overrides ReadOnly Property Bytes As List(Of Byte)
			Get
				Return New List(Of Byte) From {mValue.HiShort.HiByte, mValue.HiShort.LoByte, mValue.LoShort.HiByte, mValue.LoShort.LoByte}
			End Get
		End Property
		Public Overrides Function ToString() As String
			Return $"{mValue.ToString} ({mValue.ToString("X8")})"
		End Function
		Public Overrides Function GetValue() As Object
			Return Value
		End Function
	End Class

	Public Class TypeInteger16
    Inherits SubPDU

    Protected mValue As Int16

    Public Property Value As Int16
      Get
        Return mValue
      End Get
      Set(ByVal value As Int16)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeInteger16)
    End Sub
    Public Sub New(value As Int16)
      Me.New()
      mValue = value
    End Sub
    Public Sub New(bytes As List(Of Byte))
      Me.New()
      ' Two bytes are required. The call passes bytes(1) before bytes(0), so bytes(0) sits where
      ' Bytes writes the high byte.
      If bytes.Count < 2 Then Throw New Exception($"TypeInteger16 - to few bytes: {BitConverter.ToString(bytes.ToArray)}")
      mValue = Utils.Converter.Bytes_To_Short(bytes(1), bytes(0))
      bytes.RemoveRange(0, 2)
    End Sub

    Public Overrides ReadOnly Property Bytes As List(Of Byte)
      Get
        Return New List(Of Byte) From {mValue.HiByte, mValue.LoByte}
      End Get
    End Property
    Public Overrides Function ToString() As String
      Return $"{mValue.ToString} ({mValue.ToString("X4")})"
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function

  End Class

  Public Class ObjectName
      Inherits TypeUnsigned16
      Public Sub New()
          MyBase.New()
          ' The base constructor has already tagged the object as TypeUnsigned16, so the tag is
          ' overwritten here. The value and its two-byte encoding stay those of the base class.
          mSubPduType = SubPduType.ObjectName
      End Sub
      Public Sub New(value As UInt16)
          Me.New()
          mValue = value
      End Sub
      Public Sub New(bytes As List(Of Byte))
          Me.New()
          ' A temporary TypeUnsigned16 does the decoding. It consumes two bytes from the caller's
          ' list, or throws PduException if fewer than two remain.
          mValue = New TypeUnsigned16(bytes).Value
      End Sub
      Public Overrides Function ToString() As String
          Return $"{mValue.ToString} ({mValue.ToString("X4")})"
      End Function

  End Class

  Public Class TypeBoolean
    Inherits SubPDU

    Private mValue As Boolean
    Public Property Value As Boolean
      Get
        Return mValue
      End Get
      Set(ByVal Value As Boolean)
        mValue = Value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeBoolean)
    End Sub
    Public Sub New(ByVal value As Boolean)
      Me.New()
      Me.mValue = value
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      Dim value As Byte = bytes(0)
      bytes.RemoveAt(0)
      ' Any nonzero byte reads as True, but Bytes always writes 1 for True. So a received 05
      ' re-encodes as 01. An empty list throws from the indexer because there is no count check.
      mValue = value <> 0
    End Sub

    Public Overrides ReadOnly Property Bytes As System.Collections.Generic.List(Of byte)
      Get
        Dim result As New List(Of Byte)
        result.Add(CByte(If(mValue, 1, 0)))
        Return result
      End Get
    End Property

    Public Overrides Function ToString() As String
      Return mValue.ToString
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
  End Class

  Public Class TypeInteger8
    Inherits SubPDU

    Private mValue As SByte
    Public Property Value As SByte
      Get
        Return mValue
      End Get
      Set(value As SByte)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeInteger8)
    End Sub
    Public Sub New(value As SByte)
      Me.New()
      mValue = value
    End Sub
    Public Sub New(bytes As List(Of Byte))
      Me.New()
      If bytes.Count < 1 Then Throw New Exception($"TypeInteger8 - to few bytes: no bytes")
      ' One byte is required, and the conversion of the raw byte to a signed value is left to the
      ' ToSByte extension.
      mValue = bytes(0).ToSByte
      bytes.RemoveAt(0)
    End Sub

    Public Overrides ReadOnly Property Bytes As List(Of Byte)
      Get
        Return New List(Of Byte) From {CByte(mValue.ToByte)}
      End Get
    End Property
    Public Overrides Function ToString() As String
      Return $"{mValue.ToString} ({mValue.ToString("X2")})"
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
  End Class

  Public Class TypeUnsigned16
    Inherits SubPDU

    Protected mValue As UInt16

		Public Property Value As UInt16
      Get
        Return mValue
      End Get
      Set(ByVal value As UInt16)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeUnsigned16)
    End Sub
    Public Sub New(value As UInt16)
      Me.New()
      mValue = value
    End Sub

    Public Sub New(bytes as List(Of Byte))
      ' This constructor calls the base constructor directly instead of chaining to Me.New, so the
      ' type tag is set here and must be kept in step with the parameterless constructor.
      MyBase.new(SubPduType.TypeUnsigned16)
      ' Unlike the sibling types, this failure raises PduException tied to this instance, and the
      ' list is left untouched.
      If bytes.Count < 2 Then Throw New PduException(Me, $"to few bytes: {BitConverter.ToString(bytes.ToArray)}")
      mValue = Utils.Converter.Bytes_To_UShort(bytes(1), bytes(0))
      bytes.RemoveRange(0, 2)
    End Sub

    ''' <summary>
    ''' Marked XmlIgnore so the computed byte list is not written when the object is XML-serialized.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public Overrides ReadOnly Property Bytes As List(Of Byte)
      Get
        ' Two bytes, high byte first, the same order the list constructor reads.
        Return New List(Of Byte) From {mValue.HiByte, mValue.LoByte}
      End Get
    End Property
    Public Overrides Function ToString() As String
      Return $"{mValue.ToString} ({mValue.ToString("X4")})"
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
  End Class

  Public Class TypeUnsigned8
    Inherits SubPDU

    Private mValue As Byte
    Public Property Value As Byte
      Get
        Return mValue
      End Get
      Set(ByVal Value As Byte)
        mValue = Value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeUnsigned8)
    End Sub
    Public Sub New(ByVal value As Byte)
      Me.New()
      Me.mValue = value
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' One byte is required. The byte is taken as is and removed from the list.
      If bytes.Count < 1 Then Throw New Exception($"TypeUnsigned8 - to few bytes: no bytes")
      mValue = bytes(0)
      bytes.RemoveAt(0)
    End Sub

    Public Overrides ReadOnly Property Bytes As System.Collections.Generic.List(Of byte)
      Get
        Dim result As New List(Of Byte)
        result.Add(mValue)
        Return result
      End Get
    End Property

    Public Overrides Function ToString() As String
      Return $"{mValue.ToString} ({mValue.ToString("X2")})"
    End Function
    Public Overrides Function GetValue() As Object
      Return Value
    End Function
  End Class

End Namespace
