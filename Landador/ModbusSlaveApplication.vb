' Implements IModbusSlaveApplication for the Modbus slave UI on top of the single
' LandadorApplication passed to the constructor. The forwarded members read the wrapped
' application each time they are accessed, so they reflect its current state.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Drawing
Imports Landador.Configurazione
Imports Landador.McLog
Imports Landador.ModbusUI

''' <summary>
''' Adapter for the Modbus slave UI. Every member except Icon and MainForm forwards to the
''' shared LandadorApplication, so setting Modificato here marks the whole project as modified.
''' </summary>
Friend Class ModbusSlaveApplication
	Implements IModbusSlaveApplication

	Private ReadOnly mLandadorApplication As LandadorApplication
	''' <summary>
	''' This is the only state the adapter owns. It stays Nothing until the UI assigns a form and is
	''' not stored in LandadorApplication.
	''' </summary>
	Private mMainForm As IModbusSlaveForm

	Public Sub New(ByVal landadorApplication As LandadorApplication)
		mLandadorApplication = landadorApplication
	End Sub

	Public ReadOnly Property DriverAvviato() As Boolean Implements IModbusSlaveApplication.DriverAvviato
		Get
			Return mLandadorApplication.DriverAvviato
		End Get
	End Property

	Public ReadOnly Property HTMLHelp() As HTMLHelp Implements IModbusSlaveApplication.HTMLHelp
		Get
			Return mLandadorApplication.HTMLHelp
		End Get
	End Property

	Public ReadOnly Property Logger() As Log Implements IModbusSlaveApplication.Logger
		Get
			Return mLandadorApplication.Logger
		End Get
	End Property

	Public Property Modificato() As Boolean Implements IModbusSlaveApplication.Modificato
		Get
			Return mLandadorApplication.Modificato
		End Get
		Set(ByVal value As Boolean)
			mLandadorApplication.Modificato = value
		End Set
	End Property

	Public ReadOnly Property Icon() As Icon Implements IModbusSlaveApplication.Icon
		Get
			Return AssemblyVersion.Icon
		End Get
	End Property

	Public ReadOnly Property Project() As IModbusSlaveProject Implements IModbusSlaveApplication.Project
		Get
			' Progetto is handed out as IModbusSlaveProject. Under Option Strict this compiles
			' only if the project type implements that interface. Each access returns whatever
			' project is current at that moment.
			Return mLandadorApplication.Progetto
		End Get
	End Property

	Public Property MainForm() As IModbusSlaveForm Implements IModbusSlaveApplication.MainForm
		Get
			Return mMainForm
		End Get
		Set(ByVal value As IModbusSlaveForm)
			mMainForm = value
		End Set
	End Property

End Class
