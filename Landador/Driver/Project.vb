' Holds a saved project: DLMS connections, schedules, Modbus slaves and a database project, plus
' two lists of mappings. Each mapping joins a DLMS-side variable to either a slave variable or a
' database variable. Mappings are stored as name triples; CheckMappings, run after restoring from
' text, resolves both sides, links them to each other and drops any that fail. It also rebuilds
' the lookup dictionaries keyed by the slave or database variable. ConnectAll opens connections,
' slaves and the database in that order, and DisconnectAll closes them in reverse.
Imports Landador.Common
Imports Landador.Configurazione
Imports Landador.Log
Imports Landador.Modbus
Imports Landador.ModbusUI
Imports Landador.Risorse
Imports Landador.Utils
Imports Landador.Database.Driver
Imports Landador.Mapping
Imports Landador.Extensions

Namespace Driver
Public Class Project
	Inherits UserSettingsBase
	Implements IModbusSlaveProject, IDisposable

	''' <summary>
	''' Both collections are created with this project as their owner.
	''' </summary>
	Private ReadOnly mConnessioni As New Connessioni(Me)
	Private ReadOnly mSchedules As New Schedules(Me)
	Private mOpzioniProgetto As ProjectOptions

	''' <summary>
	''' The getter reads the running application; assignments are ignored.
	''' </summary>
	Public Property AppName() As String Implements ModbusUI.IModbusSlaveProject.AppName
		Get
			Return App.Nome
		End Get
		Set(value As String)
			Return
		End Set
	End Property

	Public Property Version() As String Implements ModbusUI.IModbusSlaveProject.Version
		Get
			Return App.Versione
		End Get
		Set(value As String)
			Return
		End Set
	End Property


	''' <summary>
	''' Reports the current clock, not a stored time; assignments are ignored.
	''' </summary>
	Public Property DateTime() As String Implements ModbusUI.IModbusSlaveProject.DateTime
		Get
			Return Now.ToShortDateString + " " + Now.ToShortTimeString
		End Get
		Set(value As String)
			Return
		End Set
	End Property

	Public Property OpzioniProgetto() As ProjectOptions
		Get
			' Created on first read; both the getter and the setter set Parent back to this
			' project.
			If mOpzioniProgetto Is Nothing Then
				mOpzioniProgetto = New ProjectOptions
				mOpzioniProgetto.Parent = Me
			End If
			Return mOpzioniProgetto
		End Get
		Set(ByVal value As ProjectOptions)
			mOpzioniProgetto = value
			mOpzioniProgetto.Parent = Me
		End Set
	End Property

	Public ReadOnly Property Connessioni() As Connessioni
		Get
			Return mConnessioni
		End Get
	End Property

	Public ReadOnly Property Schedules() As Schedules
		Get
			Return mSchedules
		End Get
	End Property

	''' <summary>
	''' Restores through RestoreFromString, so mappings are checked, then records the path in File.
	''' </summary>
	Public Shared Shadows Function Restore(ByVal file As String) As Project
		Dim testo = FileUtils.ReadFromFile([file])
		Dim prj = Project.RestoreFromString(testo)
		prj.File = [file]
		Return prj
	End Function

	Public Shared Shadows Function RestoreFromString(testo As String) As Project
		Dim prj As Project
		prj = UserSettingsBase.RestoreFromString(Of Project)(testo)
		' After deserializing, mappings hold only name triples; this resolves them before use.
		prj.CheckMappings()
		Return prj
	End Function

	''' <summary>
	''' Unlike the other two restore paths, this one does not run CheckMappings.
	''' </summary>
	Public Shared Shadows Function Restore() As Project
		Return UserSettingsBase.Restore(Of Project)()
	End Function

	Public Sub New()
		MyBase.New(False)
		File = NO_NAME
	End Sub

	Public Sub New(ByVal file As String)
		MyBase.New(file, False)
	End Sub

	''' <summary>
	''' Returns the first connection whose name matches, or Nothing.
	''' </summary>
	Public Function GetConnessione(ByVal name As String) As Connessione
		For Each conn As Connessione In Connessioni
			If conn.Name = name Then Return conn
		Next
		Return Nothing
	End Function

	Public Function IsPresent(ByVal name As String) As Boolean
		For Each conn As Connessione In Connessioni
			If conn.Name = name Then Return True
		Next
		Return False
	End Function


	Public Function GetUniqueConnName(ByVal name As String) As String
		' Example: with "Conn09" taken, the trailing "09" gives root "Conn", n=10 and format "00",
		' so "Conn10" is tried, then "Conn11" and so on. "Conn99" moves on to "Conn100", because
		' the format only pads.
		If Not IsPresent(name) Then Return name
		'Nome = nome+numero
		Dim rx As New System.Text.RegularExpressions.Regex("\d+$")
		Dim m = rx.Match(name)
		' Five digits at most; a longer number, or none, falls through to the suffix form, e.g.
		' "Meter" becomes "Meter_1", then "Meter_2".
		If m.Success And m.Length < 6 Then
			Dim root = name.Substring(0, name.Length - m.Length)
			Dim n = CInt(m.Value) + 1
			Dim format = New String("0"c, m.Length)
			Do
				If Not IsPresent(root + n.ToString(format)) Then
					Return root + n.ToString(format)
				End If
				n += 1
			Loop
		End If
		'Nome = nome_numero
		Dim i = 1
		Do
			If Not IsPresent(name + "_" + CStr(i)) Then
				Return name + "_" + CStr(i)
			End If
			i += 1
		Loop

	End Function

	'Modbus Slave
	Dim WithEvents mSlaves As New Landador.Modbus.ModbusSlaves

	Public ReadOnly Property Slaves() As ModbusSlaves Implements IModbusSlaveProject.Slaves
		Get
			Return mSlaves
		End Get
	End Property

	Private ReadOnly mMBSlaveMappings As New List(Of Mapping.Mapping)
	''' <summary>
	''' Keyed by slave variable, so a slave variable maps to at most one mapping; it is filled only
	''' by checkMBSlaveMappings.
	''' </summary>
	Private ReadOnly mMBSlaveDictionaryVars As New Dictionary(Of Modbus.Variable, Mapping.Mapping)

	Public ReadOnly Property Mappings() As List(Of Mapping.Mapping)
		Get
			Return mMBSlaveMappings
		End Get
	End Property

	''' <summary>
	''' Not serialized; CheckMappings rebuilds it from Mappings.
	''' </summary>
	<Xml.Serialization.XmlIgnore>
	Public ReadOnly Property DictionaryVars() As Dictionary(Of Modbus.Variable, Mapping.Mapping)
		Get
			Return mMBSlaveDictionaryVars
		End Get
	End Property


	''' <summary>
	''' Rebuilds the slave lookup from scratch. A mapping is dropped when either side fails to
	''' resolve. Each slave variable may be mapped only once; a later mapping of the same variable
	''' is dropped.
	''' </summary>
	Private Sub checkMBSlaveMappings()
		' Failed mappings are collected and removed after the loop, because a List cannot change
		' while For Each enumerates it.
		Dim l As New List(Of Mapping.Mapping)
		mMBSlaveDictionaryVars.Clear()
		For Each m In mMBSlaveMappings
			Dim vDLMS = getDlmsVar(m.ParametersMap1)
			If vDLMS Is Nothing Then
				'errore, parametri non validi
				l.Add(m)
				Continue For
			End If
			m.Map1 = New DlmsMap(vDLMS)
			Dim vSlave = getModbusSlaveVar(m.ParametersMap2)
			If vSlave Is Nothing Then
				'errore, parametri non validi
				l.Add(m)
				Continue For
			End If
			If mMBSlaveDictionaryVars.ContainsKey(vSlave) Then
				l.Add(m)
				Continue For
			End If
			m.Map2 = New ModbusSlaveMap(vSlave)
			m.Map1.MappedVar = m.Map2
			m.Map2.MappedVar = m.Map1
			mMBSlaveDictionaryVars.Add(vSlave, m)
		Next

		For Each m In l
			mMBSlaveMappings.Remove(m)
		Next


		' Second pass: each slave variable that no surviving mapping uses is deleted from its
		' memory area, so only mapped slave variables remain.
		Dim keysToRemove As New List(Of Modbus.Variable)

		For Each Slave In mSlaves
			For Each ma In Slave.MemoryAreas

				'roba da ricercare
				keysToRemove.Clear()
				For Each var In ma.Variables
					If Not mMBSlaveDictionaryVars.ContainsKey(var) Then
						keysToRemove.Add(var)
					End If
				Next

				'cancello le chiavi che non matchano
				For Each k In keysToRemove
					ma.Variables.Remove(k)
				Next
				keysToRemove.Clear()

			Next
		Next

	End Sub

	Private Function getModbusSlaveVar(parameters As List(Of String)) As Modbus.Variable
		' The three names pick slave, memory area and variable in turn; any failure along that
		' chain, or a count other than three, yields Nothing.
		If parameters.Count = 3 Then
			Try
				Return mSlaves(parameters(0)).MemoryAreas(parameters(1)).Variables.GetVariable(parameters(2))
			Catch ex As Exception
				Return Nothing
			End Try
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Slave log messages go straight to the application logger.
	''' </summary>
	Private Sub mSlaves_Log(ByVal sender As Object, ByVal e As Landador.McLog.LogEventArgs) Handles mSlaves.Log
		modMain.LandadorApplication.Logger.Write(e.Message, e.Type, True)
	End Sub

	Private Sub mSlaves_ConnectedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSlaves.ConnectedChanged
		Dim slave As Modbus.ModbusSlave = CType(sender, Modbus.ModbusSlave)
		Dim st As String = If(slave.IsConnected, TestiApp.connected, TestiApp.disconnected)
		modMain.LandadorApplication.Logger.WriteInfo(FormatWith("Slave {0}: {1}", slave.Name, st), True)
	End Sub

#Region " IDisposable Support "
	Private disposedValue As Boolean
	''' <summary>
	''' Collections are emptied only when called with disposing True; a second call does nothing.
	''' </summary>
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				mConnessioni.RemoveAll()
				mSlaves.Clear()
				Mappings.Clear()
				mMBSlaveDictionaryVars.Clear()
			End If
		End If
		Me.disposedValue = True
	End Sub

	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

	''' <summary>
	''' Refuses to start with no connections; otherwise opens the DLMS connections, then the slaves,
	''' then the database project.
	''' </summary>
	Public Sub ConnectAll()
		If mConnessioni.Count = 0 Then
			Throw New Exception(TestiCommon.strConnessione1)
		End If


		For Each conn In mConnessioni
			conn.Connetti()
		Next
		mSlaves.ConnectAll()
		mDatabaseProject.ConnectAll()
	End Sub

	Public Sub DisconnectAll()
		' Closes in the reverse order of ConnectAll.
		mDatabaseProject.DisconnectAll()
		mSlaves.DisconnectAll()
		For Each conn In mConnessioni
			conn.Disconnetti()
		Next
	End Sub

	Public Sub CheckMappings()
		' Slave mappings first, then database mappings; both resolve the DLMS side through this
		' project's connections.
		checkMBSlaveMappings()
		checkDatabaseMappings()
	End Sub

#Region "Database Mappings"

	Private mDatabaseProject As New Database.Driver.DatabaseProject
	Private ReadOnly mDatabaseMappings As New List(Of Mapping.Mapping)

	''' <summary>
	''' Same resolution as checkMBSlaveMappings, but the lookup lives in DatabaseProject. A repeated
	''' database variable is caught when Dictionary.Add throws, and unused database variables are
	''' not pruned.
	''' </summary>
	Private Sub checkDatabaseMappings()
		Dim l As New List(Of Mapping.Mapping)
		DatabaseProject.DictionaryVars.Clear()
		For Each m In mDatabaseMappings
			Dim vDLMS = getDlmsVar(m.ParametersMap1)
			If vDLMS Is Nothing Then
				'errore, parametri non validi
				l.Add(m)
				Continue For
			End If
			m.Map1 = New DlmsMap(vDLMS)
			Dim vDB = getDatabaseVar(m.ParametersMap2)
			If vDB Is Nothing Then
				'errore, parametri non validi
				l.Add(m)
				Continue For
			End If
			m.Map2 = New DatabaseMap(vDB)
			m.Map1.MappedVar = m.Map2
			m.Map2.MappedVar = m.Map1
			Try
				DatabaseProject.DictionaryVars.Add(vDB, m)
			Catch ex As Exception
				l.Add(m)
			End Try
		Next
		For Each m In l
			mDatabaseMappings.Remove(m)
		Next
	End Sub

	''' <summary>
	''' Compares the DLMS-side item by reference across both lists; this relies on Map1 holding a
	''' DlmsMap, which the check routines set.
	''' </summary>
	Public Function GetMappings(ByVal variable As Variabile) As List(Of Mapping.Mapping)
		Dim l As New List(Of Mapping.Mapping)
		Dim m As Mapping.Mapping

		For Each m In mMBSlaveMappings
			If CType(m.Map1, DlmsMap).Item Is variable Then l.Add(m)
		Next
		For Each m In mDatabaseMappings
			If CType(m.Map1, DlmsMap).Item Is variable Then l.Add(m)
		Next
		Return l
	End Function

	Private Function getDatabaseVar(parameters As List(Of String)) As Database.Driver.Variabile
		' The names pick connection, device and variable in turn; any failure gives Nothing.
		If parameters.Count = 3 Then
			Try
				Return mDatabaseProject.GetConnessione(parameters(0)).GetDispositivo(parameters(1)).GetVariabile(parameters(2))
			Catch ex As Exception
				Return Nothing
			End Try
		End If
		Return Nothing
	End Function

	Private Function getDlmsVar(parameters As List(Of String)) As IVariable
		If parameters.Count = 3 Then
			Try
				Dim disp = Me.GetConnessione(parameters(0)).GetDispositivo(parameters(1))
				' The device's status variable is matched by name before its ordinary variables.
				If parameters(2) = disp.VariableStatus.Name Then
					Return disp.VariableStatus
				End If
				Return disp.GetVariabile(parameters(2))
			Catch ex As Exception
				Return Nothing
			End Try
		End If
		Return Nothing
	End Function

	Public Property DatabaseProject() As Database.Driver.DatabaseProject
		Get
			Return mDatabaseProject
		End Get
		Set(value As Database.Driver.DatabaseProject)
			mDatabaseProject = value
		End Set
	End Property

	Public ReadOnly Property DatabaseMappings() As List(Of Mapping.Mapping)
		Get
			Return mDatabaseMappings
		End Get
	End Property

#End Region
End Class
End Namespace
