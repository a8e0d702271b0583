' Parses and rebuilds the normal action request: an invoke-id/priority byte, a method descriptor,
' then optional invocation parameters introduced by a presence byte. The list constructor consumes
' each field from the head of the caller's list, so afterwards the list holds only the bytes
' beyond this PDU. Bytes emits the same sequence. It writes a presence byte of 1 followed by the
' parameters when they are set, and 0 otherwise.
Namespace Driver.Cosem

    Friend Class ActionRequestNormal
        Inherits SubPDU

#Region " Members "

        Private mInvokeIdAndPriority As InvokeIdAndPriority
        Public Property InvokeIdAndPriority() As InvokeIdAndPriority
            Set(ByVal Value As InvokeIdAndPriority)
                mInvokeIdAndPriority = Value
            End Set
            Get
                Return mInvokeIdAndPriority
            End Get
        End Property

        Private mMethodDescriptor As MethodDescriptor
        Public Property MethodDescriptor() As MethodDescriptor
            Set(ByVal Value As MethodDescriptor)
                mMethodDescriptor = Value
            End Set
            Get
                Return mMethodDescriptor
            End Get
        End Property

        ''' <summary>
        ''' Nothing means the PDU carries no parameters; Bytes tests this to choose a presence byte
        ''' of 0 or 1.
        ''' </summary>
        Private mMethodInvocationParameters As Data
        Public Property MethodInvocationParameters() As Data
            Set(ByVal Value As Data)
                mMethodInvocationParameters = Value
            End Set
            Get
                Return mMethodInvocationParameters
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.ActionRequestNormal)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)

            mMethodDescriptor = New MethodDescriptor(bytes)

            ' MethodDescriptor has already removed its bytes at this point, so index 0 is the
            ' presence byte. An empty list makes this indexing throw ArgumentOutOfRangeException.
            Dim optionalFlag As Byte = bytes(0)
            bytes.RemoveAt(0)

            ' Any non-zero flag counts as present, so 0x01 and 0xFF both lead to parsing the Data.
            ' Bytes writes 1, so a flag other than 1 does not round-trip byte for byte.
            If optionalFlag <> 0 Then mMethodInvocationParameters = New Data(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get

                Dim retList As New List(Of Byte)

                ' The field order here must match the constructor, because the peer parses the
                ' stream positionally.
                With retList

                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mMethodDescriptor.Bytes)

                    If mMethodInvocationParameters IsNot Nothing Then
                        .Add(1)
                        .AddRange(mMethodInvocationParameters.Bytes)
                    Else
                        .Add(0)
                    End If

                End With

                Return retList

            End Get
        End Property

#End Region

#Region " Metodi Privati "

        Public Overrides Function ToString() As String

            Dim sb As New Text.StringBuilder

            sb.AppendLine(MemberToString("Invoke Id And Priority", mInvokeIdAndPriority))
            sb.AppendLine(MemberToString("Method Descriptor", mMethodDescriptor))
            ' The label is a literal string rather than a TestiApp resource, like the other two
            ' lines of this method.
            sb.AppendLine(MemberToString("Method Invocation Parameters", mMethodInvocationParameters))

            Return sb.ToString

        End Function

#End Region

#Region " Metodi Pubblici "

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
