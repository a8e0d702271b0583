' Represents a set-response PDU for a device: a sub-type byte and a sub-PDU value chosen by that
' sub-type. The parsing constructor decrypts the bytes, reads and removes the sub-type byte, and
' passes the rest to the matching response class. Bytes writes the PDU type, the sub-type and the
' value bytes, then encrypts the assembled list. ToString prints the sub-type and the indented
' value, followed by the encrypted-message text from the base class.
Option Strict On

Imports System.Text

Namespace Driver.Cosem

Friend Class SetResponse
    Inherits PDU

    Protected mSubType As SetTypeEnum
    ''' <summary>
    ''' Must be set before Bytes is read, because Bytes reads mValue.Bytes.
    ''' </summary>
    Protected mValue As SubPDU

    Public Property SubType() As SetTypeEnum
        Get
            Return mSubType
        End Get
        Set(ByVal value As SetTypeEnum)
            mSubType = value
        End Set
    End Property
    Public Property Value() As SubPDU
        Get
            Return mValue
        End Get
        Set(ByVal value As SubPDU)
            mValue = value
        End Set
    End Property

    Public Sub New(ByVal disp As Dispositivo)
        MyBase.New(disp)
        ' mType belongs to the base PDU and is the first byte that Bytes writes.
        mType = PduType.SetResponse
    End Sub
    Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
        Me.New(disp)
        ' The passed list is decrypted before the sub-type is read. RemoveAt then consumes the
        ' first byte from the caller's own list, and the remaining bytes are what each response
        ' class parses.
        GetBytesDecrypted(bytes)
        Dim sbt As Byte = bytes(0)
        bytes.RemoveAt(0)
        ' A byte not defined in SetTypeEnum throws PduException. A defined sub-type with no Case
        ' below leaves mValue as Nothing.
        If System.Enum.IsDefined(GetType(SetTypeEnum), sbt) Then
            mSubType = CType(sbt, SetTypeEnum)

            Select Case mSubType
                Case SetTypeEnum.Normal
                    mValue = New SetResponseNormal(bytes)

                Case SetTypeEnum.WithFirstDataBlock
                    mValue = New SetResponseForDataBlock(bytes)

                Case SetTypeEnum.WithDataBlock
                    mValue = New SetResponseForLastDataBlock(bytes)

                Case SetTypeEnum.NormalWithList
                    mValue = New SetResponseForLastDataBlockWithList(bytes)

                Case SetTypeEnum.WithListAndWithFirstDatablock
                    mValue = New SetResponseWithList(bytes)

                Case Else
            End Select
        Else
            Throw New PduException("SetResponse: Illegal value - found " & sbt.ToString)
        End If
    End Sub

    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
        Get
            Dim bytesList As New List(Of Byte)
            bytesList.Add(CByte(mType))
            bytesList.Add(CByte(mSubType))
            bytesList.AddRange(mValue.Bytes)
            ' Encryption is applied to the fully assembled list, including the type and sub-type
            ' bytes.
            GetBytesCrypted(bytesList)
            Return bytesList
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder()
        With sb
            .AppendLine("SetResponse: type " & mSubType.ToString)
            Select Case mSubType
                Case SetTypeEnum.Normal
                    ' Each case casts mValue to the class the parsing constructor creates for that
                    ' sub-type. A Value of a different class raises an invalid cast.
                    .Append(Misc.Indent(CType(mValue, SetResponseNormal).ToString))
                Case SetTypeEnum.WithFirstDataBlock
                    .Append(Misc.Indent(CType(mValue, SetResponseForDataBlock).ToString))
                Case SetTypeEnum.WithDataBlock
                    .Append(Misc.Indent(CType(mValue, SetResponseForLastDataBlock).ToString))
                Case SetTypeEnum.NormalWithList
                    .Append(Misc.Indent(CType(mValue, SetResponseForLastDataBlockWithList).ToString))
                Case SetTypeEnum.WithListAndWithFirstDatablock
                    .Append(Misc.Indent(CType(mValue, SetResponseWithList).ToString))
            End Select
            AddCryptedMessage(PduType.GloSetResponse, sb)
        End With
        Return sb.ToString
    End Function

End Class
End Namespace
