' Wraps the one-byte outcome code of an action. The list constructor takes one byte and accepts it
' only if it names an ActionResultValues member; otherwise it throws PduException. Bytes writes
' the code back as a single byte, and GetValue and ToString expose the enum member.
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver.Cosem

    Public Class ActionResult
        Inherits SubPDU

#Region " Members "

        Private mValue As ActionResultValues
        Public Property Value() As ActionResultValues
            Set(ByVal value As ActionResultValues)
                mValue = value
            End Set
            Get
                Return mValue
            End Get
        End Property

#End Region

#Region " Enumerazioni "

        ''' <summary>
        ''' Backed by Byte, so each member maps one to one onto the wire byte. The numbering has
        ''' gaps (5 to 8, 10, 17 to 249, 251 to 255), and the constructor rejects those values.
        ''' </summary>
        Public Enum ActionResultValues As Byte

            [Success] = 0
            [HardwareFault] = 1
            [TemporaryFailure] = 2
            [ReadWriteDenied] = 3
            [ObjectUndefined] = 4
            [ObjectClassInconsistent] = 9
            [ObjectUnavailable] = 11
            [TypeUnmatched] = 12
            [ScopeOfAccessViolated] = 13
            [DataBlockUnavailable] = 14
            [LongActionAborted] = 15
            [NoLongActionInProgress] = 16
            [OtherReason] = 250

        End Enum

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.ActionResult)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            ' The byte is removed before validation, so a rejected byte is already gone from the
            ' list when the exception propagates.
            Dim val As Byte = bytes(0)
            bytes.RemoveAt(0)

            ' IsDefined checks the exact number: 4 gives ObjectUndefined, 250 gives OtherReason,
            ' and 5 throws.
            If System.Enum.IsDefined(GetType(ActionResultValues), val) Then
                mValue = CType(val, ActionResultValues)
            Else
                Throw New PduException(Me, TestiApp.IllegalValueFound.FormatWith(val.ToString))
            End If

        End Sub

#End Region

#Region " Proprieta' "

        Public Overrides ReadOnly Property Bytes() As List(Of Byte)

            Get
                ' The enum converts implicitly to its underlying Byte value.
                Return New List(Of Byte)(New Byte() {mValue})
            End Get
        End Property

#End Region

#Region " Metodi Pubblici "

        Public Overrides Function ToString() As String
            Return mValue.ToString()
        End Function

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

#End Region

    End Class

End Namespace
