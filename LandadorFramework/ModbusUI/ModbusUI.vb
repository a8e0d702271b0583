Namespace ModbusUI

	''' <summary>
	''' Il progetto visto dalla finestra degli slave.
	''' </summary>
	Public Interface IModbusSlaveProject
		Property AppName As String
		Property Version As String
		Property DateTime As String
		ReadOnly Property Slaves As Modbus.ModbusSlaves
	End Interface

	''' <summary>
	''' L'applicazione vista dalla finestra degli slave.
	''' </summary>
	Public Interface IModbusSlaveApplication
		ReadOnly Property DriverAvviato As Boolean
		ReadOnly Property HTMLHelp As HTMLHelp
		ReadOnly Property Logger As McLog.Log
		Property Modificato As Boolean
		ReadOnly Property Icon As Icon
		ReadOnly Property Project As IModbusSlaveProject
		Property MainForm As IModbusSlaveForm
	End Interface

	Public Interface IModbusSlaveForm
	End Interface

	''' <summary>
	''' Lingua dei testi delle finestre degli slave (italiano o inglese, dalla cultura dell'interfaccia).
	''' </summary>
	Public NotInheritable Class ModbusUIConfig
		Private Shared mItaliano As Boolean = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"

		Private Sub New()
		End Sub

		''' <summary>Rilegge la lingua dalla cultura dell'interfaccia del thread corrente.</summary>
		Public Shared Sub UpdateLanguage()
			mItaliano = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
		End Sub

		Friend Shared Function Testo(ByVal it As String, ByVal en As String) As String
			Return If(mItaliano, it, en)
		End Function
	End Class

End Namespace
