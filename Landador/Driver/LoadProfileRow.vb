' Parses load-profile rows read from a meter data set into timestamped lists of measures. A header
' row comes first. Its data set holds the date-time, status, interval, channel count and then one
' code/unit pair per channel. From these it records each channel's measure kind, unit and scaling
' factor, but no values. Each following data row is built from that header plus its own data set
' of raw numbers: it inherits status, interval and channel metadata, and its timestamp is the
' header time plus interval times row number. MisuraLP holds one channel's metadata and, for data
' rows, its parsed value.
Imports System.Globalization
Imports Landador.Extensions
Imports Landador.Risorse
Imports System.Collections.Generic

Namespace Driver
    Public Class LoadProfileRow
        ''' <summary>
        ''' Device supplying the long and short date-time formats used to parse the header
        ''' timestamp.
        ''' </summary>
        Private ReadOnly mDispositivo As Dispositivo
        Private mDataOra As DateTime
        Public Property DataOra() As DateTime
            Get
                Return mDataOra
            End Get
            Set(ByVal value As DateTime)
                mDataOra = value
            End Set
        End Property
        Private mErrorStatus As Integer
        Public Property ErrorStatus() As Integer
            Get
                Return mErrorStatus
            End Get
            Set(ByVal value As Integer)
                mErrorStatus = value
            End Set
        End Property
        Private mOraLegale As Boolean
        Public Property OraLegale() As Boolean
            Get
                Return mOraLegale
            End Get
            Set(ByVal value As Boolean)
                mOraLegale = value
            End Set
        End Property

        Private mIntervallo As Integer
        Public Property Intervallo() As Integer
            Get
                Return mIntervallo
            End Get
            Set(ByVal value As Integer)
                mIntervallo = value
            End Set
        End Property
        Private mNumeroValori As Integer
        Public Property NumeroValori() As Integer
            Get
                Return mNumeroValori
            End Get
            Set(ByVal value As Integer)
                mNumeroValori = value
            End Set
        End Property
        ''' <summary>
        ''' Raw numeric values in channel order; only the data-row constructor fills it, so a header
        ''' row leaves it empty.
        ''' </summary>
        Private ReadOnly mValori As New List(Of Double)
        Public ReadOnly Property Valori() As List(Of Double)
            Get
                Return mValori
            End Get
        End Property
        ''' <summary>
        ''' One entry per channel, in the same order as the code/unit pairs of the header data set;
        ''' data rows copy these by index.
        ''' </summary>
        Private ReadOnly mMisure As New List(Of MisuraLP)
        Public ReadOnly Property Misure() As List(Of MisuraLP)
            Get
                Return mMisure
            End Get
        End Property
        Private ReadOnly mValoriStr As New List(Of String)
        Public ReadOnly Property ValoriStr() As List(Of String)
            Get
                Return mValoriStr
            End Get
        End Property
        ''' <summary>
        ''' Base constructor only stores the device; the other two constructors chain to it first so
        ''' mDispositivo is set before any parsing.
        ''' </summary>
        Public Sub New(ByVal dispositivo As Dispositivo)
            mDispositivo = dispositivo
        End Sub
        ''' <summary>
        ''' Header-row constructor. Expected ValoriPx layout: item 0 date-time, 1 status in hex, 2
        ''' interval, 3 channel count N, then 2N items alternating measure code and unit. Any item
        ''' that fails to parse throws with a localized message naming the offending text.
        ''' </summary>
        Public Sub New(ByVal dispositivo As Dispositivo, ByVal ds As DlmsDataSet)
            Me.New(dispositivo)
            ' Only data sets whose address starts with "P." or that carry fewer than five values
            ' reach the parsing branch; every other one is rejected by the Else.
            If ds.Address.StartsWith("P.") OrElse ds.ValoriPx.Count < 5 Then

                Dim currentValue As String = ds.ValoriPx.Item(0)
                If Not IEC62056_21.TryParseDateTime(currentValue, mDispositivo.DateTimeFormat, mDispositivo.DateTimeFormatShort, mDataOra) Then
                    Throw New Exception(TestiApp.DataOraNonRiconosciuta.FormatWith(currentValue))
                End If
                ' The daylight-saving flag is read from the same raw text as the timestamp, not
                ' from the parsed DateTime.
                mOraLegale = IEC62056_21.IsOraLegale(currentValue)

                currentValue = ds.ValoriPx.Item(1)
                Try
                    ' The status is hexadecimal: prefixing "&H" lets CInt parse it, so "1F" gives
                    ' 31 and "08" gives 8; any conversion failure is rethrown with the status
                    ' text.
                    mErrorStatus = CInt("&H" & currentValue)
                Catch ex As Exception
                    Throw New Exception(currentValue & TestiApp.StatusNonRiconosciuto)
                End Try

                currentValue = ds.ValoriPx.Item(2)
                If Not Integer.TryParse(currentValue, mIntervallo) Then
                    Throw New Exception(currentValue & TestiApp.IntervalloMisuraNonRiconosciuto)
                End If

                currentValue = ds.ValoriPx.Item(3)
                If Not Integer.TryParse(currentValue, mNumeroValori) Then
                    Throw New Exception(currentValue & TestiApp.NumeroValoriMisuraNonRiconosciuto)
                End If
                ' The item count must match exactly: with N = 3 channels there must be 4 + 6 = 10
                ' items, otherwise the row is rejected rather than read partially.
                If mNumeroValori * 2 <> ds.ValoriPx.Count - 4 Then
                    Throw New Exception(currentValue & TestiApp.NumeroValoriMisuraNonRiconosciuto)
                End If
                For misuraCounter As Integer = 0 To mNumeroValori - 1
                    ' Channel i's code sits at index 4 + 2i and its unit right after it, at 5 +
                    ' 2i.
                    currentValue = ds.ValoriPx.Item(4 + (misuraCounter * 2))
                    Dim nuovaMisura As New MisuraLP
                    ' The "1-1:" or "1-0:" prefix is stripped, so "1-0:1.8.0" is matched as
                    ' "1.8.0"; the stripped form is also what is stored as NomeObis.
                    If currentValue.StartsWith("1-1:") OrElse currentValue.StartsWith("1-0:") Then currentValue = currentValue.Substring(4)
                    nuovaMisura.NomeObis = currentValue
                    ' Codes ending in .5 or .5.0 get their scaling divided by 4 (1 becomes 0.25).
                    ' The .8 and .8.0 variants, and .29 for the first four groups, map to the same
                    ' measure kind without that division. Any unlisted code becomes a generic
                    ' ObisCode measure with scaling left at 1.
                    Select Case currentValue
                        Case "1.5", "1.5.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ActiveEnergyImp
                            nuovaMisura.Scalamento /= 4
                        Case "1.8", "1.8.0", "1.29"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ActiveEnergyImp
                        Case "2.5", "2.5.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ActiveEnergyExp
                            nuovaMisura.Scalamento /= 4
                        Case "2.8", "2.8.0", "2.29"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ActiveEnergyExp
                        Case "3.5", "3.5.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQIQII
                            nuovaMisura.Scalamento /= 4
                        Case "3.8", "3.8.0", "3.29"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQIQII
                        Case "4.5", "4.5.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQIIIQIV
                            nuovaMisura.Scalamento /= 4
                        Case "4.8", "4.8.0", "4.29"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQIIIQIV
                        Case "5.5", "5.5.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQI
                            nuovaMisura.Scalamento /= 4
                        Case "5.8", "5.8.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQI
                        Case "6.5", "6.5.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQII
                            nuovaMisura.Scalamento /= 4
                        Case "6.8", "6.8.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQII
                        Case "7.5", "7.5.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQIII
                            nuovaMisura.Scalamento /= 4
                        Case "7.8", "7.8.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQIII
                        Case "8.5", "8.5.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQIV
                            nuovaMisura.Scalamento /= 4
                        Case "8.8", "8.8.0"
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ReactiveEnergyQIV
                        Case Else
                            nuovaMisura.Misura = Global.Landador.Driver.Misure.ObisCode
                    End Select
                    currentValue = ds.ValoriPx.Item(4 + (misuraCounter * 2) + 1)
                    ' A leading "k" or "M" is treated as a multiplier and removed from the unit:
                    ' "kWh" gives UdM "Wh" and scaling ×1000, so a .5 code with "kWh" ends at 0.25
                    ' × 1000 = 250. The check is case-sensitive and applies to any unit starting
                    ' with these letters.
                    If currentValue.StartsWith("k") Then
                        nuovaMisura.Scalamento *= 1000
                        nuovaMisura.UdM = currentValue.Substring(1)
                    ElseIf currentValue.StartsWith("M") Then
                        nuovaMisura.Scalamento *= 1000000
                        nuovaMisura.UdM = currentValue.Substring(1)
                    Else
                        nuovaMisura.UdM = currentValue
                    End If
                    mMisure.Add(nuovaMisura)
                Next
            Else
                Throw New Exception("LoadProfileRow: DataSet errato!")
            End If
        End Sub
        ''' <summary>
        ''' Data-row constructor, where numeroRiga is the row's position after the header. The data
        ''' set must hold exactly base.NumeroValori plain numbers, one per channel in header order;
        ''' a count mismatch or an unparsable number throws.
        ''' </summary>
        Public Sub New(ByVal dispositivo As Dispositivo, ByVal base As LoadProfileRow, ByVal ds As DlmsDataSet, ByVal numeroRiga As Integer)
            Me.New(dispositivo)
            If ds.ValoriPx.Count <> base.NumeroValori Then
                Throw New Exception(ds.Address & TestiApp.NumeroValoriDiversoDaP1.FormatWith(base.NumeroValori))
            End If
            ' Timestamp derived from the header: with header time 10:00, Intervallo 15 and
            ' numeroRiga 3 this gives 10:45. Status and daylight flag are copied from the header,
            ' not read per row.
            mDataOra = base.DataOra.AddMinutes(base.Intervallo * numeroRiga)
            mOraLegale = base.OraLegale
            mErrorStatus = base.ErrorStatus
            mIntervallo = base.Intervallo
            mNumeroValori = base.NumeroValori
            For valoriCounter As Integer = 0 To mNumeroValori - 1
                Dim currentValue As String = ds.ValoriPx.Item(valoriCounter)
                Dim nuovaMisura As New MisuraLP
                ' Channel metadata is copied into a new MisuraLP rather than shared, so data rows
                ' never change the header's measures; scaling is copied but not applied to the
                ' value.
                With base.Misure(valoriCounter)
                    nuovaMisura.NomeObis = .NomeObis
                    nuovaMisura.Misura = .Misura
                    nuovaMisura.Scalamento = .Scalamento
                    nuovaMisura.UdM = .UdM
                End With
                Dim valore As Double
                ' Invariant culture with NumberStyles.Float makes a dot the decimal separator
                ' whatever the machine locale and accepts exponents such as "1.2E3"; thousands
                ' separators are rejected.
                If Double.TryParse(currentValue, NumberStyles.Float, CultureInfo.InvariantCulture, valore) Then
                    nuovaMisura.Valore = valore
                    ' The same value goes both into the measure and into Valori, keeping the two
                    ' lists index-aligned.
                    mValori.Add(valore)
                Else
                    Throw New Exception(currentValue & TestiApp.ValoreMisuraNonRiconosciuto)
                End If
                mMisure.Add(nuovaMisura)
            Next
        End Sub
        ''' <summary>
        ''' Date packed as a yyMMdd integer; the year's leading zero is lost, so year 09, month 03,
        ''' day 05 yields 90305.
        ''' </summary>
        Public ReadOnly Property DataToInteger() As Integer
            Get
                Return CInt(mDataOra.ToString("yyMMdd"))
            End Get
        End Property
        ''' <summary>
        ''' Time packed as HHmmss; 09:05:30 becomes 90530, so values compare correctly as numbers
        ''' but are not fixed-width.
        ''' </summary>
        Public ReadOnly Property OraToInteger() As Integer
            Get
                Return CInt(mDataOra.ToString("HHmmss"))
            End Get
        End Property
        Public Overrides Function ToString() As String
            ' Date and values use current-culture formatting, unlike MisuraLP.ToString; a header
            ' row prints only date and status because its Valori is empty.
            Dim line As String = mDataOra.ToString & " - " & mErrorStatus.ToString
            For valoriCounter As Integer = 0 To mValori.Count - 1
                line &= " - " & mValori.Item(valoriCounter).ToString
            Next
            Return line
        End Function
    End Class


    ''' <summary>
    ''' One channel of a load-profile row: measure kind, code, unit, scaling factor and the raw,
    ''' unscaled value.
    ''' </summary>
    Public Class MisuraLP
        Private mValore As Double
        Public Property Valore() As Double
            Get
                Return mValore
            End Get
            Set(ByVal value As Double)
                mValore = value
            End Set
        End Property
        ''' <summary>
        ''' Scaling starts at 1 so the header constructor's divide-by-4 and ×1000 or ×1000000
        ''' adjustments compose multiplicatively.
        ''' </summary>
        Private mScalamento As Double = 1
        Public Property Scalamento() As Double
            Get
                Return mScalamento
            End Get
            Set(ByVal value As Double)
                mScalamento = value
            End Set
        End Property
        Private mMisura As Misure
        Public Property Misura() As Misure
            Get
                Return mMisura
            End Get
            Set(ByVal value As Misure)
                mMisura = value
            End Set
        End Property
        Private mNomeObis As String
        Public Property NomeObis() As String
            Get
                Return mNomeObis
            End Get
            Set(ByVal value As String)
                mNomeObis = value
            End Set
        End Property
        Private mUdM As String
        Public Property UdM() As String
            Get
                Return mUdM
            End Get
            Set(ByVal value As String)
                mUdM = value
            End Set
        End Property
        Public Sub New()

        End Sub
        Public Overrides Function ToString() As String
            ' The value is formatted with invariant culture, so the text is the same on any
            ' locale.
            Return mNomeObis & " - " & mUdM & " - " & mValore.ToString(CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
