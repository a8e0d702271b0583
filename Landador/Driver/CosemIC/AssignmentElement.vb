' Pairs a SAP number with a logical device name. Clone makes a deep copy by XML-serializing the
' object to memory and reading it back.
Imports System.IO
Imports System.ServiceModel
Imports System.Xml.Serialization
Namespace Driver.CosemIC

  Public Class AssignmentElement

    Public Property Sap As UShort
    Public Property LogicalDeviceName As String

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor in order to build the copy.
    ''' </summary>
    Sub New()

    End Sub

    Public Function Clone() As AssignmentElement
      Dim xmls As New MemoryStream
      Dim serializer As New XmlSerializer(Me.GetType)
      serializer.Serialize(xmls, Me) ' serializes the class
      ' The stream has to be rewound, or deserialization would start at the end of the written
      ' XML.
      xmls.Position = 0
      Dim result = CType(serializer.Deserialize(xmls), AssignmentElement) 'deserializes the stream from the serializer
      Return result
    End Function
  End Class

End Namespace
