Imports System.ServiceModel
Imports Landador.McLog

Namespace Communication
	''' <summary>
	''' Workflow for the client
	''' 1 - ClientService instance calls Connect()
	''' 2 - this request is processed by the Server, that calls client channel callback method ApplicationStatusChange() and SendSettings() to init the client
	''' The contract for the Server (in order to be called by the Client instances)
	''' </summary>
	<ServiceContract(Namespace:="http://Landador.Communication",
																	SessionMode:=SessionMode.Required,
																	CallbackContract:=GetType(IServiceChannelCallback))>
	Public Interface IServiceChannel

#Region " Channel Services "

		''' <summary>
		''' Two-way call, so the client waits until the server accepts the session. GetSettings is
		''' marked non-initiating, so calling it before Connect fails because SessionMode is
		''' Required.
		''' </summary>
		<OperationContract(IsOneWay:=False, IsInitiating:=True)>
		Sub Connect()
		''' <summary>
		''' Terminating, so the session ends after this call and the same channel cannot carry
		''' further calls.
		''' </summary>
		<OperationContract(IsOneWay:=True, IsTerminating:=True)>
		Sub Disconnect()

		''' <summary>
		''' One-way with no return value, so the settings can reach the client only through a
		''' callback such as SendSettings.
		''' </summary>
		<OperationContract(IsOneWay:=True, IsInitiating:=False)>
		Sub GetSettings()
		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub SetSettings(ByVal serviceSetting As ServiceSettings)

		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub StartApplication()
		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub StopApplication()
		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub RefreshApplication()

		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub SetAppSettings(ByVal impLog As ImpostazioniLog)
#End Region

	End Interface

	''' <summary>
	''' The contract for the client instances (in order to be called by the Server)
	''' </summary>
	Public Interface IServiceChannelCallback

#Region " Channel Services "

		''' <summary>
		''' All callbacks are one-way, so the server does not wait for a client's reply when it
		''' calls them.
		''' </summary>
		<OperationContract(IsOneWay:=True)>
		Sub ShutdownRequest()

		<OperationContract(IsOneWay:=True)>
		Sub ApplicationStatusChange(ByVal isStarted As Boolean, ByVal impLog As ImpostazioniLog)

		<OperationContract(IsOneWay:=True)>
		Sub SendSettings(ByVal serviceSetting As ServiceSettings)

		<OperationContract(IsOneWay:=True)>
		Sub SendLog(ByVal str As String, ByVal tipo As TipoLog)
#End Region

	End Interface

End Namespace
