Imports System.Xml.Serialization

Namespace Mapping

	''' <summary>
	''' Links two variables (Map1 the source, Map2 the destination). Only the parameters of the two
	''' sides are saved; the project finds the variables again from them on load.
	''' </summary>
	Public Class Mapping

		Private mMap1, mMap2 As Map
		Private mParametersMap1 As New List(Of String)
		Private mParametersMap2 As New List(Of String)

		Public Sub New()
		End Sub

		Public Sub New(ByVal map1 As Map, ByVal map2 As Map)
			mMap1 = map1
			mMap2 = map2
			map1.MappedVar = map2
			map2.MappedVar = map1
		End Sub

		<XmlIgnore()>
		Public Property Map1 As Map
			Get
				Return mMap1
			End Get
			Set(ByVal value As Map)
				mMap1 = value
			End Set
		End Property

		<XmlIgnore()>
		Public Property Map2 As Map
			Get
				Return mMap2
			End Get
			Set(ByVal value As Map)
				mMap2 = value
			End Set
		End Property

		Public Property ParametersMap1 As List(Of String)
			Get
				If mMap1 IsNot Nothing Then Return mMap1.Parameters
				Return mParametersMap1
			End Get
			Set(ByVal value As List(Of String))
				mParametersMap1 = value
			End Set
		End Property

		Public Property ParametersMap2 As List(Of String)
			Get
				If mMap2 IsNot Nothing Then Return mMap2.Parameters
				Return mParametersMap2
			End Get
			Set(ByVal value As List(Of String))
				mParametersMap2 = value
			End Set
		End Property

	End Class

End Namespace
