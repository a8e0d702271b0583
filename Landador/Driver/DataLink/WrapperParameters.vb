' Holds the two ports WrapperTCP splits into header bytes.
Namespace Driver.DataLink
Friend Class WrapperParameters

    Public SourcePort As UInt16
    Public DestinationPort As UInt16

End Class
End Namespace
