' Models a get request PDU with three body forms (normal, next and with-list). Parsing decrypts
' the caller's list through the base class, takes one subtype byte, and builds the matching body
' from what remains. Bytes emits type, subtype and body and passes the list through
' GetBytesCrypted. ToString casts the body by subtype, so SubType and Value must agree before
' either is used on a hand-built request.
Imports System.Text
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver.Cosem
    Friend Class GetRequest
        Inherits PDU

        Protected mSubType As GetTypeEnum
        Protected mValue As SubPDU

        Public Sub New(ByVal disp As Dispositivo)
            MyBase.New(disp)
            mType = PduType.GetRequest
        End Sub

        ''' <summary>
        ''' The caller's list is consumed in order: decryption handling, then the subtype byte, then
        ''' whatever the body constructor reads.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
            Me.New(disp)
            GetBytesDecrypted(bytes)
            Dim subtype As Byte = bytes.Item(0)
            bytes.RemoveAt(0)
            ' Subtype values outside GetTypeEnum throw with the found value. Defined values
            ' without a case here would leave mValue as Nothing.
            If [Enum].IsDefined(GetType(GetTypeEnum), subtype) Then
                mSubType = subtype
                Select Case mSubType
                    Case GetTypeEnum.Normal
                        mValue = New GetRequestNormal(bytes)
                    Case GetTypeEnum.Next
                        mValue = New GetRequestNext(bytes)
                    Case GetTypeEnum.WithList
                        mValue = New GetRequestWithList(bytes)
                End Select
            Else
                Throw New PduException(Me, TestiApp.IllegalValueFound.FormatWith(subtype.ToString))
            End If
        End Sub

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

        ''' <summary>
        ''' Fails if Value was never set, since its Bytes are appended directly.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim l = New List(Of Byte)
                l.Add(mType)
                l.Add(mSubType)
                l.AddRange(mValue.Bytes)
                ' The list passed here is the one returned.
                Me.GetBytesCrypted(l)
                Return l
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            With sb
                .AppendLine("GetRequest: type " & mSubType.ToString)
                ' The cast per subtype matches the class chosen in the parsing constructor.
                Select Case mSubType
                    Case GetTypeEnum.Normal
                        .Append(Misc.Indent((DirectCast(mValue, GetRequestNormal)).ToString))
                    Case GetTypeEnum.Next
                        .Append(Misc.Indent((DirectCast(mValue, GetRequestNext)).ToString))
                    Case GetTypeEnum.WithList
                        .Append(Misc.Indent((DirectCast(mValue, GetRequestWithList)).ToString))
                End Select
                ' The ciphered type GloGetRequest tells the base helper which encrypted variant to
                ' describe.
                Me.AddCryptedMessage(PduType.GloGetRequest, sb)
                Return .ToString
            End With
        End Function
    End Class
End Namespace
