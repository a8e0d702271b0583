' A plain field container for addresses and negotiation values. HdlcProtocol's constructor reads
' it once to build its frame addresses and its HdlcNegotiation.
Namespace Driver.DataLink
Friend Class HdlcParameters

    Public ClientMACAddress As UInt16
    Public ServerAddressSize As Integer
    Public ServerUpperMACAddressValue As UInt16
    Public ServerLowerMACAddressValue As UInt16

    Public SetupVersion As Integer
    Public UseFrameSize As Boolean
    Public MaxInfoFieldLengthReceive As UInt16
    Public MaxInfoFieldLengthTransmit As UInt16
    Public WindowSizeReceive As UInt32
    Public WindowSizeTransmit As UInt32

End Class

End Namespace
