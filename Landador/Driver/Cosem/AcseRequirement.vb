Namespace Driver.Cosem
    ''' <summary>
    ''' ACSE requirements, a BIT STRING whose bit 0 is the authentication functional unit.
    ''' </summary>
    Friend Class AcseRequirement
        Inherits BerBitStr

        Public Sub New()
            MyBase.New()
            mBits.Add(False)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(bytes)
        End Sub

        Public Property BitAuthenticationFunctionalUnit() As Boolean
            Get
                Return mBits(0)
            End Get
            Set(ByVal value As Boolean)
                mBits(0) = value
            End Set
        End Property
    End Class
End Namespace
