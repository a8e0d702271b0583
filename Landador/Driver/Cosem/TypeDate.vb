' Holds a calendar date as a sub-PDU value and converts it to and from its wire bytes. The list
' constructor reads the date from the front of the caller's list and removes what it used, so the
' next element can be parsed from the same list. Bytes writes the year in two bytes, then month,
' day and a weekday byte.
Option Strict Off
Imports Landador.Extensions.Extensions
Namespace Driver.Cosem

  Public Class TypeDate
    Inherits SubPDU

    Private mValue As DateTime
    Public Property Value As DateTime
      Get
        Return mValue
      End Get
      Set(ByVal value As DateTime)
        mValue = value
      End Set
    End Property

    Public Sub New()
      MyBase.new(SubPduType.TypeDate)

    End Sub
    Public Sub New(ByVal value As DateTime)
      Me.New()
      Me.mValue = value
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' The year fills the first two bytes. The call passes bytes(1) before bytes(0), so bytes(0)
      ' sits where Bytes writes the year's high byte.
      Dim year As Integer = Utils.Converter.Bytes_To_UShort(bytes(1), bytes(0))
      Dim month As Integer = bytes(2)
      Dim day As Integer = bytes(3)
      Me.mValue = New DateTime(year, month, day)
      ' Five bytes are removed even though only four are read, so the trailing weekday byte is
      ' skipped rather than checked against the date.
      bytes.RemoveRange(0, 5)
    End Sub

    Public Overrides ReadOnly Property Bytes As System.Collections.Generic.List(Of byte)
      Get
        Dim result As New List(Of Byte)
        Dim year As UShort = CUShort(mValue.Year)
        result.Add(year.HiByte)
        result.Add(year.LoByte)
        result.Add(CByte(mValue.Month))
        result.Add(CByte(mValue.Day))
        ' DayOfWeek numbers Sunday as 0, so it is written as 7. Monday to Saturday keep 1 to 6,
        ' giving the range 1..7.
        result.Add(If(mValue.DayOfWeek = 0, 7, CByte(mValue.DayOfWeek)))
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

End Namespace
