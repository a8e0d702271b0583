' Holds a one-byte enumerated value as a sub-PDU. The list constructor takes the first byte of the
' caller's list and removes it, and Bytes returns that same single byte.
Namespace Driver.Cosem

  Public Class TypeEnum
    Inherits SubPDU

    Private mValue As Byte
    Public Property Value() As Byte
      Get
        Return mValue
      End Get
      Set(ByVal value As Byte)
        mValue = value
      End Set
    End Property

	  Public Sub New()
      MyBase.new(SubPduType.TypeEnum)
	  End Sub
    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' There is no count check, so an empty list makes the List indexer throw
      ' ArgumentOutOfRangeException before anything is removed.
      Dim value As Byte = bytes(0)
      bytes.RemoveAt(0)
      Me.mValue = value
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        Dim result As New List(Of Byte)
        result.Add(mValue)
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
