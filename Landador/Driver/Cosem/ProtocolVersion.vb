' Represents a bit string that defaults to a single false bit and exposes that first bit as a
' property. Decoding replaces the default with whatever bits BerBitStr reads.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic

Imports Landador.Utils

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents ProtocolVersion type. Bits numeration represents significance of version. Currently, 
  ''' only one version is defined (version1 = 0).
  ''' </summary>
  Friend Class ProtocolVersion
    Inherits BerBitStr

#Region " Methods "

    Public Sub New()
      MyBase.New()
      ' An array declared with upper bound 0 has one element, so the default is one False bit.
      ' This encodes as length 2, unused count 7 and data byte 0.
      Dim versionBits(0) As Boolean
      Me.Bits.AddRange(versionBits)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' Clears the default bit first so the decoded bits are not appended after it.
      mBits.Clear()
      mBits.AddRange(New BerBitStr(bytes).Bits)
    End Sub

#End Region ' Methods

#Region " Properties "

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        Dim bs As New List(Of Byte)
        bs.AddRange(MyBase.Bytes)
        Return bs
      End Get
    End Property

    Public Property BitVersion() As Boolean
      Get
        ' Reads element 0, so an empty decoded bit string makes this getter and the setter throw
        ' from the List indexer.
        Return mBits(0)
      End Get
      Set(ByVal value As Boolean)
        mBits(0) = value
      End Set
    End Property

#End Region ' Properties

#Region " Public Methods "

    Public Overrides Function ToString() As String
      Return MyBase.ToString()
    End Function

#End Region

  End Class

End Namespace
