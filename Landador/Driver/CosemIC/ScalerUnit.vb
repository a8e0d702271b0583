Namespace Driver.CosemIC
    ''' <summary>
    ''' scaler_unit of a register: value * 10 ^ Scaler, in Unit.
    ''' </summary>
    Public Class ScalerUnit
        Public Property Scaler As SByte
        Public Property Unit As Units = Units.NotDefined
    End Class
End Namespace
