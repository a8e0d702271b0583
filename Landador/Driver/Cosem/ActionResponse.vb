' Models an action response PDU, mirroring the request class. Parsing decrypts the received list
' through the base class, reads and removes one subtype byte, and lets the matching response
' sub-PDU consume the rest. Bytes rebuilds type, subtype and body and passes them through
' GetBytesCrypted. ToString indents the body text by subtype and appends the ciphered-message
' text.
Imports System.Text
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver.Cosem
    Friend Class ActionResponse
        Inherits PDU

        Protected mSubType As ActionResponseTypeEnum
        ''' <summary>
        ''' Response body. Its runtime class must correspond to mSubType, because ToString casts it
        ''' by subtype.
        ''' </summary>
        Protected mValue As SubPDU

        Public Property SubType() As ActionResponseTypeEnum
            Get
                Return mSubType
            End Get
            Set(ByVal value As ActionResponseTypeEnum)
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
            mType = PduType.ActionResponse
        End Sub

        ''' <summary>
        ''' Reads from and shortens the caller's list. The subtype is taken after GetBytesDecrypted
        ''' has run on that list, and the body constructor continues from the byte after it.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
            Me.New(disp)
            Me.GetBytesDecrypted(bytes)
            Dim subtype As Byte = bytes.Item(0)
            bytes.RemoveAt(0)
            ' Only four response subtypes have bodies. Any byte not defined in
            ' ActionResponseTypeEnum throws before a body is created.
            If [Enum].IsDefined(GetType(ActionResponseTypeEnum), subtype) Then
                mSubType = subtype
                Select Case mSubType
                    Case ActionResponseTypeEnum.Normal
                        mValue = New ActionResponseNormal(bytes)
                    Case ActionResponseTypeEnum.WithBlock
                        mValue = New ActionResponseWithBlock(bytes)
                    Case ActionResponseTypeEnum.WithList
                        mValue = New ActionResponseWithList(bytes)
                    ' The NextBlock subtype is parsed into ActionResponseNext, and ToString casts
                    ' it to that same class.
                    Case ActionResponseTypeEnum.NextBlock
                        mValue = New ActionResponseNext(bytes)
                End Select
            Else
                Throw New PduException(Me, TestiApp.IllegalValueFound.FormatWith(subtype.ToString))
            End If
        End Sub

        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim l = New List(Of Byte)
                l.Add(mType)
                l.Add(mSubType)
                l.AddRange(mValue.Bytes)
                ' The returned list is the one handed to GetBytesCrypted, so its result reflects
                ' that call.
                Me.GetBytesCrypted(l)
                Return l
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            With sb
                .AppendLine("Action Response: type " & mSubType.ToString)
                Select Case mSubType
                    Case ActionResponseTypeEnum.Normal
                        .Append(Misc.Indent((DirectCast(mValue, ActionResponseNormal)).ToString))
                    Case ActionResponseTypeEnum.NextBlock
                        .Append(Misc.Indent((DirectCast(mValue, ActionResponseNext)).ToString))
                    Case ActionResponseTypeEnum.WithList
                        .Append(Misc.Indent((DirectCast(mValue, ActionResponseWithList)).ToString))
                    Case ActionResponseTypeEnum.WithBlock
                        .Append(Misc.Indent((DirectCast(mValue, ActionResponseWithBlock)).ToString))
                End Select
                ' GloActionResponse is the ciphered type passed to the base helper, whose output
                ' is appended after the body text.
                Me.AddCryptedMessage(PduType.GloActionResponse, sb)
                Return .ToString
            End With
        End Function
    End Class
End Namespace
