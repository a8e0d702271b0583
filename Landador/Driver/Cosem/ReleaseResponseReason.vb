Imports Microsoft.VisualBasic
Imports System
Imports System.Xml.Serialization
Imports Landador.Utils

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents ReleaseResponse CHOICE. Currently only reason CHOICE value is 
  ''' supported, because formal declaration doesn't provide use of other CHOICE values.
  ''' </summary>
  Friend Class ReleaseResponseReason

#Region " Enums "

    ''' <summary>
    ''' Represents release-response reason values.
    ''' </summary>
    Enum ReleaseResponseReasonValues
      Normal
      NotFinished
      UserDefined = 30
    End Enum

#End Region ' Enums

#Region " Members "

    Private mValue As ReleaseResponseReasonValues

#End Region ' Members

#Region " Properties "

    ''' <summary>
    ''' Returns or sets value of ReleaseResponseReason.
    ''' </summary>
    Public Property Value() As ReleaseResponseReasonValues
      Get
        Return mValue
      End Get
      Set(value As ReleaseResponseReasonValues)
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
      Me.New()
      Dim length As Integer = bytes(0)
      If length = 3 Then
        'tag & length
        bytes.RemoveRange(0, 2)
        length = bytes(0)
      End If

      If length <> &H1 Then Throw New PduException("ReleaseResponseReason: Illegal data size, expected: 1, found " + length.ToString)
      Dim val As Integer = bytes(1)
      If System.Enum.IsDefined(GetType(ReleaseResponseReasonValues), val) Then
        mValue = CType(val, ReleaseResponseReasonValues)
      Else
        Throw New PduException("ReleaseResponseReason: Illegal value - found " + val.ToString)
      End If

      bytes.RemoveRange(0, 2)
    End Sub

    ''' <summary>
    ''' Returns byte array representing ReleaseResponseReason data, including 
    ''' length 1.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
      Get
        Return New List(Of Byte) From {&H1, CByte(mValue)}
      End Get
    End Property

#End Region ' Methods

  End Class

End Namespace
