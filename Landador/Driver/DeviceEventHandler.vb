' Public delegate signature for events carrying a sender and DeviceEventArgs.
Namespace Driver
	Public Delegate Sub DeviceEventHandler(ByVal sender As Object, ByVal e As DeviceEventArgs)
End Namespace
