' Represents an exception response PDU made of exactly two bytes: a state error followed by a
' service error. The byte constructor checks both values against their enums before consuming
' anything, and Bytes writes them back in the same order. Unlike the other PDUs here, no
' decryption or encryption step is involved.
Namespace Driver.Cosem
    Friend Class ExceptionResponse
        Inherits PDU

        Protected mServiceError As ExceptionServiceErrorValues
        Protected mStateError As ExceptionStateErrorValues

        Public Property ServiceError() As ExceptionServiceErrorValues
            Get
                Return mServiceError
            End Get
            Set(ByVal value As ExceptionServiceErrorValues)
                mServiceError = value
            End Set
        End Property

        Public Property StateError() As ExceptionStateErrorValues
            Get
                Return mStateError
            End Get
            Set(ByVal value As ExceptionStateErrorValues)
                mStateError = value
            End Set
        End Property

        Public Enum ExceptionServiceErrorValues
            OperationNotPossible = 1
            ServiceNotSupported = 2
            OtherReason = 3
        End Enum

        Public Enum ExceptionStateErrorValues
            ServiceNotAllowed = 1
            ServiceUnknown = 2
        End Enum

        ''' <summary>
        ''' The parameterless base constructor is used, so no device is attached.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Reads byte 0 as the state error and byte 1 as the service error. For example, {1, 2, …}
        ''' gives ServiceNotAllowed and ServiceNotSupported. A list shorter than two bytes fails on
        ''' indexing.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            Dim state As Integer = bytes.Item(0)
            If [Enum].IsDefined(GetType(ExceptionStateErrorValues), state) Then
                mStateError = state
            Else
                ' This throws before any byte is removed, so on a bad value the caller's list is
                ' left unchanged.
                Throw New PduException("ExceptionResponse: Illegal value byte 0 - found " & state.ToString)
            End If

            state = bytes.Item(1)
            If [Enum].IsDefined(GetType(ExceptionServiceErrorValues), state) Then
                mServiceError = state
            Else
                Throw New PduException("ExceptionResponse: Illegal value byte 1 - found " & state.ToString)
            End If
            ' Both bytes are removed only after both have validated.
            bytes.RemoveRange(0, 2)
        End Sub

        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                ' The order matches parsing, state first, so a parsed response serializes back to
                ' the same two bytes.
                Return New List(Of Byte) From {CByte(mStateError), CByte(mServiceError)}
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb = New System.Text.StringBuilder
            sb.AppendLine("ExceptionResponse:")
            sb.AppendLine(Misc.MemberToString("State Error", mStateError))
            sb.Append(Misc.MemberToString("Service Error", mServiceError))
            Return sb.ToString
        End Function
    End Class
End Namespace
