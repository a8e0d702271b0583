' Wraps one of five access-selector sub-PDUs together with a one-byte tag. The tag comes from the
' runtime type when Value is set and from the first input byte when decoding. Decoding consumes
' the tag and lets the chosen child constructor consume the rest of the list. Bytes writes the tag
' followed by the child's own bytes.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Xml.Serialization
Imports Landador.Extensions

Namespace Driver.Cosem

  ''' <summary>
  ''' Represents VariableAccessSpecification.
  ''' </summary>
  Friend Class VariableAccessSpecification
    Inherits PDU

#Region " Enums "

    ''' <summary>
    ''' Represents variable access specification type values.
    ''' </summary>
    Enum VariableAccessSpecificationType
      ''' <summary>
      ''' The enum numbers are the wire tags, so a cast between byte and enum is all the encoding
      ''' needs.
      ''' </summary>
      ObjectName = 2
      ParametrisedAccess = 4
      BlockNumberAccess = 5
      ReadDataBlockAccess = 6
      WriteDataBlockAccess = 7
    End Enum

#End Region ' Enums

#Region " Members "

    Private mVasType As VariableAccessSpecificationType
    ''' <summary>
    ''' mValue and mVasType are kept consistent by the Value setter and the byte constructor.
    ''' </summary>
    Private mValue As SubPDU

#End Region ' Members

#Region " Properties "

    ''' <summary>
    ''' Returns or sets variable access specification.
    ''' </summary>
    Public Property Value() As SubPDU
      Get
        Return mValue
      End Get
      Set(value As SubPDU)

        ' The type checks run in this order, and the first one that matches sets the tag. A value
        ' of any other SubPDU type throws and leaves both fields unchanged.
        If TypeOf value Is ObjectName Then
          mVasType = VariableAccessSpecificationType.ObjectName
        ElseIf TypeOf value Is ParametrisedAccess Then
          mVasType = VariableAccessSpecificationType.ParametrisedAccess
        ElseIf TypeOf value Is BlockNumberAccess Then
          mVasType = VariableAccessSpecificationType.BlockNumberAccess
        ElseIf TypeOf value Is ReadDataBlockAccess Then
          mVasType = VariableAccessSpecificationType.ReadDataBlockAccess
        ElseIf TypeOf value Is WriteDataBlockAccess Then
          mVasType = VariableAccessSpecificationType.WriteDataBlockAccess
        Else
          Throw New PduException("VariableAccessSpecification: Unexpected value type " + value.[GetType]().Name)
        End If

        mValue = value
      End Set
    End Property

    ''' <summary>
    ''' Returns variable access specification type.
    ''' </summary>
    Public ReadOnly Property VasType() As VariableAccessSpecificationType
      Get
        Return mVasType
      End Get
    End Property

#End Region ' Properties

#Region " Methods "

    ''' <summary>
    ''' Leaves mValue as Nothing, so Value must be set before Bytes or ToString are called.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal value As SubPDU)
      Me.New()
      ' Goes through the property so that the tag is derived from the value's type.
      Me.Value = value
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
      Me.New()
      ' Reads and removes the tag before dispatching, so each child sees the list starting at its
      ' own data.
      Dim val As Integer = bytes(0)
      bytes.RemoveAt(0)
      Select Case val
        Case &H2
          mValue = New ObjectName(bytes)
          Exit Select
        Case &H4
          mValue = New ParametrisedAccess(bytes)
          Exit Select
        Case &H5
          mValue = New BlockNumberAccess(bytes)
          Exit Select
        Case &H6
          mValue = New ReadDataBlockAccess(bytes)
          Exit Select
        Case &H7
          mValue = New WriteDataBlockAccess(bytes)
          Exit Select
        Case Else
          Throw New PduException("VariableAccessSpecification: Unexpected tag 1 " + val.ToString())
      End Select
      ' Set only after a successful parse; only the five listed tags reach this line, so the cast
      ' always names a member.
      mVasType = CType(val, VariableAccessSpecificationType)
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
      Get
        ' Example: a ReadDataBlockAccess value encodes as 6, followed by its flag, block number
        ' and data bytes.
        Dim bs As New List(Of Byte)() From {CByte(mVasType)}
        bs.AddRange(mValue.Bytes)
        Return bs
      End Get
    End Property

    Public Overrides Function ToString() As String
      Dim sb As New StringBuilder()
      ' Uses the tag's enum name as the label for the child's text.
      sb.Append(Misc.MemberToString(mVasType.ToString(), mValue.ToString()))

      Return sb.ToString()
    End Function

#End Region '  Methods

  End Class

End Namespace
