' Converts a date-time between Date and a 12-byte layout. The layout is: year as two bytes, month,
' day, weekday, hour, minute, second, hundredths, a two-byte offset in minutes and a status byte.
' Both byte constructors go through fromBytes, which reads by fixed index and then removes 12
' bytes. Fields marked as unspecified or out of range are replaced with defaults. Bytes writes the
' offset as &H8000, which fromBytes reads back as local time. It also puts &H80 in the status byte
' when the value falls in daylight-saving time.
Imports Microsoft.VisualBasic
Imports System
Imports Landador.Utils
Imports Landador.Extensions
Imports System.Xml.Serialization

Namespace Driver.Cosem

  ''' <summary>
  ''' Class representing TypeDateTime data type.
  ''' </summary>

  Public Class TypeDateTime
    Inherits SubPDU

#Region " Members "

    Private mValue As Date

#End Region ' Members

#Region " Constructors "

    Public Sub New()
      MyBase.New(SubPduType.TypeDateTime)
    End Sub

    Public Sub New(ByVal value As Date)
      Me.New()
      mValue = value
    End Sub

    ''' <summary>
    ''' Copies the array into a list, because fromBytes consumes its input by removing from the
    ''' front.
    ''' </summary>
    Public Sub New(ByVal bytes As Byte())
      Me.New()

      Dim bts As New List(Of Byte)
      bts.AddRange(bytes)

      fromBytes(bts)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      fromBytes(bytes)
    End Sub

    Private Sub fromBytes(ByVal bytes As List(Of Byte))
      ' Index 4, the weekday, and index 11, the status byte, are never read; the weekday is
      ' recomputed from the date.
      Dim year As Integer = Converter.Bytes_To_UShort(bytes(1), bytes(0))
      Dim month As Integer = bytes(2)
      Dim day As Integer = bytes(3)
      Dim hour As Integer = 0
      Dim min As Integer = 0
      Dim sec As Integer = 0
      Dim millisecond As Integer
      ' The offset is in minutes. When it is &H8000, the fields are taken as local time. Any other
      ' value makes the fields UTC and then subtracts the offset, so 12:00 with offset 60 becomes
      ' 11:00 UTC.
      Dim offfset As Short = Converter.Bytes_To_Short(bytes(10), bytes(9))

      ' 0xFFFF for the year becomes 2000, and 0xFF or 0 for the month or day becomes 1. Other
      ' out-of-range values, such as month 13, make the Date constructor throw
      ' ArgumentOutOfRangeException.
      If year = &HFFFF Then year = 2000
      If month = &HFF OrElse month = 0 Then month = 1
      If day = &HFF OrElse day = 0 Then day = 1

      ' Byte values are never negative, so only the upper bounds matter. For example, an hour of
      ' 0xFF becomes 0, and hundredths outside 0..99 leave millisecond at 0.
      If bytes(5) >= 0 AndAlso bytes(5) <= 23 Then hour = bytes(5)
      If bytes(6) >= 0 AndAlso bytes(6) <= 59 Then min = bytes(6)
      If bytes(7) >= 0 AndAlso bytes(7) <= 59 Then sec = bytes(7)
      If bytes(8) >= 0 AndAlso bytes(8) <= 99 Then millisecond = bytes(8) * 10

      If offfset <> &H8000S Then
        mValue = New Date(year, month, day, hour, min, sec, millisecond, DateTimeKind.Utc)
        mValue = mValue.AddMinutes(-offfset)
      Else
        mValue = New Date(year, month, day, hour, min, sec, millisecond, DateTimeKind.Local)
      End If

      ' Removes all 12 bytes, including the unread status byte, so the input must hold at least 12
      ' bytes.
      bytes.RemoveRange(0, 12)
    End Sub

#End Region ' Constructors

#Region " Properties "

    ''' <summary>
    ''' Returns or sets value of TypeDateTime.
    ''' </summary>
    Public Property Value() As Date
      Get
        Return mValue
      End Get
      Set(ByVal value As Date)
        mValue = value
      End Set
    End Property

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        Dim bs As New List(Of Byte)
        ' The year is written high byte first, matching the order fromBytes reads.
        Dim year As UInt16 = CUShort(mValue.Year)
        bs.Add(HiByte(year))
        bs.Add(LoByte(year))
        bs.Add(CByte(mValue.Month))
        bs.Add(CByte(mValue.Day))
        ' DayOfWeek numbers Sunday as 0; this maps it to 7, giving Monday 1 through Sunday 7.
        Dim wd As Integer = If(CInt(mValue.DayOfWeek) = 0, 7, CInt(mValue.DayOfWeek))
        bs.Add(CByte(wd))
        bs.Add(CByte(mValue.Hour))
        bs.Add(CByte(mValue.Minute))
        bs.Add(CByte(mValue.Second))
        ' Milliseconds become hundredths, so 456 ms is written as 45, and the remainder is lost.
        bs.Add(CByte(mValue.Millisecond \ 10))

        ' The offset is always written as &H8000, whatever the Kind of the value. A UTC value
        ' therefore decodes back as Local with the same clock fields.
        bs.Add(&H80)  ' Not specified
        bs.Add(&H0)

        ' IsDaylightSavingTime depends on the local time zone of the machine that encodes the
        ' value.
        If mValue.IsDaylightSavingTime Then
          bs.Add(&H80)
        Else
          bs.Add(&H0)
        End If

        Return bs
      End Get
    End Property

#End Region ' Properties

#Region " Public Methods "

    Public Overrides Function ToString() As String
      Return mValue.ToString()
    End Function

    Public Overrides Function GetValue() As Object
      Return mValue
    End Function

#End Region ' Public Methods

  End Class

End Namespace
