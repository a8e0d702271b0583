Namespace Driver.Cosem
    ''' <summary>
    ''' Encodes and decodes exactly like SequenceArray; only the type tag differs. The tag is set
    ''' after the base constructor has run.
    ''' </summary>
    Public Class SequenceStructure : Inherits SequenceArray

#Region " Constructors "

        Public Sub New()
            Me.mSubPduType = SubPduType.SequenceStructure
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(bytes)
            Me.mSubPduType = SubPduType.SequenceStructure
        End Sub


#End Region

    End Class
End Namespace
