Imports System.IO
Imports System.Xml.Serialization

Namespace Configurazione

	''' <summary>
	''' Base of the settings and document classes: saved and restored with XmlSerializer (public
	''' read/write properties and fields of the concrete type) to a file, a stream or a string.
	''' File is the file last saved to or restored from; with useDefaultFile a new instance starts
	''' with the type's default file in the user's application data.
	''' </summary>
	Public MustInherit Class UserSettingsBase

		Public Sub New()
			Me.New(True)
		End Sub

		Public Sub New(ByVal file As String)
			Me.New(file, True)
		End Sub

		Public Sub New(ByVal useDefaultFile As Boolean)
			Me.File = If(useDefaultFile, DefaultFile(Me.GetType()), String.Empty)
		End Sub

		Public Sub New(ByVal file As String, ByVal useDefaultFile As Boolean)
			Me.File = If(String.IsNullOrEmpty(file) AndAlso useDefaultFile, DefaultFile(Me.GetType()), file)
		End Sub

		<XmlIgnore()>
		Public Property File As String

		''' <summary>%AppData%\&lt;App.Nome&gt;\&lt;type name&gt;.xml</summary>
		Public Shared Function DefaultFile(ByVal type As Type) As String
			Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), App.Nome, type.Name & ".xml")
		End Function

		Public Shared Function Restore(Of T As UserSettingsBase)(ByVal file As String) As T
			Dim ret As T
			Using fs As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
				ret = Restore(Of T)(fs)
			End Using
			ret.File = file
			Return ret
		End Function

		''' <summary>Restores from the type's default file.</summary>
		Public Shared Function Restore(Of T As UserSettingsBase)() As T
			Return Restore(Of T)(DefaultFile(GetType(T)))
		End Function

		Public Shared Function Restore(Of T As UserSettingsBase)(ByVal stream As Stream) As T
			Return DirectCast(New XmlSerializer(GetType(T)).Deserialize(stream), T)
		End Function

		Public Shared Function RestoreFromString(Of T As UserSettingsBase)(ByVal xml As String) As T
			Using sr As New StringReader(xml)
				Return DirectCast(New XmlSerializer(GetType(T)).Deserialize(sr), T)
			End Using
		End Function

		Public Sub Save()
			Save(File)
		End Sub

		''' <summary>
		''' Writes the settings to file, which becomes File. The XML is built in memory first, so a
		''' failing serialization leaves the old file as it was.
		''' </summary>
		Public Sub Save(ByVal file As String)
			Dim bytes() As Byte
			Using ms As New MemoryStream
				Call New XmlSerializer(Me.GetType()).Serialize(ms, Me)
				bytes = ms.ToArray
			End Using
			Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(file))
			Directory.CreateDirectory(folder)
			IO.File.WriteAllBytes(file, bytes)
			Me.File = file
		End Sub

		''' <summary>A deep copy made by an XML round trip; File is copied too.</summary>
		Public Function Clone() As UserSettingsBase
			Dim serializer As New XmlSerializer(Me.GetType())
			Using ms As New MemoryStream
				serializer.Serialize(ms, Me)
				ms.Position = 0
				Dim copy = DirectCast(serializer.Deserialize(ms), UserSettingsBase)
				copy.File = Me.File
				Return copy
			End Using
		End Function

	End Class

End Namespace
