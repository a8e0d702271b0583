Imports Microsoft.VisualBasic
Imports System
Imports System.Xml.Serialization
Imports Landador.Utils

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents ReleaseRequest CHOICE. Currently only reason CHOICE value is 
  ''' supported, because formal declaration doesn't provide use of other CHOICE values.
  ''' </summary>
  Friend Class ReleaseRequestReason

#Region " Enums "

    ''' <summary>
    ''' Represents release-request reason values.
    ''' </summary>
    Enum ReleaseRequestReasonValues
      Normal
      Urgent
      UserDefined = 30
    End Enum

#End Region ' Enums

#Region " Members "

    Private mValue As ReleaseRequestReasonValues

#End Region ' Members

#Region " Properties "

    ''' <summary>
    ''' Returns or sets value of ReleaseRequestReason.
    ''' </summary>
    Public Property Value() As ReleaseRequestReasonValues
      Get
        Return mValue
      End Get
      Set(value As ReleaseRequestReasonValues)
        mValue = value
      End Set
    End Property

#End Region ' Properties

#Region " Methods "

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Decodes value from bytes provided.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
      ' Accepts two forms: a bare length 1 plus value, or the same pair preceded by two more
      ' bytes.
      Me.New()
      Dim length As Integer = bytes(0)
      ' When the first byte is 3, two leading bytes are dropped and the next byte must be the
      ' length 1.
      If length = 3 Then
        'tag & length
        bytes.RemoveRange(0, 2)
        length = bytes(0)
      End If

      ' The reason is read from bytes(1), just after the length. Only 0, 1 and 30 are accepted.
      ' Any other value throws.
      If length <> &H1 Then Throw New PduException("ReleaseRequestReason: Illegal data size, expected: 1, found " + length.ToString)
      Dim val As Integer = bytes(1)
      If System.Enum.IsDefined(GetType(ReleaseRequestReasonValues), val) Then
        mValue = CType(val, ReleaseRequestReasonValues)
      Else
        Throw New PduException("ReleaseRequestReason: Illegal value - found " + val.ToString)
      End If

      ' Removes the length and the value. In the longer form, two bytes were already removed.
      bytes.RemoveRange(0, 2)
    End Sub

    ''' <summary>
    ''' Returns byte array representing ReleaseRequestReason data, including 
    ''' length 1.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
      Get
        ' Always emits the bare two-byte form, even if the decoded input had the longer prefix.
        Return New List(Of Byte) From {&H1, CByte(mValue)}
      End Get
    End Property

#End Region ' Methods

  End Class

End Namespace
