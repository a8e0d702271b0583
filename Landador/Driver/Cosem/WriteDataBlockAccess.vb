' Holds the header of one block in a block-wise write: a last-block flag followed by a block
' number. Both are decoded in that order from a shared list and encoded in the same order. Unlike
' ReadDataBlockAccess, it carries no raw data.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports Landador.Utils

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents WriteDataBlockAccess of SetRequestWithDataBlock.
  ''' </summary>
  Friend Class WriteDataBlockAccess
    Inherits SubPDU


#Region " Members "

    Private mBlockNumber As TypeUnsigned16
    Private mLastBlock As TypeBoolean

#End Region ' Members

#Region " Properties "

    ''' <summary>
    ''' Returns or sets block number.
    ''' </summary>
    Public Property BlockNumber() As TypeUnsigned16
      Get
        Return mBlockNumber
      End Get
      Set(value As TypeUnsigned16)
        mBlockNumber = value
      End Set
    End Property

    ''' <summary>
    ''' Returns or sets value which indicates that block is last.
    ''' </summary>
    Public Property LastBlock() As TypeBoolean
      Get
        Return mLastBlock
      End Get
      Set(value As TypeBoolean)
        mLastBlock = value
      End Set
    End Property

#End Region ' Properties

#Region " Methods "

    Public Sub New()
      MyBase.New(SubPduType.WriteDataBlockAccess)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()

      ' Wire order is the flag first and then the block number; each constructor consumes its own
      ' bytes.
      mLastBlock = New TypeBoolean(bytes)
      mBlockNumber = New TypeUnsigned16(bytes)
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        Dim bs As New List(Of Byte)
        ' Both fields must be set, because the parameterless constructor leaves them as Nothing.
        bs.AddRange(mLastBlock.Bytes)
        bs.AddRange(mBlockNumber.Bytes)

        Return bs
      End Get
    End Property

    ''' <summary>
    ''' Returns no value; the fields are read through the properties.
    ''' </summary>
    Public Overrides Function GetValue() As Object
      Return Nothing
    End Function

#End Region '  Methods

  End Class

End Namespace
