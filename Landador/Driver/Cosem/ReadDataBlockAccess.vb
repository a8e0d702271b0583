' Holds one block of a block-wise transfer: a last-block flag, a block number and a chunk of raw
' data. The byte constructor decodes the three parts in that order from a shared list, each part
' consuming its own bytes. Bytes concatenates their encodings in the same order.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports Landador.Utils

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents ReadDataBlockAccess of ActionResponseWithDataBlock.
  ''' </summary>
  Friend Class ReadDataBlockAccess
    Inherits SubPDU


#Region " Members "

    ''' <summary>
    ''' All three fields stay Nothing after the parameterless constructor until they are set through
    ''' the properties.
    ''' </summary>
    Private mBlockNumber As TypeUnsigned16
    Private mRawData As OctetString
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
      Set(ByVal value As TypeUnsigned16)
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
      Set(ByVal value As TypeBoolean)
        mLastBlock = value
      End Set
    End Property

    ''' <summary>
    ''' Returns or sets block of raw data.
    ''' </summary>
    Public Property RawData() As OctetString
      Get
        Return mRawData
      End Get
      Set(ByVal value As OctetString)
        mRawData = value
      End Set
    End Property

#End Region ' Properties

#Region " Methods "

    Public Sub New()
      MyBase.New(SubPduType.ReadDataBlockAccess)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()

      ' The order of these three calls matches the wire order. Each constructor consumes its part,
      ' so swapping them would misread the following fields.
      mLastBlock = New TypeBoolean(bytes)
      mBlockNumber = New TypeUnsigned16(bytes)
      mRawData = New OctetString(bytes)
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        Dim bs As New List(Of Byte)
        ' Must keep the same order as the byte constructor. Every field has to be set first, or
        ' the .Bytes calls on Nothing fail.
        bs.AddRange(mLastBlock.Bytes)
        bs.AddRange(mBlockNumber.Bytes)
        bs.AddRange(mRawData.Bytes)

        Return bs
      End Get
    End Property

    ''' <summary>
    ''' Returns no value; the contents are read through the three properties.
    ''' </summary>
    Public Overrides Function GetValue() As Object
      Return Nothing
    End Function

#End Region '  Methods

  End Class

End Namespace
