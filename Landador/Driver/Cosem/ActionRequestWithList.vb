' Holds an action request that invokes several methods at once. It contains an invoke-id/priority
' byte, a list of method descriptors and a list of invocation parameters as Data. The list
' constructor parses the three fields one after another from the same byte list, and Bytes writes
' them out in that order. ToString takes the invoke-id label from the TestiApp resources and uses
' literal names for the two lists.
Imports Landador.Risorse

Namespace Driver.Cosem

    Friend Class ActionRequestWithList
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

        ''' <summary>
        ''' Descriptors and parameters are held as separate lists, and nothing here checks that
        ''' their counts match. Pairing them up is left to the code that builds or reads the PDU.
        ''' </summary>
        Private mMethodDescriptorList As ListOfMethodDescriptor
        Public Property MethodDescriptorList() As ListOfMethodDescriptor
            Set(ByVal Value As ListOfMethodDescriptor)
                mMethodDescriptorList = Value
            End Set
            Get
                Return mMethodDescriptorList
            End Get
        End Property

        Private mMethodInvocationParametersList As ListOfData
        Public Property MethodInvocationParametersList() As ListOfData
            Set(ByVal Value As ListOfData)
                mMethodInvocationParametersList = Value
            End Set
            Get
                Return mMethodInvocationParametersList
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.ActionRequestWithList)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mMethodDescriptorList = New ListOfMethodDescriptor(bytes)
            ' Read last, after the descriptor list has consumed its bytes, because the parameter
            ' list follows it in the stream.
            mMethodInvocationParametersList = New ListOfData(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        ''' <summary>
        ''' Every field is dereferenced, so all three must be set before encoding; otherwise this
        ''' throws NullReferenceException.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get
                Dim retList As New List(Of Byte)
                retList.AddRange(mInvokeIdAndPriority.Bytes)
                retList.AddRange(mMethodDescriptorList.Bytes)
                retList.AddRange(mMethodInvocationParametersList.Bytes)
                Return retList
            End Get
        End Property

#End Region

#Region " Metodi Privati "

        Public Overrides Function ToString() As String

            Dim sb As New Text.StringBuilder

            sb.AppendLine(MemberToString(TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(MemberToString("MethodDescriptorList", mMethodDescriptorList))
            sb.AppendLine(MemberToString("MethodInvocationParametersList", mMethodInvocationParametersList))

            Return sb.ToString

        End Function

#End Region

#Region " Metodi Pubblici "

        ''' <summary>
        ''' Composite PDU, so there is no single value to return.
        ''' </summary>
        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
