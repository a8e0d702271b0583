Imports Microsoft.VisualBasic
Imports System
Imports Landador.Utils
Imports System.Collections.Generic
Imports System.Xml.Serialization

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents 1 byte BCD value.
  ''' </summary>
  Public Class TypeBcd
    Inherits SubPDU

#Region " Members "

    'Format: Least significant nibble hold digit. Most significant nibble holds sign: 1 for negative, 0 for positive or unsigned value. 
    Private mValue As SByte

#End Region ' Members

#Region " Constructors "

    Public Sub New()
      MyBase.New(SubPduType.TypeBcd)
    End Sub

    ''' <summary>
    ''' Consumes exactly one byte from the front of the list.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      Dim decoded As Byte = bytes(0)
      bytes.RemoveAt(0)

      ' The byte is kept as raw bits and the sign and digit nibbles are not split. So 0x15 is
      ' stored as 21, not -5.
      mValue = CSByte(decoded)
    End Sub

#End Region ' Constructors

#Region " Properties "

    ''' <summary>
    ''' Returns or sets BCD value.
    ''' </summary>
    Public Property Value() As SByte
      Get
        Return mValue
      End Get
      Set(ByVal value As SByte)
        mValue = value
      End Set
    End Property

    ''' <summary>
    ''' Writes back the single stored byte, the reverse of the list constructor.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        Return New List(Of Byte) _
        From {
          CByte(mValue)
        }
      End Get
    End Property

#End Region ' Properties

#Region " Public Methods "

    Public Overrides Function ToString() As String
      Return mValue.ToString
    End Function

    Public Overrides Function GetValue() As Object
      Return mValue
    End Function

#End Region ' Public Methods

  End Class

End Namespace
