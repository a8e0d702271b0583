' Models a short-name association object whose logical name defaults to 00-00-28-00-00-FF and base
' name to &HFA00. Attribute and method short names are computed from the base name in steps of 8,
' with method names shifted by the offset GetActionInfo returns for this class. The list
' properties wrap these names into request specifications.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
Public Class AssociationSN
    Inherits BaseIC

    Public Sub New()
        ' default Logical Name
        LogicalName.ValueString = "00-00-28-00-00-FF"
        BaseName.Value = CUShort(&HFA00)
        ' Set after BaseIC's constructor runs, so it replaces ClassID.Base; GetActionInfo reads it
        ' to pick method offset 32 and count 8.
        mClassID = ClassID.AssociationSN
    End Sub

    Public Enum AttributeIDs As SByte
        All = 0
        LogicalName = 1
        ObjectList = 2
    End Enum

    Public Enum MethodIDs As SByte
        ReadByLogicalName = 3
        GetAttributesMethods = 4
        ChangeLLSsecret = 5
        ChangeHLSsecret = 6
        ReplyToHLSauthentication = 8
    End Enum

    Default Public Overrides ReadOnly Property ObjectNames(attributeID As SByte) As ObjectName
        Get
            ' Only LogicalName (1) and ObjectList (2) pass, because All (0) is excluded. With the
            ' default base name, ObjectList gives &HFA00 + 8 = &HFA08.
            If System.Enum.IsDefined(GetType(AttributeIDs), attributeID) AndAlso (attributeID > 0) Then
                Return New ObjectName With {.Value = CUShort(BaseName.Value + CUShort(8 * (attributeID - 1)))}
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property MethodNames(methodID As SByte) As ObjectName
        Get
            Dim value, count As UShort
            ' Method IDs outside the enum, such as 1, 2 or 7, yield Nothing instead of an error.
            If System.Enum.IsDefined(GetType(MethodIDs), methodID) Then
                GetActionInfo(value, count)
                ' With count 8, every enum member passes; this throws only if mClassID maps to a
                ' smaller count.
                If methodID > count Then
                    Throw New ArgumentException("methodID")
                Else
                    ' Example: ReplyToHLSauthentication (8) with the default base name gives 32 +
                    ' &HFA00 + 56 = &HFA58.
                    Return New ObjectName With {.Value = CUShort(value + BaseName.Value + CUShort(8 * (methodID - 1)))}
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' ObjectList returns this same instance, so callers fill and read it directly.
    ''' </summary>
    Protected mObjectList As New List(Of ObjectListElement)
    Public ReadOnly Property ObjectList() As List(Of ObjectListElement)
        Get
            Return mObjectList
        End Get
    End Property
   
    Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
        Get
            Return New List(Of VariableAccessSpecification) From _
                   {New VariableAccessSpecification(ObjectNames(AttributeIDs.ObjectList))}
        End Get
    End Property

    Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
        Get
            ' Empty, so no attributes of this class are checked by descriptor.
            Return New List(Of AttributeDescriptor)
        End Get
    End Property

    Friend ReadOnly Property ListOfVASreplyToHlsAuthentication() As List(Of VariableAccessSpecification)
        Get
            ' Targets &HFA58 with the default base name.
            Return New List(Of VariableAccessSpecification) From _
                   {New VariableAccessSpecification(MethodNames(MethodIDs.ReplyToHLSauthentication))}
        End Get
    End Property

End Class
End Namespace
