' Friend delegate signatures for the ActionCon, WriteCon, SetCon and ReadGetCon events, each
' taking a sender and its own event-args type.
Namespace Driver.Cosem

	Friend Delegate Sub ActionConEventHandler(ByVal sender As Object, ByVal e As ActionConEventArgs)
	Friend Delegate Sub WriteConEventHandler(ByVal sender As Object, ByVal e As WriteConEventArgs)
	Friend Delegate Sub SetConEventHandler(ByVal sender As Object, ByVal e As SetConEventArgs)
	Friend Delegate Sub ReadGetConEventHandler(ByVal sender As Object, ByVal e As ReadGetConEventArgs)
End Namespace
