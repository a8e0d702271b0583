' Holds the result of one write as a one-byte tag. Tag 0 means success. Tag 1 means a data-access
' error and is followed by a DataAccessResult. Decoding consumes the tag and, on an error, the
' result; Bytes writes them back the same way.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Xml.Serialization
Imports Landador.Extensions

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents SingleWriteResponse as a SubPdu for write.
  ''' </summary>
  Friend Class SingleWriteResponse
    Inherits SubPDU

#Region " Enums "

    ''' <summary>
    ''' Declared As Byte so the member numbers 0 and 1 are the wire tags. This also lets
    ''' Enum.IsDefined accept the raw Byte read from the input.
    ''' </summary>
    Enum SingleWriteResponseType As Byte
      Success
      DataAccessError
    End Enum

#End Region ' Enums

#Region " Members "

    Private mType As SingleWriteResponseType
    ''' <summary>
    ''' Meaningful only when mType is DataAccessError. Setting Type neither creates nor clears it.
    ''' </summary>
    Private mDataAccessError As DataAccessResult

#End Region ' Members

#Region " Constructors "

    Public Sub New()
      MyBase.New(SubPduType.SingleWriteResponse)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' The tag is removed before it is validated, so an illegal tag is still consumed when the
      ' exception is thrown. For example, a tag of 2 throws.
      Dim val As Byte = bytes(0)
      bytes.RemoveAt(0)
      If [Enum].IsDefined(GetType(SingleWriteResponseType), val) Then
        mType = CType(val, SingleWriteResponseType)
        Select Case mType
          ' A successful write carries no further bytes.
          Case SingleWriteResponseType.Success

          Case SingleWriteResponseType.DataAccessError
            ' The DataAccessResult constructor consumes its own bytes from the shared list.
            mDataAccessError = New DataAccessResult(bytes)

          Case Else
        End Select
      Else
        Throw New PduException("SingleWriteResponse: Illegal value - found " + val.ToString)
      End If
    End Sub

#End Region ' Constructors

#Region " Properties "

    Public Property Type() As SingleWriteResponseType
      Get
        Return mType
      End Get
      Set(value As SingleWriteResponseType)
        mType = value
      End Set
    End Property

    Public Property DataAccessError() As DataAccessResult
      Get
        Return mDataAccessError
      End Get
      Set(value As DataAccessResult)
        mDataAccessError = value
      End Set
    End Property


    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        Dim bs As New List(Of Byte)

        ' With Type set to DataAccessError, the DataAccessError property must be set before
        ' encoding, because its Bytes are appended.
        bs.Add(CByte(mType))
        Select Case mType
          Case SingleWriteResponseType.Success

          Case SingleWriteResponseType.DataAccessError
            bs.AddRange(mDataAccessError.Bytes)

          Case Else
        End Select

        Return bs
      End Get
    End Property

#End Region ' Properties

#Region " Methods "

    ''' <summary>
    ''' Returns no value; the outcome is read through Type and DataAccessError.
    ''' </summary>
    Public Overrides Function GetValue() As Object
      Return Nothing
    End Function

    ''' <summary>
    ''' Prints a single line for whichever case Type holds, with an empty value for success.
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim sb As New StringBuilder()

      Select Case mType
        Case SingleWriteResponseType.Success
          sb.AppendLine(Misc.MemberToString("Success", String.Empty))

        Case SingleWriteResponseType.DataAccessError
          sb.AppendLine(Misc.MemberToString("DataAccessError", mDataAccessError.ToString))

      End Select

      Return sb.ToString()
    End Function

#End Region ' Methods

  End Class

End Namespace
