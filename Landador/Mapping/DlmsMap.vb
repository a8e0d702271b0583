Imports System.Xml.Serialization
Imports Landador.Communication
Imports Landador.Driver
Namespace Mapping
''' <summary>
''' Bridges one driver variable, either a Variabile or a VarInternal, to the inherited MappedVar:
''' updates of the item are pushed into MappedVar, and Write sends values back to the item.
''' </summary>
Public Class DlmsMap
    Inherits Map
    Sub New(item As IVariable)
        mItem = item
    End Sub
    ''' <summary>
    ''' Because this field is declared WithEvents, assigning it through the constructor or the Item
    ''' setter moves the Updated handler to the new variable.
    ''' </summary>
    Private WithEvents mItem As IVariable
    ''' <summary>
    ''' The list holds the connection, device and variable names in that order; it is empty when
    ''' there is no item or its device or connection is missing.
    ''' </summary>
    Public Overrides ReadOnly Property Parameters As List(Of String)
        Get
            Dim paramList As New List(Of String)()
            If mItem IsNot Nothing Then
                If Not isVarInternal() Then
                    Dim reg = DirectCast(mItem, Variabile)
                    If reg.Dispositivo IsNot Nothing AndAlso reg.Dispositivo.Connessione IsNot Nothing Then
                        paramList.Add(reg.Dispositivo.Connessione.Name)
                        paramList.Add(reg.Dispositivo.Name)
                        paramList.Add(reg.Name)
                    End If
                Else
                    Dim reg = DirectCast(mItem, VarInternal)
                    If reg.Dispositivo IsNot Nothing AndAlso reg.Dispositivo.Connessione IsNot Nothing Then
                        paramList.Add(reg.Dispositivo.Connessione.Name)
                        paramList.Add(reg.Dispositivo.Name)
                        paramList.Add(reg.Name)
                    End If
                End If
            End If

            Return paramList
        End Get
    End Property
    <XmlIgnore()> _
    Public Property Item As IVariable
        Get
            Return mItem
        End Get
        Set(value As IVariable)
            mItem = value
        End Set
    End Property
    ''' <summary>
    ''' Date and time values are written as decimal digit numbers: for 2023-07-05 14:03:09, dp =
    ''' 230705 and tp = 140309 (the hour is not padded, so 09:03:09 gives 90309); for TypeDateTime,
    ''' tp's bytes come first, so on a little-endian machine b64 = 230705 &lt;&lt; 32 | 140309. A
    ''' value that is not a DateTime writes nothing.
    ''' </summary>
    Private Sub mItem_Updated(sender As Object, e As EventArgs) Handles mItem.Updated
        If MappedVar IsNot Nothing Then
            Select Case mItem.Datatype
                Case ProtocolDataType.TypeDateTime
                    If TypeOf (mItem.Value) Is DateTime Then
                        Dim d = CType(mItem.Value, DateTime)
                        Dim dp = CUInt(d.Year.ToString.Substring(2) & d.Month.ToString("00") & d.Day.ToString("00"))
                        Dim tp = CUInt(d.Hour.ToString & d.Minute.ToString("00") & d.Second.ToString("00"))
                        Dim bytes As New List(Of Byte)()
                        bytes.AddRange(BitConverter.GetBytes(tp))
                        bytes.AddRange(BitConverter.GetBytes(dp))
                        Dim b64 As UInt64 = BitConverter.ToUInt64(bytes.ToArray(), 0)
                        MappedVar.Write(b64)
                    End If
                Case ProtocolDataType.TypeDate
                    If TypeOf (mItem.Value) Is DateTime Then
                        Dim d = CType(mItem.Value, DateTime)
                        Dim dp = CUInt(d.Year.ToString.Substring(2) & d.Month.ToString("00") & d.Day.ToString("00"))
                        MappedVar.Write(dp)
                    End If
                Case ProtocolDataType.TypeTime
                    If TypeOf (mItem.Value) Is DateTime Then
                        Dim d = CType(mItem.Value, DateTime)
                        Dim tp = CUInt(d.Hour.ToString & d.Minute.ToString("00") & d.Second.ToString("00"))
                        MappedVar.Write(tp)
                    End If
                Case Else
                    MappedVar.Write(mItem.Value)
            End Select

        End If
    End Sub
    ''' <summary>
    ''' With no item, the write is silently dropped.
    ''' </summary>
    Public Overrides Sub Write(o As Object)
        If mItem IsNot Nothing Then mItem.WriteValue(o)
    End Sub
    ''' <summary>
    ''' An internal variable answers for itself; any other item always counts as writable.
    ''' </summary>
    Public Overrides ReadOnly Property IsWritable As Boolean
        Get
            If isVarInternal() Then
                Return mItem.IsWritable
            Else
                Return True
            End If
        End Get
    End Property

    Public Overrides Function GetValue() As Object
        If mItem Is Nothing Then
            Return Nothing
        End If
        Return mItem.Value
    End Function
    ''' <summary>
    ''' Quality is NotValid when either the variable or its device is in Errore; internal variables
    ''' always report Valid.
    ''' </summary>
    Public Overrides Function GetQuality() As Communication.Quality
        If isVarInternal() Then Return Communication.Quality.Valid
        Dim reg = DirectCast(mItem, Variabile)
        If (reg.Dispositivo IsNot Nothing AndAlso reg.Dispositivo.Status = StatoEnum.Errore) OrElse reg.Status = StatoEnum.Errore Then
            Return Communication.Quality.NotValid
        End If
        Return Communication.Quality.Valid
    End Function
    Private Function isVarInternal() As Boolean
        Return TypeOf mItem Is VarInternal
    End Function
End Class
End Namespace
