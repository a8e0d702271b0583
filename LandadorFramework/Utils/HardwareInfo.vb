Namespace Utils

	Public NotInheritable Class HardwareInfo

		Private Sub New()
		End Sub

		''' <summary>Platform kinds an installation code carries (its high nibble, 0 to 5).</summary>
		Public Enum Platforms
			Unknown = 0
			Windows32 = 1
			Windows64 = 2
			Linux32 = 3
			Linux64 = 4
			MacOS = 5
		End Enum

	End Class

End Namespace
