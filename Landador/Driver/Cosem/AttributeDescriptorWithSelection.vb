' Pairs an AttributeDescriptor with an optional SelectiveAccessDescriptor. In the byte form the
' descriptor comes first, then a presence byte, then the selection only when that byte is
' non-zero. The list constructor reads this layout from the shared list. Bytes rebuilds it,
' writing 1 or 0 according to whether AccessSelection is set.
Namespace Driver.Cosem

    Friend Class AttributeDescriptorWithSelection

#Region " Members "

        Private mAttributeDescriptor As AttributeDescriptor
        Public Property AttributeDescriptor() As AttributeDescriptor
            Set(ByVal Value As AttributeDescriptor)
                mAttributeDescriptor = Value
            End Set
            Get
                Return mAttributeDescriptor
            End Get
        End Property

        Private mAccessSelection As SelectiveAccessDescriptor
        Public Property AccessSelection() As SelectiveAccessDescriptor
            Set(ByVal Value As SelectiveAccessDescriptor)
                mAccessSelection = Value
            End Set
            Get
                Return mAccessSelection
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

        End Sub

        Public Sub New(ByVal attributeDescriptor As AttributeDescriptor, ByVal accessSelection As SelectiveAccessDescriptor)

            Me.New()

            mAttributeDescriptor = attributeDescriptor
            mAccessSelection = accessSelection

        End Sub

        ''' <summary>
        ''' Shorthand for a descriptor without selective access; Bytes then writes a presence byte
        ''' of 0.
        ''' </summary>
        Public Sub New(ByVal attributeDescriptor As AttributeDescriptor)

            Me.New(attributeDescriptor, Nothing)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            mAttributeDescriptor = New AttributeDescriptor(bytes)

            ' AttributeDescriptor has already consumed its fields, so index 0 is the presence
            ' byte; an empty list throws here.
            Dim optionalFlag As Byte = bytes(0)
            bytes.RemoveAt(0)

            ' Any non-zero value, such as 2, enables parsing, but Bytes writes 1, so the
            ' re-encoded byte can differ from the input.
            If optionalFlag <> 0 Then mAccessSelection = New SelectiveAccessDescriptor(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        Public ReadOnly Property Bytes() As List(Of Byte)
            Get

                Dim retList As New List(Of Byte)

                With retList

                    .AddRange(mAttributeDescriptor.Bytes)

                    ' Presence depends only on Nothing, so setting AccessSelection to Nothing is
                    ' how a caller omits it.
                    If mAccessSelection IsNot Nothing Then
                        .Add(1)
                        .AddRange(mAccessSelection.Bytes)
                    Else
                        .Add(0)
                    End If

                End With

                Return retList

            End Get
        End Property

#End Region

#Region " Metodi Pubblici "

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(MemberToString("AttributeDescriptor", mAttributeDescriptor))
            sb.AppendLine(MemberToString("AccessSelection", mAccessSelection))
            Return sb.ToString
        End Function

#End Region

    End Class

End Namespace
