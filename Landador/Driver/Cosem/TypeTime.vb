' Converts a time of day between Date and four bytes: hour, minute, second and hundredths.
' Decoding puts the time on 1 January 2000, and encoding writes only the time fields.
Imports Microsoft.VisualBasic
Imports System
Imports Landador.Utils
Imports System.Xml.Serialization

Namespace Driver.Cosem

  ''' <summary>
  ''' Class representing TypeTime data type.
  ''' </summary>
  Public Class TypeTime
    Inherits SubPDU

    ''' <summary>
    ''' Only the time-of-day part is encoded; the date part is ignored by Bytes.
    ''' </summary>
    Private mValue As Date

    ''' <summary>
    ''' Returns or sets value of TypeTime.
    ''' </summary>
    Public Property Value() As Date
      Get
        Return mValue
      End Get
      Set(ByVal value As Date)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.New(SubPduType.TypeTime)
    End Sub

    Public Sub New(ByVal value As Date)
      Me.New()
      mValue = value
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      Dim h As Integer = 0
      Dim m As Integer = 0
      Dim s As Integer = 0
      Dim millisecond As Integer

      ' Values outside their range, such as 0xFF, become 0 instead of throwing.
      If bytes(0) >= 0 AndAlso bytes(0) <= 23 Then h = bytes(0)
      If bytes(1) >= 0 AndAlso bytes(1) <= 59 Then m = bytes(1)
      If bytes(2) >= 0 AndAlso bytes(2) <= 59 Then s = bytes(2)
      If bytes(3) >= 0 AndAlso bytes(3) <= 99 Then millisecond = bytes(3) * 10

      ' A fixed date with Unspecified kind, since the bytes carry no date.
      mValue = New Date(2000, 1, 1, h, m, s, millisecond)

      ' Consumes exactly four bytes from the shared list.
      bytes.RemoveRange(0, 4)
    End Sub

    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
      Get
        Dim bs As New List(Of Byte)
        bs.Add(CByte(mValue.Hour))
        bs.Add(CByte(mValue.Minute))
        bs.Add(CByte(mValue.Second))
        ' Truncates to hundredths, so 999 ms is written as 99.
        bs.Add(CByte(mValue.Millisecond \ 10))

        Return bs
      End Get
    End Property

    Public Overrides Function ToString() As String
      Return mValue.ToString()
    End Function

    Public Overrides Function GetValue() As Object
      Return mValue
    End Function

  End Class

End Namespace
