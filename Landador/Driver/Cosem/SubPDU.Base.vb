' Base for sub-PDU types: each subclass supplies its encoded bytes and a value, and the base turns
' that value into display text or a culture-independent string, chosen by the stored SubPduType.
Imports System.Collections.Generic
Imports System.Xml.Serialization

Namespace Driver.Cosem
Public MustInherit Class SubPDU 'Not used to declare variables. Used as a base for specilized SubPDU objects

    ''' <summary>
    ''' ToInvariantString casts Me by this value, so it must match the subclass's actual type.
    ''' </summary>
    Protected mSubPduType As SubPduType = SubPduType.None

    <XmlIgnore()>
    Public MustOverride ReadOnly Property Bytes() As List(Of Byte)
    Public MustOverride Function GetValue() As Object
    Public Sub New()

    End Sub

    Protected Sub New(ByVal type As SubPduType)
        mSubPduType = type
    End Sub

    Public Overridable ReadOnly Property ValueToString As String
        Get 'this function is only used to display value GUI
            Dim strValue As String = String.Empty
            ' A value of Nothing gives an empty string.
            If GetValue() IsNot Nothing Then
                strValue = GetValue().ToString()
            End If
            Return strValue
        End Get
    End Property
    Public Property SubPduType As SubPduType
        Get
            Return mSubPduType
        End Get
        Set(ByVal value As SubPduType)
            mSubPduType = value
        End Set
    End Property

    Public ReadOnly Property ToInvariantString As String
        Get

            Dim s As String
            ' Floats are formatted with the invariant culture so the decimal separator is a point
            ' whatever the current culture is; all other types fall back to ValueToString.
            Select Case mSubPduType
                Case SubPduType.TypeFloat32
                    s = (DirectCast(Me, TypeFloat32)).Value.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Case SubPduType.TypeFloat64
                    s = (DirectCast(Me, TypeFloat64)).Value.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Case Else
                    s = ValueToString()
            End Select
            Return s
        End Get
    End Property


End Class
End Namespace
