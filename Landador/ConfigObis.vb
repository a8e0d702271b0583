' Builds the OBIS code catalogue by restoring it from the embedded ObisCodes.xml resource and then
' reading the ObisTables XML string into that catalogue's dataset.
Imports Landador.Utils

Friend Class ConfigObis

	Private ReadOnly mObisCodes As Obis.ObisCodes

	Public Sub New()
		Using stream = getResourceStream("ObisCodes.xml")
			mObisCodes = Obis.ObisCodes.Restore(stream)
		End Using
		Dim r As New IO.StringReader(Landador.Config.Res.ObisTables)
		mObisCodes.ObisDS.ReadXml(r)
	End Sub

	Public ReadOnly Property ObisCodes() As Obis.ObisCodes
		Get
			Return mObisCodes
		End Get
	End Property

	Private Overloads Function getResourceStream(ByVal nome As String) As IO.Stream
		Dim a = Reflection.Assembly.GetExecutingAssembly
		Dim ns As String = GetType(ConfigObis).Namespace
		' Manifest resource names are the namespace, a dot, then the file name.
		Return a.GetManifestResourceStream(ns & "." & nome)
	End Function

End Class
