' Represents the outcome of one action: an action result followed by optional return parameters
' behind a one-byte presence flag. The bytes constructor consumes these from the front of a shared
' list, and Bytes writes the same layout. A response without parameters therefore encodes as the
' result bytes plus a single 0.
Imports Landador.Extensions

Namespace Driver.Cosem

    Public Class SingleActionResponse
        Inherits SubPDU

        Private mResult As ActionResult
        Public Property Result() As ActionResult
            Get
                Return mResult
            End Get
            Set(value As ActionResult)
                mResult = value
            End Set
        End Property

        Private mReturnParameters As Data
        Public Property ReturnParameters() As Data
            Get
                Return mReturnParameters
            End Get
            Set(value As Data)
                mReturnParameters = value
            End Set
        End Property

        Public Sub New()
            MyBase.New(SubPduType.SingleActionResponse)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()

            ' No invoke id is read first; the result starts at the head of the list.
            mResult = New ActionResult(bytes)
            Dim b As Byte = bytes(0)
            bytes.RemoveAt(0)
            ' Any non-zero flag means return parameters follow. With a zero flag, ReturnParameters
            ' stays Nothing.
            If b > 0 Then mReturnParameters = New Data(bytes)

        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    .AddRange(mResult.Bytes)

                    If mReturnParameters IsNot Nothing Then
                        ' A present value is flagged as 1, regardless of the flag that was parsed.
                        .Add(&H1)
                        .AddRange(mReturnParameters.Bytes)
                    Else
                        .Add(&H0)
                    End If

                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString("ActionResult", mResult))
            ' The parameters section is left out entirely when it is absent.
            If mReturnParameters IsNot Nothing Then
                sb.AppendLine(Misc.AddTrattino("ReturnParameters:"))
                sb.AppendLine(Misc.Indent(mReturnParameters.ToString()))
            End If

            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

    End Class

End Namespace
