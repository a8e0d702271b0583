' Models an action request PDU for both sending and parsing. One constructor builds an empty
' request for a device. The other parses received bytes into a subtype and a typed sub-PDU body.
' Bytes writes the same layout back (PDU type, subtype, body) and passes it through the base
' class's GetBytesCrypted. ToString renders the body according to the subtype. SubType and Value
' must be kept in step, because Bytes reads Value and ToString casts it to the class that matches
' SubType.
Imports System.Text
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver.Cosem
    Friend Class ActionRequest
        Inherits PDU

        Protected mSubType As ActionTypeEnum
        ''' <summary>
        ''' Body of the request. When parsing, mSubType picks its concrete class; when set by hand,
        ''' it must be the class that mSubType expects, or ToString fails its cast.
        ''' </summary>
        Protected mValue As SubPDU

        Public Sub New(ByVal disp As Dispositivo)
            MyBase.New(disp)
            mType = PduType.ActionRequest
        End Sub

        ''' <summary>
        ''' Consumes the caller's list. GetBytesDecrypted runs first, then the first remaining byte
        ''' is taken as the subtype and removed. The rest of the same list goes to the body
        ''' constructor chosen below.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
            Me.New(disp)
            GetBytesDecrypted(bytes)
            Dim subtype As Byte = bytes.Item(0)
            bytes.RemoveAt(0)
            ' A byte outside ActionTypeEnum raises a PduException that carries the value, and no
            ' body is built.
            If [Enum].IsDefined(GetType(ActionTypeEnum), subtype) Then
                mSubType = subtype
                Select Case mSubType
                    Case ActionTypeEnum.Normal
                        mValue = New ActionRequestNormal(bytes)
                    Case ActionTypeEnum.Next
                        mValue = New ActionRequestNext(bytes)
                    Case ActionTypeEnum.WithList
                        mValue = New ActionRequestWithList(bytes)
                    Case ActionTypeEnum.WithFirstBlock
                        mValue = New ActionRequestWithFirstBlock(bytes)
                    Case ActionTypeEnum.WithListAndFirstBlock
                        mValue = New ActionRequestWithListAndFirstBlock(bytes)
                    Case ActionTypeEnum.WithBlock
                        mValue = New ActionRequestWithBlock(bytes)
                End Select
            Else
                Throw New PduException(Me, TestiApp.IllegalValueFound.FormatWith(subtype.ToString))
            End If
        End Sub

        Public Property SubType() As ActionTypeEnum
            Get
                Return mSubType
            End Get
            Set(ByVal value As ActionTypeEnum)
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

        ''' <summary>
        ''' Value must be set before this is read, because its Bytes are appended after the type and
        ''' subtype bytes.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim l = New List(Of Byte)
                l.Add(mType)
                l.Add(mSubType)
                l.AddRange(mValue.Bytes)
                ' The list returned is the same instance given to GetBytesCrypted, so any change
                ' that call makes to it is what callers receive.
                Me.GetBytesCrypted(l)
                Return l
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            With sb
                .AppendLine("ActionRequest: type " & mSubType.ToString)
                ' Each case casts Value to the class built for that subtype during parsing, so a
                ' mismatched Value raises InvalidCastException.
                Select Case mSubType
                    Case ActionTypeEnum.Normal
                        .Append(Misc.Indent((DirectCast(mValue, ActionRequestNormal)).ToString))
                    Case ActionTypeEnum.Next
                        .Append(Misc.Indent((DirectCast(mValue, ActionRequestNext)).ToString))
                    Case ActionTypeEnum.WithList
                        .Append(Misc.Indent((DirectCast(mValue, ActionRequestWithList)).ToString))
                    Case ActionTypeEnum.WithListAndFirstBlock
                        .Append(Misc.Indent((DirectCast(mValue, ActionRequestWithListAndFirstBlock)).ToString))
                    Case ActionTypeEnum.WithBlock
                        .Append(Misc.Indent((DirectCast(mValue, ActionRequestWithBlock)).ToString))
                    Case ActionTypeEnum.WithFirstBlock
                        .Append(Misc.Indent((DirectCast(mValue, ActionRequestWithFirstBlock)).ToString))
                End Select
                ' The ciphered counterpart type GloActionRequest is passed, and its text follows
                ' the body.
                AddCryptedMessage(PduType.GloActionRequest, sb)
                Return .ToString
            End With
        End Function
    End Class
End Namespace
