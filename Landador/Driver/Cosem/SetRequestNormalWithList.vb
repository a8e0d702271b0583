' Represents a set request for several attributes at once, made of an invoke id and priority, a
' list of attribute descriptors with selection, and a list of data values. The bytes constructor
' reads the three parts from the front of a shared list in that order, each part taking its own
' bytes. Bytes concatenates them in the same order, with no flags or separators of its own.
Imports Landador.Driver.Cosem
Imports Landador.Extensions

Namespace Driver.Cosem

    Friend Class SetRequestNormalWithList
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

        Private mAttributeDescriptorList As ListOfAttributeDescriptorWithSelection
        Public Property AttributeDescriptorList() As ListOfAttributeDescriptorWithSelection
            Get
                Return mAttributeDescriptorList
            End Get
            Set(Value As ListOfAttributeDescriptorWithSelection)
                mAttributeDescriptorList = Value
            End Set
        End Property

        Private mValueList As ListOfData
        Public Property ValueList() As ListOfData
            Get
                Return mValueList
            End Get
            Set(Value As ListOfData)
                mValueList = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New(SubPduType.SetRequestNormalWithList)
        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            ' No presence flag is read between the parts here, so the value list starts right
            ' after the descriptor list.
            mAttributeDescriptorList = New ListOfAttributeDescriptorWithSelection(bytes)
            mValueList = New ListOfData(bytes)
        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' All three parts must be set before Bytes is read, as a default instance
                    ' leaves them Nothing.
                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mAttributeDescriptorList.Bytes)
                    .AddRange(mValueList.Bytes)
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(Misc.MemberToString("AttributeDescriptorList", mAttributeDescriptorList))
            sb.AppendLine(Misc.MemberToString("ValueList", mValueList))
            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            ' A request carries no single value to return.
            Return Nothing
        End Function

    End Class

End Namespace
