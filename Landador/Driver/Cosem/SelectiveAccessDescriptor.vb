' Pairs an access selector with its access parameters and encodes them as the selector bytes
' followed by the parameter bytes. It is not a SubPDU; the request classes embed it after a
' presence flag that they handle themselves.
Imports Landador.Extensions

Namespace Driver.Cosem

    Friend Class SelectiveAccessDescriptor

        Private mAccessSelector As TypeUnsigned8
        Public Property AccessSelector() As TypeUnsigned8
            Get
                Return mAccessSelector
            End Get
            Set(value As TypeUnsigned8)
                mAccessSelector = value
            End Set
        End Property

        Private mAccessParameters As Data
        Public Property AccessParameters As Data
            Get
                Return mAccessParameters
            End Get
            Set(value As Data)
                mAccessParameters = value
            End Set
        End Property

        Public Sub New()
            ' Both parts start as new objects, so neither is Nothing on a default instance.
            mAccessSelector = New TypeUnsigned8
            mAccessParameters = New Data
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mAccessSelector = New TypeUnsigned8(bytes)
            ' Parameters are parsed only if bytes remain after the selector. Otherwise the empty
            ' Data from the default constructor stays in place.
            If bytes.Count > 0 Then
                mAccessParameters = New Data(bytes)
            End If
        End Sub

        Public ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    .AddRange(mAccessSelector.Bytes)
                    .AddRange(mAccessParameters.Bytes)
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine()

            sb.AppendLine(Misc.Indent(Misc.MemberToString("Access Selector", mAccessSelector)))
            sb.AppendLine(Misc.Indent("- Access Parameters:"))
            ' Parameters can still be Nothing if set that way through the property, and this check
            ' keeps ToString from failing.
            If mAccessParameters IsNot Nothing Then sb.AppendLine(Misc.Indent(Misc.Indent(mAccessParameters.ToString)))
            Return sb.ToString
        End Function

    End Class

End Namespace
