' Models a set request PDU with five body forms, covering normal, block-transfer and list
' variants. Parsing runs GetBytesDecrypted on the caller's list, reads and removes one subtype
' byte, and hands the rest to the matching body class. Bytes produces type, subtype and body and
' passes them through GetBytesCrypted. ToString casts the body according to the subtype and then
' appends the ciphered-message text for GloSetRequest.
Imports System.Text
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver.Cosem
    Friend Class SetRequest
        Inherits PDU

        Protected mSubType As SetTypeEnum
        ''' <summary>
        ''' The body's runtime class must be the one that corresponds to mSubType, as both parsing
        ''' and ToString assume.
        ''' </summary>
        Protected mValue As SubPDU

        Public Sub New(ByVal disp As Dispositivo)
            MyBase.New(disp)
            mType = PduType.SetRequest
        End Sub

        ''' <summary>
        ''' Parsing is destructive: the list shrinks by the subtype byte and by whatever the chosen
        ''' body constructor reads.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
            Me.New(disp)
            GetBytesDecrypted(bytes)
            Dim subtype As Byte = bytes.Item(0)
            bytes.RemoveAt(0)
            ' Undefined subtype bytes throw. A defined value without a case below would leave
            ' mValue as Nothing, which Bytes would then fail on.
            If [Enum].IsDefined(GetType(SetTypeEnum), subtype) Then
                mSubType = subtype
                Select Case mSubType
                    Case SetTypeEnum.Normal
                        mValue = New SetRequestNormal(bytes)
                    Case SetTypeEnum.WithFirstDataBlock
                        mValue = New SetRequestWithFirstDataBlock(bytes)
                    Case SetTypeEnum.WithDataBlock
                        mValue = New SetRequestWithDataBlock(bytes)
                    Case SetTypeEnum.NormalWithList
                        mValue = New SetRequestNormalWithList(bytes)
                    Case SetTypeEnum.WithListAndWithFirstDatablock
                        mValue = New SetRequestWithListAndWithFirstDatablock(bytes)
                End Select
            Else
                Throw New PduException(Me, TestiApp.IllegalValueFound.FormatWith(subtype.ToString))
            End If
        End Sub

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

        ''' <summary>
        ''' Layout: PDU type byte, subtype byte, then the body's bytes. The whole list goes to
        ''' GetBytesCrypted and is returned as the same instance.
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
                .AppendLine("SetRequest: type " & mSubType.ToString)
                ' Each case casts to the exact class built for that subtype, so a hand-set Value
                ' of a different class throws InvalidCastException here.
                Select Case mSubType
                    Case SetTypeEnum.Normal
                        .Append(Misc.Indent((DirectCast(mValue, SetRequestNormal)).ToString))
                    Case SetTypeEnum.WithFirstDataBlock
                        .Append(Misc.Indent((DirectCast(mValue, SetRequestWithFirstDataBlock)).ToString))
                    Case SetTypeEnum.WithDataBlock
                        .Append(Misc.Indent((DirectCast(mValue, SetRequestWithDataBlock)).ToString))
                    Case SetTypeEnum.NormalWithList
                        .Append(Misc.Indent((DirectCast(mValue, SetRequestNormalWithList)).ToString))
                    Case SetTypeEnum.WithListAndWithFirstDatablock
                        .Append(Misc.Indent((DirectCast(mValue, SetRequestWithListAndWithFirstDatablock)).ToString))
                End Select
                ' The base helper receives GloSetRequest and appends its text after the indented
                ' body.
                AddCryptedMessage(PduType.GloSetRequest, sb)
                Return .ToString
            End With
        End Function
    End Class
End Namespace
