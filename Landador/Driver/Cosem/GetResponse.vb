' Models a get response PDU. A device-only constructor is used for building, and a byte
' constructor is used for parsing a decrypted list into a subtype and body. Bytes serializes type,
' subtype and body and passes the list through GetBytesCrypted. ToString chooses the body's
' concrete class from the subtype. The byte constructor consumes from the caller's list, so bytes
' after the PDU remain for the caller.
Imports System.Text
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver.Cosem
    Friend Class GetResponse
        Inherits PDU

        Protected mSubType As GetTypeEnum
        Protected mValue As SubPDU

        Public Property SubType() As GetTypeEnum
            Get
                Return mSubType
            End Get
            Set(ByVal value As GetTypeEnum)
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
            mType = PduType.GetResponse
        End Sub

        ''' <summary>
        ''' The subtype byte is read only after GetBytesDecrypted has been applied to the list, and
        ''' it is removed before the body constructor runs.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
            Me.New(disp)
            Me.GetBytesDecrypted(bytes)
            Dim subtype As Byte = bytes.Item(0)
            bytes.RemoveAt(0)
            If [Enum].IsDefined(GetType(GetTypeEnum), subtype) Then
                mSubType = subtype
                Select Case mSubType
                    Case GetTypeEnum.Normal
                        mValue = New GetResponseNormal(bytes)
                    ' For responses, the Next subtype carries a data block, so it is parsed as
                    ' GetResponseWithDataBlock rather than a "next" class.
                    Case GetTypeEnum.Next
                        mValue = New GetResponseWithDataBlock(bytes)
                    Case GetTypeEnum.WithList
                        mValue = New GetResponseWithList(bytes)
                End Select
            Else
                ' An undefined subtype byte aborts parsing with a PduException naming it.
                Throw New PduException(Me, TestiApp.IllegalValueFound.FormatWith(subtype.ToString))
            End If
        End Sub

        ''' <summary>
        ''' Value must be non-null; the layout is type byte, subtype byte, then body bytes, all
        ''' passed to GetBytesCrypted.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim l = New List(Of Byte)
                l.Add(mType)
                l.Add(mSubType)
                l.AddRange(mValue.Bytes)
                Me.GetBytesCrypted(l)
                Return l
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            With sb
                .AppendLine("GetResponse: type " & mSubType.ToString)
                Select Case mSubType
                    Case GetTypeEnum.Normal
                        .Append(Misc.Indent((DirectCast(mValue, GetResponseNormal)).ToString))
                    Case GetTypeEnum.Next
                        ' This cast must match the class chosen for Next in the parsing
                        ' constructor.
                        .Append(Misc.Indent((DirectCast(mValue, GetResponseWithDataBlock)).ToString))
                    Case GetTypeEnum.WithList
                        .Append(Misc.Indent((DirectCast(mValue, GetResponseWithList)).ToString))
                End Select
                AddCryptedMessage(PduType.GloGetResponse, sb)
                Return .ToString
            End With
        End Function
    End Class
End Namespace
