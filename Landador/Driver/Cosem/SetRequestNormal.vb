' Represents a normal set request made of an invoke id and priority, an attribute descriptor, an
' optional selective access descriptor behind a one-byte flag, and the Data value to write. The
' bytes constructor consumes these from the front of a shared list in exactly that order. Bytes
' emits them in the same order, so the two must change together.
Imports Landador.Driver.Cosem
Imports Landador.Extensions

Namespace Driver.Cosem

    Friend Class SetRequestNormal
        Inherits SubPDU

        Private mInvokeIdAndPriority As InvokeIdAndPriority
        Public Property InvokeIdAndPriority() As InvokeIdAndPriority
            Get
                Return mInvokeIdAndPriority
            End Get
            Set(value As InvokeIdAndPriority)
                mInvokeIdAndPriority = value
            End Set
        End Property

        Private mAttributeDescriptor As AttributeDescriptor
        Public Property AttributeDescriptor() As AttributeDescriptor
            Get
                Return mAttributeDescriptor
            End Get
            Set(Value As AttributeDescriptor)
                mAttributeDescriptor = Value
            End Set
        End Property

        Private mAccessSelection As SelectiveAccessDescriptor
        Public Property AccessSelection() As SelectiveAccessDescriptor
            Get
                Return mAccessSelection
            End Get
            Set(Value As SelectiveAccessDescriptor)
                mAccessSelection = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the value to be written. Bytes reads it unconditionally, so it must be set.
        ''' </summary>
        Private mValue As Data
        Public Property Value() As Data
            Get
                Return mValue
            End Get
            Set(Value As Data)
                mValue = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New(SubPduType.GetRequestNormal)
        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mAttributeDescriptor = New AttributeDescriptor(bytes)
            ' The flag byte sits between the descriptor and the access part. Any non-zero value
            ' means an access descriptor follows, and zero skips straight to the value.
            Dim b As Byte = bytes(0)
            bytes.RemoveAt(0)
            If b <> 0 Then
                mAccessSelection = New SelectiveAccessDescriptor(bytes)
            End If
            ' The value is read only after the optional access part, so a wrong flag would make
            ' Data start on access bytes.
            mValue = New Data(bytes)

        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' The invoke id, descriptor and value must all be set before Bytes is read,
                    ' because a default instance leaves them Nothing.
                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mAttributeDescriptor.Bytes)
                    If mAccessSelection IsNot Nothing Then
                        ' Always writes 1 for a present access part, whatever flag was parsed.
                        .Add(&H1)
                        .AddRange(mAccessSelection.Bytes)
                    Else
                        .Add(&H0)
                    End If
                    .AddRange(mValue.Bytes)
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(Misc.MemberToString("AttributeDescriptor", mAttributeDescriptor))
            sb.AppendLine(Misc.MemberToString("AccessSelection", mAccessSelection))
            sb.AppendLine(Misc.MemberToString("Value", mValue))

            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

    End Class

End Namespace
