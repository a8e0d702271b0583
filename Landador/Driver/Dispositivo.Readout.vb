' Handles a meter's IEC 62056-21 readouts and stores their results, as part of the device class.
' Load-profile rows go into per-profile database tables. Bracket-quoted INSERTs are gated by the
' mHistoricalDataIECFrom watermark so rows already saved are not written again. P.01/P.02 profile
' blocks and plain readout data sets are turned into device variables. The names built by addPvars
' and GetVarName must match the names later looked up in decodificaValoriP01P02, so
' AddReadoutVariables has to run before values can land anywhere. COSEM capture-object values are
' formatted as strings per interface class and attribute, and checkLicenza clamps the profile
' selection window.
Imports System.ComponentModel
Imports System.Globalization

Imports Landador.Database
Imports Landador.Data
Imports Landador.Extensions
Imports Landador.Risorse
Imports Landador.Win32.Net
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC

Namespace Driver

Partial Public Class Dispositivo
    Implements INotifyPropertyChanged
    Implements IParentObject

#Region " Private dichiarations "

    ' variabili interne per la scrittura della tabella DatiStorici


#End Region

    ''' <summary>
    ''' Creates the table only when it does not exist yet; the existence check uses the upper-cased
    ''' name. Element 0 of intestazione is skipped because the fixed Timestamp column takes its
    ''' place. Every other header becomes a nullable column of the data layer's String type with
    ''' size 1, so the table has one column per header entry.
    ''' </summary>
    Private Sub createHistoricalDataTable(ByVal db As Database.Driver.Connessione, ByVal nomeTabella As String, ByVal intestazione As List(Of String))

        ' Nothing is altered when the table already exists, so headers added later never become
        ' new columns.
        If Not db.TableExist(nomeTabella.ToUpper) Then
            Dim strSql As String = "CREATE TABLE [{0}] ([Timestamp] DATETIME NOT NULL{1})"
            Dim strFields As String = String.Empty
            For i As Integer = 1 To intestazione.Count - 1
                Dim strDataType = db.DataLayer.GetSqlDatatype(DatabaseDataType.String, 1)
                strFields &= ", [{0}] {1} NULL".FormatWith(escapeIdentifier(intestazione(i)), strDataType)
            Next
            ' create the table
            Dim query = strSql.FormatWith(escapeIdentifier(nomeTabella), strFields)
            ' A failure here is already logged and sets Status inside executeQuery, but the trace
            ' line below is still written.
            Me.executeQuery(db, nomeTabella, query)
            Me.Logger.WriteTrace(Me.testoLog(TestiDatabase.CreataTabella.FormatWith(nomeTabella)), True)
        End If
    End Sub

    ''' <summary>
    ''' Inserts one row per LoadProfileRow, in the column order of createHistoricalDataTable:
    ''' timestamp first, then each value. Only rows newer than mHistoricalDataIECFrom are written,
    ''' and the watermark moves to each row once it is inserted. Rows are therefore expected in
    ''' ascending time order; a row older than one already written in the same call is skipped.
    ''' </summary>
    Private Sub historicalDataToDB(ByVal db As Database.Driver.Connessione, ByVal nomeTabella As String, ByVal rows As List(Of LoadProfileRow))
        ' object to save historical data
        Dim strSql As String = String.Empty
        Dim strFields As String = String.Empty

        ' Rows at or before the watermark are skipped, so a repeated readout does not duplicate
        ' data.
        For i As Integer = 0 To rows.Count - 1
            Dim row = rows(i)

            If row.DataOra > mHistoricalDataIECFrom Then
                strSql = "INSERT INTO [{0}] VALUES ({1})"
                strFields = db.DataLayer.DateTimeMsToString(row.DataOra)
                For c = 0 To row.Valori.Count - 1
                    Dim sValore As String = "NULL"
                    ' Each value is rendered by the connection's SQL literal helper, which
                    ' overwrites the "NULL" default.
                    sValore = db.getSqlStringValue(row.Valori(c), 1)
                    strFields &= Data.Layer.DataLayer.FieldsSeparator & sValore
                Next

                Dim query As String = strSql.FormatWith(escapeIdentifier(nomeTabella), strFields)
                ' The first failed insert stops the loop, and the watermark stays on the last row
                ' that was stored. A later call resumes from there.
                If Not Me.executeQuery(db, nomeTabella, query) Then Exit For
                mHistoricalDataIECFrom = row.DataOra
            End If
        Next
        ' Logged and the project saved even if the loop stopped early on an error.
        Logger.WriteInfo(Me.testoLog(TestiApp.DatiStoriciSalvatiDB.FormatWith(db.Name)), True)
        LandadorApplication.SaveProject()
    End Sub

    ''' <summary>
    ''' Quotes a name for use inside [ ] by doubling every closing bracket. For example, a]b becomes
    ''' a]]b, so the name cannot end the identifier early. Nothing gives an empty identifier.
    ''' </summary>
    Private Shared Function escapeIdentifier(ByVal name As String) As String
        If name Is Nothing Then Return String.Empty
        Return name.Replace("]", "]]")
    End Function

    ''' <summary>
    ''' Errors are never rethrown. Both a data-layer error flag and an exception set Status to
    ''' Errore and are logged, and the caller carries on; False tells it the query failed.
    ''' </summary>
    Private Function executeQuery(ByVal db As Database.Driver.Connessione, ByVal nomeTabella As String, ByVal qry As String) As Boolean
        ' The connection is opened lazily on first use and left open afterwards.
        With db.DataLayer
            ' se il db non è connesso provvedo a connetterlo
            If Not .Connected Then .Open()

            ' The statement is built with [ ] delimiters and passed through the data layer's
            ' ReplaceDelimiters before it runs.
            .Sql = .ReplaceDelimiters(qry)
            .CommandType = CommandType.Text

            Try
                .ExecuteNonQuery()
                If .IsError Then
                    Status = StatoEnum.Errore
                    Logger.WriteError(Me.testoLog(.LastError), True)
                Else
                    Return True
                End If
            Catch ex As Exception
                Status = StatoEnum.Errore
                Logger.WriteError(Me.testoLog(ex.Message), True)
            End Try
        End With
        Return False
    End Function


#Region " Protocollo P.01 & C.02 "


    ''' <summary>
    ''' Only the delegate types are declared here; nothing in this file raises them.
    ''' </summary>
    Public Delegate Sub ObjectListReadedEventHandler(ByVal sender As Object, ByVal total As Integer, ByVal current As Integer, ByVal isObjectList As Boolean)

    Public Delegate Sub VarChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ' -------------------------------------------------
    Friend Function decodificaValoriP01P02(ByVal msg As DlmsMessage) As Boolean
        ' The first data set is the profile header. Its ValoriPx hold, by index: 0 start time, 1
        ' hex status, 2 period length in minutes, 3 value count, then from 4 on a pair per value
        ' (identifier at 4+2j, unit or name at 5+2j).
        Dim dsIntestazione As DlmsDataSet = msg.DataSets(0)
        Dim profileAddress As String = dsIntestazione.Address ' identificativo del payload che individua l'inzio della misura
        ' Lista dei payload relativi alla misura
        ' P.01(0101030001)(0103110212080000)(08)(06)(21.00*m3*00)(21.01*m3*00)(21.02*m3*00)(21.03*m3*00)(21.04*m3*00)(21.05*m3*00)
        ' P.01(010302308971)(0103110212081000)(08)(06)(21.00*m3*00)(21.01*m3*00)(21.02*m3*00)(21.03*m3*00)(21.04*m3*00)(21.05*m3*00)

        'Indice del payload relativo alla misura
        Dim i, j As Integer

        ' Payload da esaminare
        Dim dc As DlmsDataSet

        ' lista delle misure
        Dim profileMeasures As New List(Of LoadProfileRow)
        ' utility per la lettura indipendente del payload
        Dim valori As New List(Of String)

        Dim strValore As String
        Dim dtInizioMisura As Date    ' ora di inizio misura del cosem P.01/P.02 associato all'ERT o del Massimetro
        Dim errorStatus As Integer         ' campo Status del Cosem P.xx associato all'ERT o del Massimetro
        Dim durataMisura As Integer ' durata espressa minuti del periodo di misura del cosem P.xx associato all'ERT o del Massimetro
        Dim numValoriMisura As Integer ' numero di valori di misure contenute nel profilo 

        ' Works as a queue: each pass reads DataSets(0) and removes it at the end. The header and
        ' the data rows that follow it are consumed, and the loop stops at the next data set with
        ' a different non-empty address, which is left in msg for the caller.
        For i = 0 To msg.DataSets.Count - 1
            ' decodifico il primo paylod
            dc = msg.DataSets(0)

            ' se non è vuoto e l'indirizzo non è relativo a un ERT o del Massimetro
            If dc.Address.IsNotEmptyOrWhiteSpace AndAlso dc.Address <> profileAddress Then
                ' esco se incontro un nuovo identificativo di una misura
                Exit For
            End If


            Dim lpr As LoadProfileRow

            valori.Clear()
            valori.AddRange(dc.ValoriPx)

            ' The header's address equals profileAddress. Data rows carry an empty address, so
            ' they fall to the Else branch.
            If dc.Address = profileAddress Then
                strValore = valori(0)
                ' Any unparsable start time, period length, count or value aborts the whole decode
                ' with False. Rows already consumed stay removed from msg, and no variable is
                ' updated.
                If Not IEC62056_21.TryParseDateTime(strValore, Me.DateTimeFormat, Me.DateTimeFormatShort, dtInizioMisura) Then
                    Me.Logger.WriteError(Me.testoLog(TestiApp.DataOraNonRiconosciuta.FormatWith(strValore)), True)
                    Return False
                End If
                strValore = valori(1)
                Try
                    ' The status is read as hex, for example "08" becomes 8 and "1A" becomes 26. A
                    ' bad status is only logged and does not stop decoding; errorStatus then keeps
                    ' its previous value.
                    errorStatus = CType("&H" & strValore, Integer)
                Catch ex As Exception
                    Me.Logger.WriteError(Me.testoLog(strValore & TestiApp.StatusNonRiconosciuto), True)
                End Try


                strValore = valori(2)
                If Not Integer.TryParse(strValore, durataMisura) Then
                    Me.Logger.WriteError(Me.testoLog(strValore & TestiApp.IntervalloMisuraNonRiconosciuto), True)
                    Return False
                End If

                strValore = valori(3)
                If Not Integer.TryParse(strValore, numValoriMisura) Then
                    Me.Logger.WriteError(Me.testoLog(strValore & TestiApp.NumeroValoriMisuraNonRiconosciuto), True)
                    Return False
                End If

            Else
                lpr = New LoadProfileRow(Me)

                ' decodifica della data e ora dell'estremo inferiore dell'intervallo
                lpr.DataOra = dtInizioMisura
                ' Each data row gets the current start time, and the clock then moves one period
                ' forward. With a start of 10:00 and a length of 15, the rows are stamped 10:00,
                ' 10:15, 10:30 and so on.
                dtInizioMisura = dtInizioMisura.AddMinutes(durataMisura)

                ' decodifica dello Status della misura 
                lpr.ErrorStatus = errorStatus

                ' valori delle misure
                For j = 0 To numValoriMisura - 1
                    ' The list is pre-filled with zeros so that it can be assigned by index below.
                    lpr.Valori.Add(0.0)
                Next

                For j = 0 To numValoriMisura - 1
                    ' valore della misura letto dal profilo
                    strValore = valori(j)
                    Dim dblValoreMisura As Double
                    If [Double].TryParse(strValore, NumberStyles.Float, CultureInfo.InvariantCulture, dblValoreMisura) Then
                        lpr.Valori(j) = dblValoreMisura
                    Else
                        Me.Logger.WriteError(Me.testoLog(strValore & TestiApp.ValoreMisuraNonRiconosciuto), True)
                        Return False
                    End If
                Next

                ' Inserting at index 0 reverses the order, so profileMeasures(0) is the newest row
                ' and index i of the variables counts back from the latest period.
                profileMeasures.Insert(0, lpr)
            End If

            ' tolgo gli elementi della misura dalla coda dei dati
            msg.DataSets.RemoveAt(0)
        Next

        ' Dots are stripped so the prefix matches the names made by addPvars. For example, "P.01"
        ' gives "P01_date_0", "P01_time_0" and so on.
        profileAddress = profileAddress.Replace(".", String.Empty)
        ' Identificazione della variabile relativa allo status e impostazione del suo valore
        For i = 0 To RowNumProfileVariables - 1
            Dim variabile As Variabile

            ' DATE
            variabile = Me.GetVariabile(profileAddress & "_date_" & CStr(i))
            If Not variabile Is Nothing Then
                If i < profileMeasures.Count Then
                    variabile.Value = profileMeasures(i).DataToInteger
                Else
                    variabile.Value = 0
                End If
                variabile.Status = StatoEnum.Connesso
            End If

            ' TIME
            variabile = Me.GetVariabile(profileAddress & "_time_" & CStr(i))
            If Not variabile Is Nothing Then
                If i < profileMeasures.Count Then
                    variabile.Value = profileMeasures(i).OraToInteger
                Else
                    variabile.Value = 0
                End If
                variabile.Status = StatoEnum.Connesso
            End If

            ' STATUS
            variabile = Me.GetVariabile(profileAddress & "_status_" & CStr(i))
            If Not variabile Is Nothing Then
                If i < profileMeasures.Count Then
                    variabile.Value = profileMeasures(i).ErrorStatus
                Else
                    variabile.Value = 0
                End If
                variabile.Status = StatoEnum.Connesso
            End If

            For j = 0 To numValoriMisura - 1
                ' The name is built like addPvars does it. An identifier "1.8.0" at row 0 of P.01
                ' gives "P01_180_0".
                variabile = Me.GetVariabile((profileAddress & "_" & dsIntestazione.ValoriPx(4 + j * 2) & "_" & CStr(i)).Replace(".", ""))
                If Not variabile Is Nothing Then
                    If i < profileMeasures.Count Then
                        variabile.Value = profileMeasures(i).Valori(j)
                    Else
                        variabile.Value = 0.0F
                    End If
                    variabile.Status = StatoEnum.Connesso
                End If
            Next
        Next
        Return True

    End Function

    ''' <summary>
    ''' Creates RowNumProfileVariables sets of variables for one profile header: date, time and
    ''' status per row, then one Double per measured value. Each Double takes its description from
    ''' the paired unit or name entry. If the value count at ValoriPx(3) is not an integer, nothing
    ''' is added.
    ''' </summary>
    Private Sub addPvars(ByVal dataset As DlmsDataSet)
        Dim pValoreMisura, x As Integer
        If Integer.TryParse(dataset.ValoriPx(3), pValoreMisura) Then
            For i = 0 To RowNumProfileVariables - 1
                Dim nomeVar As String

                Dim var As Variabile

                nomeVar = (dataset.Address & "_date_" & CStr(i)).Replace(".", String.Empty)
                var = New Variabile With {.Name = nomeVar, .TipoDati = CInt(VariableDataType.VariableDataTypes.Date), .Attivo = True}
                Me.Variabili.Add(var)
                nomeVar = (dataset.Address & "_time_" & CStr(i)).Replace(".", String.Empty)
                var = New Variabile With {.Name = nomeVar, .TipoDati = CInt(VariableDataType.VariableDataTypes.Time), .Attivo = True}
                Me.Variabili.Add(var)
                nomeVar = (dataset.Address & "_status_" & CStr(i)).Replace(".", String.Empty)
                var = New Variabile With {.Name = nomeVar, .TipoDati = CInt(VariableDataType.VariableDataTypes.Undefined), .Attivo = True}
                Me.Variabili.Add(var)
                For x = 0 To pValoreMisura - 1
                    nomeVar = (dataset.Address & "_" & dataset.ValoriPx(4 + x * 2) & "_" & CStr(i)).Replace(".", String.Empty)
                    Dim nomeColonna = dataset.ValoriPx(5 + x * 2)
                    var = New Variabile With {.Name = nomeVar, .TipoDati = CInt(VariableDataType.VariableDataTypes.Double), .Attivo = True, .Description = nomeColonna}
                    Me.Variabili.Add(var)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds the device variables from a full readout. The billing-period date and counter are
    ''' read first, because GetVarName needs them to name historical values.
    ''' </summary>
    Friend Sub AddReadoutVariables(ByVal ds As List(Of DlmsDataSet))
        '' aggiunge le variabili per i readout direct 
        Dim var As Variabile
        Dim billingPeriodCounter As Integer
        Dim billingPeriodStartTime As DateTime


        Dim msgError = Me.GetDateTimeBillingPeriodCounter(ds, billingPeriodStartTime, billingPeriodCounter)
        ' A failed billing-period lookup is only logged. The defaults left in the two locals are
        ' then used for naming.
        If msgError.IsNotEmptyOrWhiteSpace Then Me.Logger.WriteError(Me.testoLog(msgError), True)

        Dim pVarAdded As Boolean = True
        Dim octVarAdded As Boolean = True

        For Each dc As DlmsDataSet In ds
            Dim dds = dc

            If dc.Address.IsEmptyOrWhiteSpace Then Continue For

            ' Profile variables are created from the first P.01 and the first P.02 data set only;
            ' later ones with the same address are ignored.
            If dds.Address = "P.01" Then
                If pVarAdded Then
                    pVarAdded = False

                    Me.addPvars(dc)
                End If
            ElseIf dds.Address = "P.02" Then
                If octVarAdded Then
                    octVarAdded = False

                    Me.addPvars(dc)
                End If
            Else
                var = New Variabile()
                var.Name = Me.GetVarName(dc, billingPeriodCounter, billingPeriodStartTime)

                ' GetVarName returns an empty name for values that should not become variables,
                ' for example the current period on Landis2 meters.
                If var.Name.IsEmptyOrWhiteSpace Then Continue For

                var.Indirizzo = dds.Address
                var.TipoDati = dds.DataType
                var.Description = dds.Description
                ' Falls back to the first unit when the data set has no description.
                If var.Description.IsEmptyOrWhiteSpace Then var.Description = dds.Units(0)

                var.Attivo = True
                var.Subscribed = False
                ' The duplicate check is by address, so the first data set seen for an address
                ' wins.
                If Not Me.IsPresentAddress(var.Indirizzo) Then
                    Me.Variabili.Add(var)
                    var.HasTimestamp = False
                    If dds.StringValues.Count > 1 Then
                        Dim dt As DateTime
                        ' A second string value is treated as a capture timestamp only when it
                        ' parses and is later than 2000-01-01.
                        var.HasTimestamp = Me.TryTimestampIsValid(dds.StringValues(1), dt) AndAlso dt > New DateTime(2000, 1, 1)
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Turns an OBIS-style address into an identifier by replacing '.', ':' and '-' with '_'. When
    ''' the data set has a numeric F field, the name is rebuilt as the part before the first '*' (or
    ''' '&amp;') plus "_P" and a period number, whose meaning depends on the meter type.
    ''' </summary>
    Public Function GetVarName(ByVal dds As DlmsDataSet, ByVal billingPeriodCounter As Integer, ByVal dateTime As DateTime) As String
        Dim varName = dds.Address.Replace(".", "_").Replace(":", "_").Replace("-", "_")

        If dds.F.IsEmptyOrWhiteSpace Then Return varName

        Dim fValue As Integer
        If Integer.TryParse(dds.F, fValue) Then
            ' fValue contiene il numero del billing period counter da mettere in relazione con l'ultimo billing period counter
            Try

                'REMOVE ALL ID POSTIX
                Dim indx As Integer = varName.IndexOf("*"c)
                If indx = -1 Then indx = varName.IndexOf("&"c)
                ' When neither '*' nor '&' is present, indx is -1 and Substring throws. The Catch
                ' then returns the underscore name unchanged.
                Dim strName As String = varName.Substring(0, indx)

                Dim Val As Integer
                If Me.mMeterType = MeterType.Landis2 Then
                    If fValue = 0 Then
                        ' currently billing period
                        Return String.Empty
                    Else
                        ' On Landis2 the period is counted back in months from the reset date's
                        ' month. In March (3), F=1 gives P2 and F=5 gives 3+12-5 = P10.
                        Dim currentPeriod As Integer = dateTime.Month
                        If fValue < currentPeriod Then
                            Val = currentPeriod - fValue
                        Else
                            Val = currentPeriod + 12 - fValue
                        End If
                    End If
                Else
                    If Me.IsIskra OrElse Me.IsDPEE Then
                        Val = fValue
                    Else
                        ' Otherwise the period is counted back from the meter's counter, wrapping
                        ' at 100. With counter 5, F=5 gives P1; with F=7 the result is -1, which
                        ' becomes P99.
                        Val = -fValue + billingPeriodCounter + 1
                        If Val < 0 Then Val += 100
                    End If
                End If

                varName = strName & "_P" & Val.ToString
            Catch ex As Exception
                Return varName
            End Try
        End If

        Return varName
    End Function

    ''' <summary>
    ''' Scans the data sets for the reset date (0.9.2), reset time (0.9.1) and billing counter
    ''' (0.1.0), and uses the first match of each. The date and time of day are merged into
    ''' dateTime. The function returns an empty string on success, or an error text; in that case
    ''' the ByRef outputs are left as the caller passed them.
    ''' </summary>
    Public Function GetDateTimeBillingPeriodCounter(ByVal ds As List(Of DlmsDataSet), ByRef dateTime As DateTime, ByRef billingPeriodCounter As Integer) As String
        Try
            Dim variableList As New List(Of String)
            variableList.Add("0.9.2") ' date
            variableList.Add("0.9.1") ' time
            variableList.Add("0.1.0") ' billingPeriodCounter

            Dim i, j As Integer
            Dim billPeriodResetDate As New DateTime
            Dim billPeriodResetTime As New DateTime
            ' The defaults are used when an address is absent: the counter stays 1 and the date
            ' stays DateTime.MinValue.
            Dim billCount As Integer = 1

            Dim dc As DlmsDataSet = Nothing
            For i = 0 To variableList.Count - 1
                ' ricerca del primo valore da usare come inzio del billing period
                For j = 0 To ds.Count - 1
                    dc = ds(j)
                    If dc.Address = variableList(i) Then
                        Select Case i
                            Case 0 ' data di reset
                                ' A date on or before 2000-01-01 fails TryTimestampIsValid and is
                                ' reported as a bad format.
                                If TryTimestampIsValid(dc.StringValues(0), billPeriodResetDate) Then
                                    Exit For
                                Else
                                    Return TestiApp.BadDateFormat.FormatWith(dc.StringValues(0))
                                End If
                            Case 1 ' ora del reset 
                                If TryTimestampIsValid(dc.StringValues(0), billPeriodResetTime) Then
                                    Exit For
                                Else
                                    Return TestiApp.BadTimeFormat.FormatWith(dc.StringValues(0))
                                End If
                            Case 2 ' contatore reset
                                If Integer.TryParse(dc.StringValues(0), billCount) Then
                                    Exit For
                                Else
                                    ' error bad number format
                                    Return "Bad Billing Period Counter format!"
                                End If
                            Case Else
                                Exit For
                        End Select
                    End If
                Next
            Next

            variableList.Clear()

            ' Only the hour, minute and second of the time value are added to the date, so any
            ' date part the time parse produced is dropped.
            dateTime = billPeriodResetDate.AddHours(billPeriodResetTime.Hour).AddMinutes(billPeriodResetTime.Minute).AddSeconds(billPeriodResetTime.Second)

            billingPeriodCounter = billCount
            Return String.Empty

        Catch ex As Exception
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Tries the text as a time, then a date, then a full date-time, using the device's formats;
    ''' the first parse that succeeds wins. Empty text and any result on or before 2000-01-01 count
    ''' as invalid.
    ''' </summary>
    Friend Function TryTimestampIsValid(ByVal s As String, ByRef result As DateTime) As Boolean
        If s.IsEmptyOrWhiteSpace Then Return False
        If Not IEC62056_21.TryParseTime(s, Me.TimeFormat, Me.TimeFormatShort, result) _
        AndAlso Not IEC62056_21.TryParseDate(s, Me.DateFormat, result) _
        AndAlso Not IEC62056_21.TryParseDateTime(s, Me.DateTimeFormat, Me.DateTimeFormatShort, result) _
      Then
            Return False
        End If
        Return result > New DateTime(2000, 1, 1)
    End Function


    ''' <summary>
    ''' Accepts either a plain octet string or a structure whose first element is one, which is how
    ''' capture times can arrive. It returns False, with dt untouched, when neither shape matches or
    ''' the bytes cannot be decoded.
    ''' </summary>
    Private Function tryGetDateTimeValue(ByVal element As Cosem.Data, ByRef dt As DateTime) As Boolean
        Dim octetValue As Cosem.Data = Nothing
        If element.Value.SubPduType = SubPduType.SequenceStructure Then
            With CType(element.Value, SequenceStructure)
                If .Elements.Count > 0 Then
                    octetValue = .Elements(0)
                End If
            End With
        ElseIf element.Value.SubPduType = SubPduType.OctetString Then
            octetValue = element
        End If

        If octetValue Is Nothing Then
            Return False
        End If

        Dim ts As DateTime
        Try
            ts = Me.getDateTimeFromOctetString(octetValue)
            dt = ts
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Formats one captured attribute according to its COSEM interface class and attribute index.
    ''' Attribute 1 is always printed with ToString. Classes or attributes not matched below fall
    ''' back to ValueToString, for example clock attributes other than 2 to 4.
    ''' </summary>
    Private Function getValueString(ByVal element As Cosem.Data, ByVal captureObject As CaptureObject) As String

        If captureObject.AttributeIndex = 1 Then
            Return element.Value.ToString()
        End If

        Dim classId As UShort = captureObject.ClassID

        Select Case classId
            Case CosemIC.ClassID.Data
                Select Case captureObject.AttributeIndex
                    Case Else    ' value
                        Return getAttributeValue(element, captureObject)
                End Select

            Case CosemIC.ClassID.Register
                Select Case captureObject.AttributeIndex
                    Case 3    ' scaler_unit
                        Return getAttributeScalerUnit(element)
                    Case Else    ' value
                        Return getAttributeValue(element, captureObject)
                End Select

            Case CosemIC.ClassID.ExtendedRegister
                Select Case captureObject.AttributeIndex
                    Case 3    ' scaler_unit
                        Return getAttributeScalerUnit(element)
                    Case 4    ' status
                        Return getAttributeStatus(element)
                    Case 5    ' capture_time
                        Return getAttributeCaptureTime(element)
                    Case Else    ' value
                        Return getAttributeValue(element, captureObject)
                End Select

            Case CosemIC.ClassID.DemandRegister
                Select Case captureObject.AttributeIndex
                    Case 3    ' LastAverageValue
                        Return getAttributeValue(element, captureObject)
                    Case 4    ' scaler_unit
                        Return getAttributeScalerUnit(element)
                    Case 5    ' status
                        Return getAttributeStatus(element)
                    Case 6    ' captureTime
                        Return getAttributeCaptureTime(element)
                    Case 7    ' startTimeCurrent
                        Return getAttributeCaptureTime(element)
                    Case 8    ' periodAverageValue
                        Return getAttributeValue(element, captureObject)
                    Case 9    ' numberOfPeriods
                        Return getAttributeValue(element, captureObject)
                    Case Else    ' CurrentAverageValue
                        Return getAttributeValue(element, captureObject)
                End Select

            Case 8    ' clock
                Select Case captureObject.AttributeIndex
                    Case 2    ' time
                        Return getAttributeCaptureTime(element)
                    Case 3    ' time_zone
                        Return getAttributeValue(element, captureObject)
                    Case 4    ' status
                        Return getAttributeStatus(element)
                End Select
        End Select

        Return element.Value.ValueToString

    End Function

    Private Function getAttributeValue(ByVal element As Cosem.Data, ByVal captureObject As CaptureObject) As String
        ' The scaler is applied only when the object-list entry is known and non-zero. A raw 12345
        ' with scaler -2 gives "123.45". A value that does not parse as a number is returned
        ' unscaled.
        If captureObject.ObjectListElement IsNot Nothing AndAlso captureObject.ObjectListElement.Scaler <> 0 Then
            Dim value As Double

            If Double.TryParse(element.Value.GetValue.ToString, value) Then
                ' I Campi Status di tutti i Cosem P.xx associati Archivio Eventi ERT,   hanno uno scaler value != 0
                value *= 10 ^ captureObject.ObjectListElement.Scaler
                Return value.ToString(CultureInfo.InvariantCulture)
            End If
        End If
        Return element.Value.ToInvariantString
    End Function

    ''' <summary>
    ''' Expects a two-element structure (Integer8 scaler, enum unit) and returns text like
    ''' "[-2,Name]". A non-structure gives "[0,NotDefined]", and an unknown unit byte maps to
    ''' NotDefined.
    ''' </summary>
    Private Function getAttributeScalerUnit(ByVal element As Cosem.Data) As String
        ' per i generici ERT (tutti abbastanza) viene inserito come dato un array delle param [scaler_unit[,...]]
        Dim scalerUnit As New ScalerUnit
        If element.Value.GetType() Is GetType(SequenceStructure) Then
            Dim items As SequenceStructure = CType(element.Value, SequenceStructure)
            scalerUnit.Scaler = CType(items.Elements(0).Value, TypeInteger8).Value
            Dim unit As Byte = CType(items.Elements(1).Value, TypeEnum).Value

            If [Enum].IsDefined(GetType(CosemIC.Units), unit) Then
                scalerUnit.Unit = CType(unit, CosemIC.Units)
            Else
                scalerUnit.Unit = Units.NotDefined
            End If
        Else
            scalerUnit.Scaler = 0
            scalerUnit.Unit = Units.NotDefined
        End If
        Return "[" & scalerUnit.Scaler.ToString & "," & scalerUnit.Unit.ToString & "]"
    End Function

    Private Function getAttributeStatus(ByVal element As Cosem.Data) As String
        Return element.Value.ValueToString
    End Function

    Private Function getAttributeCaptureTime(ByVal element As Cosem.Data) As String
        ' Capture times are decoded from the octet string and printed in the project's CSV
        ' date-time format.
        Dim ts As DateTime = getDateTimeFromOctetString(element)
        Return dateTimeToString(ts)
    End Function

    Private Function getDateTimeFromOctetString(ByVal element As Cosem.Data) As DateTime

        ' The cast throws if the element is not an octet string. tryGetDateTimeValue relies on
        ' that and catches the exception.
        Dim octstr As OctetString = CType(element.Value, OctetString)
        Dim arr As New List(Of Byte)
        arr.AddRange(octstr.Value)

        Dim dtm As New TypeDateTime(arr)
        ' The decoded COSEM date-time is converted with GetLocalTime before it is returned.
        Return GetLocalTime(dtm.Value)

    End Function

    Private Function dateTimeToString(ByVal d As DateTime) As String
        Return d.ToString(LandadorApplication.Progetto.OpzioniProgetto.CsvDateTimeFormat)
    End Function


#End Region


    ''' <summary>
    ''' Normalises the profile selection before a read, with tighter limits when no generic-profile
    ''' licence is present. Only one mode applies: entry range, time range, or neither. The settings
    ''' are corrected in place rather than rejected, except when there is no selection and no
    ''' licence, which throws.
    ''' </summary>
    Private Sub checkLicenza()
        If mVariableProfileIsEntry.Value Then

            Dim fromEntry As UInteger = CUInt(mVariableProfileEntryFrom.Value)
            Dim toEntry As UInteger = CUInt(mVariableProfileEntryTo.Value)
            ' An inverted entry range collapses to a single entry. A "to" of 0 is left alone and
            ' treated as open-ended.
            If fromEntry > toEntry AndAlso toEntry > 0 Then
                toEntry = fromEntry
                mVariableProfileEntryTo.Value = toEntry
            End If
            If Not modMain.LandadorApplication.LicenzaGenericProfileOK() Then
                ' Without a licence the span is capped at 10 entries. With from 5 and to 30, or to
                ' 0, "to" becomes 15.
                If toEntry = 0 OrElse toEntry - fromEntry > 10 Then
                    toEntry = fromEntry + 10UI
                    mVariableProfileEntryTo.Value = toEntry
                End If
            End If
        ElseIf mVariableProfileIsRange.Value Then

            Dim fromDateTime As DateTime = mVariableReadProfileFrom.Value
            Dim toDateTime As DateTime = mVariableReadProfileTo.Value
            ' An empty or inverted time window becomes one hour from the start. Without a licence
            ' any window longer than 60 minutes is cut back to one hour.
            If fromDateTime >= toDateTime Then
                toDateTime = fromDateTime.AddMinutes(60)
                mVariableReadProfileTo.Value = toDateTime
            End If
            If Not modMain.LandadorApplication.LicenzaGenericProfileOK() Then
                If (toDateTime - fromDateTime).TotalMinutes > 60 Then
                    toDateTime = fromDateTime.AddMinutes(60)
                    mVariableReadProfileTo.Value = toDateTime
                End If
            End If

        Else
            If Not modMain.LandadorApplication.LicenzaGenericProfileOK() Then
                Throw New Exception("Without license, set a selection!!")
            End If
        End If
    End Sub

End Class

''' <summary>
''' Parametri di comunicazione
''' </summary>
Public Class SerialParameters
    ''' <summary>
    ''' The defaults give 9600 baud, 8 data bits, no parity and one stop bit. The properties just
    ''' store the values without checking them.
    ''' </summary>
    Private mBaudRate As Integer = 9600
    Private mStopBits As DriverIO.StopBitEnum = DriverIO.StopBitEnum.One
    Private mParity As DriverIO.ParityEnum = DriverIO.ParityEnum.None
    Private mDataBits As Integer = 8

    Public Property BaudRate As Integer
        Get
            Return mBaudRate
        End Get
        Set(ByVal value As Integer)
            mBaudRate = value
        End Set
    End Property
    Public Property DataBits As Integer
        Get
            Return mDataBits
        End Get
        Set(ByVal value As Integer)
            mDataBits = value
        End Set
    End Property
    Public Property StopBits() As DriverIO.StopBitEnum
        Get
            Return mStopBits
        End Get
        Set(ByVal value As DriverIO.StopBitEnum)
            mStopBits = value
        End Set
    End Property
    Public Property Parity() As DriverIO.ParityEnum
        Get
            Return mParity
        End Get
        Set(ByVal value As DriverIO.ParityEnum)
            mParity = value
        End Set
    End Property
End Class

End Namespace
