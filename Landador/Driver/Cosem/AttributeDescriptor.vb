' Identifies one attribute of one object by class id, instance id and attribute id, and converts
' between that triple and its byte form. The list constructor reads the three fields from the
' shared list in the order class, instance, attribute. Bytes emits them in the same order, and
' ToString places them on separate indented lines. Unlike most classes here, it does not inherit
' SubPDU.
Imports Landador.Enumerazioni

Namespace Driver.Cosem

    Public Class AttributeDescriptor

#Region " Members "

        Private mAttributeId As AttributeId
        Private mClassId As ClassId
        Private mInstanceId As InstanceId

        Public Property ClassId() As ClassId
            Set(ByVal Value As ClassId)
                mClassId = Value
            End Set
            Get
                Return mClassId
            End Get
        End Property

        Public Property InstanceId() As InstanceId
            Set(ByVal Value As InstanceId)
                mInstanceId = Value
            End Set
            Get
                Return mInstanceId
            End Get
        End Property

        Public Property AttributeId() As AttributeId
            Set(ByVal Value As AttributeId)
                mAttributeId = Value
            End Set
            Get
                Return mAttributeId
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds a descriptor from typed values, wrapping each argument in its field type.
        ''' </summary>
        Public Sub New(ByVal instanceId As OctetString, _
                       ByVal classId As Landador.Driver.CosemIC.ClassID, _
                       ByVal attributeId As SByte)


            Me.New()

            mClassId = New ClassId(classId)
            mInstanceId = New InstanceId(instanceId)
            mAttributeId = New AttributeId(attributeId)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            ' ClassId takes two bytes, then InstanceId and AttributeId read what follows, so
            ' reordering these calls would misalign every later field.
            mClassId = New ClassId(bytes)
            mInstanceId = New InstanceId(bytes)
            mAttributeId = New AttributeId(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        ''' <summary>
        ''' All three fields must be set; the parameterless constructor leaves them Nothing, and
        ''' Bytes would then throw.
        ''' </summary>
        Public ReadOnly Property Bytes() As List(Of Byte)

            Get
                Dim retList As New List(Of Byte)
                retList.AddRange(mClassId.Bytes)
                retList.AddRange(mInstanceId.Bytes)
                retList.AddRange(mAttributeId.Bytes)
                Return retList
            End Get

        End Property

#End Region

#Region " Metodi Pubblici "

        Public Overrides Function ToString() As String

            Dim sb As New System.Text.StringBuilder()

            ' The leading empty line makes the member lines start below whatever label this text
            ' is placed after.
            sb.AppendLine()
            sb.AppendLine(Misc.Indent(Misc.MemberToString("ClassId", mClassId)))
            sb.AppendLine(Misc.Indent(Misc.MemberToString("InstanceId", mInstanceId)))
            sb.AppendLine(Misc.Indent(Misc.MemberToString("AttributeId", mAttributeId)))

            Return sb.ToString

        End Function

#End Region

    End Class

End Namespace
