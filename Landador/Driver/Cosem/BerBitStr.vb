' Holds a BIT STRING as a list of booleans, decodes it from the front of a shared byte list and
' encodes it back. Decoding reads a length prefix and then an unused-bits count. It then unpacks
' each data byte from position 7 downward, and the last byte is cut short by the unused count.
' Encoding reverses this: it packs eight bits per byte, puts the unused count in front and
' prefixes the total length. Subclasses such as ProtocolVersion work on mBits directly.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports Landador.Extensions
Imports System.Xml.Serialization
Imports Landador.Utils

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents type BIT STRING.
  ''' </summary>
  Public Class BerBitStr
    Inherits SubPDU

#Region " Members "

    ''' <summary>
    ''' Bits in string order: element 0 is the first bit. ToString prints them in this order, and
    ''' Bytes packs them into position 7 of the first data byte downward.
    ''' </summary>
    Protected mBits As List(Of Boolean)

#End Region ' Members

#Region " Methods "

    ''' <summary>
    ''' One character per bit, first bit first, so an empty list gives an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim sb As New StringBuilder()

      For i As Integer = 0 To mBits.Count - 1
        If mBits(i) Then
          sb.Append("1"c)
        Else
          sb.Append("0"c)
        End If
      Next

      Return sb.ToString()
    End Function


    ''' <summary>
    ''' The indexer only reads or replaces existing bits and never grows the list, so an index
    ''' outside 0..Count-1 throws PduException. To change the length, add to the Bits list instead.
    ''' </summary>
    Default Public Property Bit(ByVal index As Integer) As Boolean
      Get
        If index < 0 OrElse index >= mBits.Count Then
          Throw New PduException("BerBitStr Bit: bad bit index!")
        End If

        Return mBits(index)
      End Get
      Set(value As Boolean)
        If index < 0 OrElse index >= mBits.Count Then
          Throw New PduException("BerBitStr Bit: bad bit index!")
        End If

        mBits(index) = value
      End Set
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy, so callers that add or remove items change what Bytes
    ''' encodes.
    ''' </summary>
    Public ReadOnly Property Bits() As List(Of Boolean)
      Get
        Return mBits
      End Get
    End Property

#End Region ' Methods

#Region " Constructors "

    Public Sub New()
      MyBase.New(SubPduType.BerBitStr)
      mBits = New List(Of Boolean)()
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' The decoded length also counts the unused-bits byte that follows it, so one is subtracted
      ' to get the number of data bytes.
      Dim length As Integer = Misc.DecodeVarLengthUnsignedInteger(bytes) - 1
      Dim unused As Integer = bytes(0)

      bytes.RemoveAt(0)
      Dim sb As New StringBuilder()
      ' Stops when the declared data bytes are used up or the input runs out, whichever comes
      ' first.
      While length > 0 AndAlso bytes.Count > 0
        Dim b As Integer = bytes(0)
        bytes.RemoveAt(0)
        length -= 1

        Dim row As Integer
        ' Only the final data byte is trimmed by the unused count; every earlier byte gives all
        ' eight bits.
        If length = 0 Then
          row = 8 - unused
        Else
          row = 8
        End If

        ' Example: length 2 and unused 6 give 8 bits from the first byte, then row 2 on the last
        ' byte, reading positions 7 and 6 only, for 10 bits.
        Dim i As Integer = 7
        While i >= 8 - row
          mBits.Add(Converter.GetBit(b, i))
          i -= 1
        End While
      End While
    End Sub

#End Region ' Constructors

#Region " Properties "

    <XmlIgnore()> _
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        Dim bs As New List(Of Byte)
        With bs
          ' Example with 10 bits: usedBits = 2, so the unused byte is 6 and ind = 2 data bytes.
          ' Bits 8 and 9 go to positions 7 and 6 of the second byte.
          Dim usedBits As Integer = mBits.Count Mod 8
          If usedBits = 0 Then
            .Add(CByte(&H0))
          Else
            .Add(CByte(8 - usedBits))
          End If

          Dim ind As Integer = mBits.Count \ 8
          If usedBits > 0 Then ind += 1
          Dim i As Integer
          For row As Integer = 0 To ind - 1
            Dim b As Byte = CByte(&H0)
            i = 0
            While i <= 7
              If row * 8 + i >= mBits.Count Then Exit While
              Converter.SetBit(b, 7 - i, mBits(row * 8 + i))
              i += 1
            End While
            .Add(b)
          Next

          ' The length prefix is computed after the unused byte and the data bytes are added, so
          ' it counts both; 10 bits give a length of 3.
          .InsertRange(0, Misc.EncodeVarLengthUnsignedInteger(.Count))
        End With

        Return bs
      End Get
    End Property

#End Region ' Properties

#Region " Public Methods "

    ''' <summary>
    ''' Returns the same live list as Bits.
    ''' </summary>
    Public Overrides Function GetValue() As Object
      Return mBits
    End Function

#End Region ' Public Methods

  End Class

End Namespace
