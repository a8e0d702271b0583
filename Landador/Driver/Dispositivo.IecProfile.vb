' Turns IEC meter replies into stored load-profile and historical-value records.
' SaveReadedIecProfile splits a message into "P." header data sets and the data rows that follow
' each header. It hands every row to iecProfileToFile, which writes either a database table or a
' CSV file depending on project options, then copies the newest rows into per-slot profile
' variables. SaveHistoricalValues picks the EMH or generic IEC parser; both build LoadProfileRow
' lists and pass them with two header lines to historicalDataToFile. The
' mDownloadProfile1From/2From and mHistoricalDataIECFrom fields hold the resume points between
' reads, and the writing paths call SaveProject afterwards.
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports Landador.Data
Imports Landador.Data.Layer
Imports Landador.Driver
Imports Landador.Extensions
Imports Landador.Risorse
Imports Landador.Utils
Imports System.Text

Namespace Driver
Partial Public Class Dispositivo

#Region "Campi priv"


#Region "Campi priv base"

#End Region

#End Region

#Region "Metodi priv"

	''' <summary>
	''' dataEnd is used only when the meter answers "error": the resume marker for the active
	''' profile task is moved to dataEnd and nothing is stored.
	''' </summary>
	Friend Sub SaveReadedIecProfile(ByVal msg As DlmsMessage, ByVal dataEnd As Date)
		' A Static local keeps its count between calls on this instance. Without the
		' generic-profile licence, the first two calls still fill the variables (demoReads goes
		' 0→1, then 1→2). From the third call on, realRecords is emptied before any variable is
		' written.
		Static demoReads As Integer
		Dim licenzaKO As Boolean = Not modMain.LandadorApplication.LicenzaGenericProfileOK
		Dim testoIniCall As String = Reflection.MethodBase.GetCurrentMethod().Name & " - "
		Try
			If msg.DataSets.Count = 0 Then
				Exit Sub
			End If
			With msg
				' The check ignores case because of ToLower, so "Error" and "ERROR" also stop
				' here.
				If .DataSets(0).GetValue(0).ToString().ToLower = "error" Then
					If mTask = MeterTask.ReadLoadProfile1 Then
						mDownloadProfile1From = dataEnd
					Else
						mDownloadProfile2From = dataEnd
					End If
					Exit Sub
				End If
				'Ciclo per trovare prima riga += Address
				Dim currentProfileNumber As Integer = Me.GetProfileNumber
				Dim rows As New List(Of LoadProfileRow)
				Dim row As LoadProfileRow
				Dim rigaIntestazione As LoadProfileRow = Nothing
				Dim primaRiga As Boolean = True
				Dim rowCount As Integer = 0
				Dim pvarsPrefix As String
				For i As Integer = 0 To .DataSets.Count - 1
					Dim dataset As DlmsDataSet = .DataSets(i)
					' Until a "P." header has been seen, a data set with an empty address aborts
					' the whole message before anything is written.
					If primaRiga AndAlso dataset.Address.IsEmptyOrWhiteSpace Then
						Logger.WriteError(testoLog(testoIniCall & TestiApp.AttesaRigaP01), True)
						Exit Sub
					End If
					Try
						' A "P." data set becomes the header for the rows after it and resets
						' rowCount, so each data row gets its index within its own block.
						If dataset.Address.StartsWith("P.") Then
							primaRiga = False
							addPvarsProfili(dataset)
							rigaIntestazione = New LoadProfileRow(Me, dataset)
							rowCount = 0
						Else
							row = New LoadProfileRow(Me, rigaIntestazione, dataset, rowCount)
							rows.Add(row)
							rowCount += 1
						End If
					Catch ex As Exception
						' One bad row discards the whole message: nothing is written to file,
						' database or variables.
						Logger.WriteError(testoLog(testoIniCall & ex.Message), True)
						Exit Sub
					End Try
				Next
				' All parsed rows are written out before the variables are updated, whether or not
				' CreateProfileVariables is set.
				iecProfileToFile(currentProfileNumber, rows)
				If Not Me.CreateProfileVariables Then Exit Sub
				' The prefix matches the names built in addPvarsProfili with the dots removed; for
				' example, header address "P.01" yields variables "P01_timestamp_0", and profile 1
				' yields prefix "P01" here.
				pvarsPrefix = "P0" & currentProfileNumber
				Dim realRecords As New List(Of LoadProfileRow)
				' Slot 0 holds the newest timestamp already stored; freshly created slots start at
				' Anno2000.
				Dim ultimoTimestamp As Date = DirectCast(Me.GetVariabile(pvarsPrefix & "_timestamp_0").Value, Date)
				' Walks from the end of the message and keeps only rows newer than slot 0,
				' stopping once every slot can be filled. realRecords(0) is therefore the last
				' qualifying row of the message.
				For i As Integer = rows.Count - 1 To 0 Step -1
					Dim profileRow As LoadProfileRow = rows(i)
					If profileRow.DataOra > ultimoTimestamp Then
						realRecords.Add(profileRow)
						If realRecords.Count = Me.RowNumProfileVariables Then Exit For
					End If
				Next

				rows.Clear()

				If licenzaKO Then
					If demoReads > 1 Then
						realRecords.Clear()
					Else
						demoReads += 1
					End If
				End If
				Dim count As Integer = realRecords.Count
				' With no new rows, or in demo mode after the second read, the variables keep
				' their previous values.
				If count = 0 Then Exit Sub
				' When history exists and fewer new rows arrived than there are slots, older slots
				' move down by count. Copying runs from the highest index down so no value is
				' overwritten before it is read. Example: 5 slots, count 2 gives 4←2, 3←1, 2←0,
				' and slots 0 and 1 are filled below. When count equals the slot count, every slot
				' is overwritten, so no shift is done.
				If ultimoTimestamp > Anno2000 AndAlso count < Me.RowNumProfileVariables Then
					Dim indiceInizio As Integer = count
					For i As Integer = Me.RowNumProfileVariables - 1 To indiceInizio Step -1
						pvarsPrefix = "P0" & currentProfileNumber & "_timestamp_"
						Me.GetVariabile(pvarsPrefix & i).Value = Me.GetVariabile(pvarsPrefix & i - count).Value
						pvarsPrefix = "P0" & currentProfileNumber & "_dateInt_"
						Me.GetVariabile(pvarsPrefix & i).Value = Me.GetVariabile(pvarsPrefix & i - count).Value
						pvarsPrefix = "P0" & currentProfileNumber & "_timeInt_"
						Me.GetVariabile(pvarsPrefix & i).Value = Me.GetVariabile(pvarsPrefix & i - count).Value
						pvarsPrefix = "P0" & currentProfileNumber & "_status_"
						Me.GetVariabile(pvarsPrefix & i).Value = Me.GetVariabile(pvarsPrefix & i - count).Value
						For k As Integer = 0 To realRecords(0).NumeroValori - 1
							' The measure list of realRecords(0) is used to name the columns
							' shifted in every slot.
							pvarsPrefix = "P0" & currentProfileNumber & "_" & realRecords(0).Misure(k).NomeObis.Replace(".", "") & "_"
							Me.GetVariabile(pvarsPrefix & i).Value = Me.GetVariabile(pvarsPrefix & i - count).Value
						Next
					Next
				End If
				For i As Integer = 0 To count - 1
					Dim pvar As Variabile = Me.GetVariabile("P0" & currentProfileNumber & "_timestamp_" & i)
					With pvar
						.Value = realRecords(i).DataOra
						.Status = StatoEnum.Connesso
					End With
					pvar = Me.GetVariabile("P0" & currentProfileNumber & "_dateInt_" & i)
					With pvar
						.Value = realRecords(i).DataToInteger
						.Status = StatoEnum.Connesso
					End With
					pvar = Me.GetVariabile("P0" & currentProfileNumber & "_timeInt_" & i)
					With pvar
						.Value = realRecords(i).OraToInteger
						.Status = StatoEnum.Connesso
					End With
					pvar = Me.GetVariabile("P0" & currentProfileNumber & "_status_" & i)
					With pvar
						.Value = realRecords(i).ErrorStatus
						.Status = StatoEnum.Connesso
					End With
					For k As Integer = 0 To realRecords(i).NumeroValori - 1
						pvar = Me.GetVariabile(("P0" & currentProfileNumber & "_" & realRecords(i).Misure(k).NomeObis & "_" & i).Replace(".", ""))
						With pvar
							' The stored value is Valore times Scalamento, narrowed to Single to
							' match the Float variables.
							.Value = CSng(realRecords(i).Misure(k).Valore * realRecords(i).Misure(k).Scalamento)
							.Status = StatoEnum.Connesso
						End With
					Next
				Next
			End With
		Catch ex As Exception
			' Exceptions are only logged, with full stack text; the caller sees a normal return.
			Logger.WriteError(testoLog(testoIniCall & ex.ToString), True)
		End Try
	End Sub

	''' <summary>
	''' Builds RowNumProfileVariables slots, each with timestamp, dateInt, timeInt, status and one
	''' Float per measure. Only "_timestamp_0" is checked, so a header seen again adds nothing.
	''' ValoriPx(3) gives the measure count; measure j takes its name from ValoriPx(4+2j) and its
	''' description from ValoriPx(5+2j). With two measures that is indexes 4,5 and 6,7. A
	''' non-numeric count creates no variables.
	''' </summary>
	Private Sub addPvarsProfili(ByVal dataset As DlmsDataSet)
		If Not Me.CreateProfileVariables Then Exit Sub
		Dim checkName As String = (dataset.Address & "_timestamp_0").Replace(".", "")
		If Me.IsPresent(checkName) Then Exit Sub
		Dim numeroValori As Integer
		If Not Integer.TryParse(dataset.ValoriPx(3), numeroValori) Then Exit Sub
		Dim newVar As Variabile
		Dim baseName As String
		For i As Integer = 0 To Me.RowNumProfileVariables - 1
			' The Anno2000 start value is what SaveReadedIecProfile reads as "no history yet",
			' which skips the slot shift.
			baseName = (dataset.Address & "_timestamp_" & i).Replace(".", "") 'Timestamp
			newVar = New Variabile With {.Name = baseName, .TipoDati = DatabaseDataType.DateTime, .Attivo = True,
				.Value = Anno2000}
			Me.Variabili.Add(newVar)

			baseName = (dataset.Address & "_dateInt_" & i).Replace(".", "") 'Year-month-day
			newVar = New Variabile With {.Name = baseName, .TipoDati = DatabaseDataType.Int32, .Attivo = True}
			Me.Variabili.Add(newVar)

			baseName = (dataset.Address & "_timeInt_" & i).Replace(".", "") 'Hour-minute-seconds
			newVar = New Variabile With {.Name = baseName, .TipoDati = DatabaseDataType.Int32, .Attivo = True}
			Me.Variabili.Add(newVar)

			baseName = (dataset.Address & "_status_" & i).Replace(".", "") 'Status
			newVar = New Variabile With {.Name = baseName, .TipoDati = DatabaseDataType.Int32, .Attivo = True}
			Me.Variabili.Add(newVar)

			For j As Integer = 0 To numeroValori - 1
				baseName = (dataset.Address & "_" & dataset.ValoriPx(4 + j * 2) & "_" & i).Replace(".", "") 'Misura
				newVar = New Variabile With {.Name = baseName, .TipoDati = DatabaseDataType.Float, .Attivo = True,
					.Description = dataset.ValoriPx(5 + j * 2)}
				Me.Variabili.Add(newVar)
			Next
		Next
		Logger.WriteInfo(testoLog(TestiApp.AggiunteVariabiliProfilo.FormatWith(dataset.Address)), True)
	End Sub

	''' <summary>
	''' rows(0) supplies the column layout for both the table and the CSV headers. The database
	''' option takes the place of the file entirely: that branch returns before any CSV text is
	''' built.
	''' </summary>
	Private Sub iecProfileToFile(ByVal profileNumber As Integer, ByVal rows As List(Of LoadProfileRow))
		Dim licenzaKO As Boolean = Not modMain.LandadorApplication.LicenzaGenericProfileOK
		With Me.LandadorApplication.Progetto
			If .OpzioniProgetto.SaveProfileOnDatabase Then
				Dim dbName As String = .OpzioniProgetto.Database
				Dim db As Landador.Database.Driver.Connessione = .DatabaseProject.GetConnessione(dbName)
				If db Is Nothing Then
					Logger.WriteInfo(testoLog("Database {0} non trovato!".FormatWith(dbName)), True)
					Exit Sub
				End If
				' The table name is the device name plus "_P.0" and the profile number, the same
				' stem the CSV file uses.
				Dim nomeTabella As String = mName & "_P.0" & profileNumber
				createIecProfileDataTable(db, nomeTabella, rows(0))
				iecProfileDataToDB(db, nomeTabella, rows, profileNumber, licenzaKO)
				Exit Sub
			End If
		End With
		Dim projectOpt As ProjectOptions = LandadorApplication.Progetto.OpzioniProgetto
		Dim separator As String = projectOpt.GenericProfileSeparator
		Dim csvDateFormat As String = projectOpt.CsvDateTimeFormat
		csvDateFormat.Replace("/", "-").Replace(":", ".")
		Dim sb As New StringBuilder
		Dim fileName As String = mName & "_P.0" & profileNumber & ".csv"
		Dim fullPath As String = LandadorApplication.Progetto.OpzioniProgetto.GenericProfileFolder & "\" & fileName
		'{Name}_P.02.csv
		If Not IO.File.Exists(fullPath) Then
			'Scrivi le intestazioni nel file vuoto
			Dim riga1 As String = "Timestamp"
			' Headers are written only when the file does not exist yet. Line one holds measure
			' names and line two holds OBIS name and unit. For ObisCode measures the OBIS name
			' moves to line one, and line two keeps only the unit.
			Dim riga2 As String = String.Empty
			Dim measureName As String, nomeObis As String, separatoreUdm As String
			With rows(0)
				Dim count As Integer = .Misure.Count - 1
				For i As Integer = 0 To count
					With .Misure(i)
						If .Misura = Misure.ObisCode Then
							measureName = .NomeObis
							nomeObis = String.Empty
						Else
							measureName = GetMeasureName(.Misura)
							nomeObis = .NomeObis
						End If
						riga1 &= "{0}{1}".FormatWith(separator, measureName)
						If .UdM.IsNotEmptyOrWhiteSpace Then
							' " - " is added only when there is a unit, giving "name - unit", and
							' otherwise just the name.
							separatoreUdm = " - "
						Else
							separatoreUdm = String.Empty
						End If
						riga2 &= "{0}{1}{2}{3}".FormatWith(separator, nomeObis, separatoreUdm, .UdM)
					End With
				Next
				' Status and its text close every row; line two gets two empty cells so its
				' columns line up with line one.
				riga1 &= "{0}Status{0}Status Desc.".FormatWith(separator)
				riga2 &= "{0}{0}".FormatWith(separator)
			End With
			'Scrivi le 2 righe di intestazione
			sb.AppendLine(riga1)
			sb.AppendLine(riga2)
		End If

		For i As Integer = 0 To rows.Count - 1
			Dim row As LoadProfileRow = rows(i)
			Dim demoMode As Boolean
			' Without the licence, rows with index 6 or more are replaced by a placeholder, except
			' the last row. Example: with 10 rows, rows 0–5 and 9 are written in full and rows 6–8
			' are masked.
			If i > 5 AndAlso i <> (rows.Count - 1) AndAlso licenzaKO Then
				demoMode = True
			Else
				demoMode = False
			End If
			Dim riga As String = row.DataOra.ToString(csvDateFormat)
			If demoMode Then
				riga &= separator & "Demo Mode ..."
			Else
				With row
					For k As Integer = 0 To .Misure.Count - 1
						' Invariant culture keeps a dot as the decimal mark whatever the machine
						' locale, so values do not clash with a comma separator.
						riga &= "{0}{1}".FormatWith(separator, (.Misure(k).Valore * .Misure(k).Scalamento).ToString(
							CultureInfo.InvariantCulture))
					Next
					' Bit 3 of the status is set from the row's OraLegale flag before the number
					' and its text are written.
					.ErrorStatus.SetBit(3, row.OraLegale)
					riga &= "{0}{1}{0}{2}".FormatWith(separator, .ErrorStatus.ToString,
						StatusToString(Me.mMeterType, row.ErrorStatus))
				End With
			End If
			sb.AppendLine(riga)
		Next

		' The last row's DataOra becomes the resume marker for the profile task in progress.
		If mTask = MeterTask.ReadLoadProfile1 Then
			mDownloadProfile1From = rows(rows.Count - 1).DataOra
		Else
			mDownloadProfile2From = rows(rows.Count - 1).DataOra
		End If
		FileUtils.WriteToFile(sb.ToString, fullPath, False)
		Dim profile As String = "P.0{0}".FormatWith(profileNumber)
		Logger.WriteInfo(testoLog(TestiApp.DatiProfiloSalvati.FormatWith(profile, fullPath)), True)
		Me.LandadorApplication.SaveProject()
	End Sub

	''' <summary>
	''' Column order is Timestamp, one Float per measure, Int16 Status, then Varchar(80) status
	''' text. The positional INSERT in iecProfileDataToDB relies on this order. An existing table is
	''' left unchanged, so the layout is fixed by the first rows ever stored.
	''' </summary>
	Private Sub createIecProfileDataTable(ByVal db As Landador.Database.Driver.Connessione, ByVal nomeTabella As String,
			ByVal row As LoadProfileRow)
		Dim colName As String, dataSql As String, dataType As DatabaseDataType
		If db.TableExist(nomeTabella.ToUpper) Then Exit Sub
		Dim createQuery As String = "CREATE TABLE [{0}] ([Timestamp] DATETIME NOT NULL{1})"
		Dim columns As String = String.Empty
		With row
			For i As Integer = 0 To .Misure.Count - 1
				With .Misure(i)
					If .Misura = Misure.ObisCode Then
						colName = .NomeObis
					Else
						colName = GetMeasureName(.Misura)
					End If
				End With
				dataType = DatabaseDataType.Float
				dataSql = db.DataLayer.GetSqlDatatype(dataType, 1)
				columns &= ", [{0}] {1} NULL".FormatWith(colName, dataSql)
			Next
		End With
		dataType = DatabaseDataType.Int16
		dataSql = db.DataLayer.GetSqlDatatype(dataType, 1)
		columns &= ", [{0}] {1} NULL".FormatWith("Status", dataSql)

		dataType = DatabaseDataType.Varchar
		dataSql = db.DataLayer.GetSqlDatatype(dataType, 80)
		columns &= ", [{0}] {1} NULL".FormatWith("Status Desc.", dataSql)

		Dim sql As String = createQuery.FormatWith(nomeTabella, columns)
		executeQuery(db, nomeTabella, sql)
		Logger.WriteTrace(testoLog(TestiDatabase.CreataTabella.FormatWith(nomeTabella)), True)
	End Sub

	''' <summary>
	''' Runs one INSERT per row with values in table column order. Rows masked by demo mode store
	''' NULL measures but keep timestamp and status. The marker advances after each insert, so on
	''' failure it points at the last stored row and SaveProject is skipped.
	''' </summary>
	Private Sub iecProfileDataToDB(ByVal db As Landador.Database.Driver.Connessione, ByVal nomeTabella As String,
			ByVal rows As List(Of LoadProfileRow), ByVal profileNumber As Integer, ByVal licenzaKO As Boolean)
		Dim insertQuery As String
		Dim insert As String = String.Empty
		Try
			Dim demoMode As Boolean
			For i As Integer = 0 To rows.Count - 1
				With rows(i)
					If i > 5 AndAlso i <> (rows.Count - 1) AndAlso licenzaKO Then
						demoMode = True
					Else
						demoMode = False
					End If
					insertQuery = "INSERT INTO [{0}] VALUES ({1})"
					insert = db.DataLayer.DateTimeMsToString(.DataOra)
					For k As Integer = 0 To .Misure.Count - 1
						Dim valoreSql As String = "NULL"
						If Not demoMode Then
							valoreSql = db.getSqlStringValue(.Misure(k).Valore * .Misure(k).Scalamento, 1)
						End If
						insert &= DataLayer.FieldsSeparator & valoreSql
					Next
					.ErrorStatus.SetBit(3, rows(i).OraLegale)
					' The lengths 1 and 80 passed here match the Int16 and Varchar(80) columns
					' created for Status and its text.
					insert &= DataLayer.FieldsSeparator & db.getSqlStringValue(.ErrorStatus, 1)
					insert &= DataLayer.FieldsSeparator & db.getSqlStringValue(StatusToString(Me.mMeterType,
						.ErrorStatus), 80)
					Dim sql As String = insertQuery.FormatWith(nomeTabella, insert)
					executeQuery(db, nomeTabella, sql)
					If mTask = MeterTask.ReadLoadProfile1 Then
						mDownloadProfile1From = .DataOra
					Else
						mDownloadProfile2From = .DataOra
					End If
				End With
			Next
		Catch ex As Exception
			Logger.WriteException(testoLog(ex.ToString), True)
			Exit Sub
		End Try

		Dim profile As String = "P.0{0}".FormatWith(profileNumber)
		Logger.WriteInfo(testoLog(TestiApp.DatiProfiloSalvatiDB.FormatWith(profile, db.Name)), True)
		Me.LandadorApplication.SaveProject()
	End Sub

	''' <summary>
	''' Data sets with an empty F are dropped first. Each remaining F that carries a timestamp entry
	''' (address starting "0.1.2") marks one historical row. The F values are gathered in reverse
	''' message order, so timeStampIndexes(0) comes from the last timestamp entry.
	''' </summary>
	Private Sub saveHistoricalValuesEMH(ByVal dataSets As List(Of DlmsDataSet))
		Dim testoIniCall As String = Reflection.MethodBase.GetCurrentMethod().Name & " - "
		Try
			For i As Integer = dataSets.Count - 1 To 0 Step -1
				If dataSets(i).F.IsEmptyOrWhiteSpace() Then
					dataSets.RemoveAt(i)
				End If
			Next

			'***Riempimento array x assi X e Y ***
			'Calcolo indici campo TimeStamp: in una riga di dati le misure possono essere a caso (es. 0.1.2(06-21),0.1.1(YYYYMMDD),....)
			'Dobbiamo filtrare per 0.1.2*, dopo troviamo il TimeStamp da mettere sull'asse X e i dati nei successivi elementi degli array per l'asse Y

			Dim timeStampIndexes As New List(Of String)
			Dim timeStampItemFilter As String = "0.1.2"
			For i As Integer = dataSets.Count - 1 To 0 Step -1
				If dataSets(i).Address.StartsWith(timeStampItemFilter) Then
					timeStampIndexes.Add(dataSets(i).F)
				End If
			Next
			' liv is the F length plus one separator character. RemoveRight(liv) is applied to
			' addresses to form the column names.
			Dim liv As Integer = timeStampIndexes(0).Length + 1 'in EMH l'altezza del punto è minore di 10

			Dim riga1 As New List(Of String), riga2 As New List(Of String)
			riga1.Add("Timestamp")
			riga2.Add(String.Empty)
			' Column headers come only from data sets sharing F with timeStampIndexes(0), so every
			' row's values are expected in the same order.
			For i As Integer = 0 To dataSets.Count - 1
				If dataSets(i).F = timeStampIndexes(0) Then
					If Not dataSets(i).Address.StartsWith(timeStampItemFilter) Then
						riga1.Add(dataSets(i).Address.RemoveRight(liv))
						riga2.Add(dataSets(i).Description)
					End If
				End If
			Next

			Dim rows As New List(Of LoadProfileRow)
			For i As Integer = 0 To timeStampIndexes.Count - 1
				Dim row As New LoadProfileRow(Me)
				Dim addme As Boolean = True
				For j As Integer = 0 To dataSets.Count - 1
					Dim dataSet As DlmsDataSet = dataSets(j)
					If dataSet.F = timeStampIndexes(i) Then
						If dataSet.Address.StartsWith(timeStampItemFilter) Then
							Dim dt As Date
							If IEC62056_21.TryParseDateTime(dataSet.StringValues(0), DateTimeFormat, DateTimeFormatShort, dt) Then
								row.DataOra = dt
							Else
								Logger.WriteError(testoLog(TestiApp.DataOraNonRiconosciuta.FormatWith(dataSet.StringValues(0))), _
						True)
								addme = False
								Exit For
							End If
						Else
							Dim value As Double
							If Double.TryParse(dataSet.StringValues(0), NumberStyles.Float, CultureInfo.InvariantCulture,
								value) Then
								' Units starting with k or K multiply by 1000, and m or M by
								' 1,000,000. For example, 12.5 with unit "kWh" is stored as 12500.
								If dataSet.Units(0).ToLower.StartsWith("k") Then value *= 1000
								If dataSet.Units(0).ToLower.StartsWith("m") Then value *= 1000 * 1000
								row.Valori.Add(value)
							Else
								' An unparseable value or timestamp drops that whole row rather
								' than leaving a gap in its columns.
								addme = False
								Exit For
							End If
						End If
					End If
				Next
				If addme Then rows.Add(row)
			Next

			historicalDataToFile(riga1, riga2, rows)
		Catch ex As Exception
			Logger.WriteError(testoLog(testoIniCall & ex.ToString), True)
		End Try
	End Sub

	''' <summary>
	''' Restituisce il mese più alto
	''' </summary>
	''' <returns>Indice MM massimo (es. "0")</returns>
	Private Function getIndiceMeseMaggiore(ByVal dataSets As List(Of DlmsDataSet)) As String
		' CInt throws on a non-numeric F. With an empty list, or when every F is zero or below,
		' the result is "0".
		Dim maxMM As Integer = 0, monthInt As Integer
		For i As Integer = dataSets.Count - 1 To 0 Step -1
			monthInt = CInt(dataSets(i).F)
			If monthInt > maxMM Then
				maxMM = monthInt
			End If
		Next
		Return maxMM.ToString
	End Function

	Private Sub saveHistoricalValuesIEC(ByVal dataSets As List(Of DlmsDataSet))
		Dim testoIniCall As String = Reflection.MethodBase.GetCurrentMethod().Name & " - "
		Try
			Dim timeStampIndexes As New List(Of String)
			timeStampIndexes.Add("0.9.1")
			timeStampIndexes.Add("0.9.2")
			timeStampIndexes.Add("0.1.0")
			Dim timeStamp As Date
			Dim timeStampFilter As Integer = -1
			' The call fills timeStamp and timeStampFilter. An error text is only logged and
			' parsing continues with whatever values were set.
			Dim txtOut As String = GetDateTimeBillingPeriodCounter(dataSets, timeStamp, timeStampFilter)
			If txtOut.IsNotEmptyOrWhiteSpace Then
				Logger.WriteError(testoLog(txtOut), True)
			End If
			For j As Integer = dataSets.Count - 1 To 0 Step -1
				If dataSets(j).F.IsEmptyOrWhiteSpace Then
					dataSets.RemoveAt(j)
				End If
			Next

			Dim liv As Integer = timeStampFilter.ToString.Length + 1

			Dim riga1 As New List(Of String), riga2 As New List(Of String)
			riga1.Add("Timestamp")
			riga2.Add(String.Empty)
			For i As Integer = 0 To dataSets.Count - 1
				If dataSets(i).F = timeStampFilter.ToString Then
					riga1.Add(dataSets(i).Address.RemoveRight(liv))
					riga2.Add(dataSets(i).Description)
				End If
			Next

			Dim rows As New List(Of LoadProfileRow)

			' Each pass takes the highest remaining F, builds one row and removes every data set
			' with that F, so the list shrinks until empty.
			While dataSets.Count <> 0
				Dim indexValuePair As String = getIndiceMeseMaggiore(dataSets)
				Dim row As New LoadProfileRow(Me)
				' The date is the start of timeStamp's month shifted by timeStampFilter minus F
				' months. With filter 5, F 5 gives timeStamp's own month and F 4 gives one month
				' later. Handling the highest F first makes rows come out in ascending date order,
				' which historicalDataToFile needs for its marker check.
				row.DataOra = timeStamp.StartOfMonth.AddMonths((-CInt(indexValuePair)) + timeStampFilter)
				Dim addme As Boolean = True
				For j As Integer = 0 To dataSets.Count - 1
					Dim dataSet As DlmsDataSet = dataSets(j)
					If dataSet.F = indexValuePair Then
						Dim value As Double
						If Double.TryParse(dataSet.StringValues(0), NumberStyles.Float, CultureInfo.InvariantCulture,
							value) Then
							If dataSet.Units(0).ToLower.StartsWith("k") Then value *= 1000
							If dataSet.Units(0).ToLower.StartsWith("m") Then value *= 1000 * 1000
							row.Valori.Add(value)
						Else
							addme = False
							Exit For
						End If
					End If
				Next
				If addme Then
					rows.Add(row)
				End If
				For j As Integer = dataSets.Count - 1 To 0 Step -1
					If dataSets(j).F = indexValuePair Then
						dataSets.RemoveAt(j)
					End If
				Next
			End While
			historicalDataToFile(riga1, riga2, rows)
		Catch ex As Exception
			Logger.WriteError(testoLog(testoIniCall & ex.ToString), True)
		End Try
	End Sub

#End Region

	Friend Sub SaveHistoricalValues(ByVal msg As DlmsMessage)
		If msg.DataSets.Count = 0 OrElse Not mSaveHistoricalDataIEC Then Exit Sub
		' Both parsers remove items from the list they receive, so a separate list is passed and
		' msg.DataSets keeps its entries.
		Dim ds As New List(Of DlmsDataSet)
		ds.AddRange(msg.DataSets)
		If Me.IsEMH Then
			saveHistoricalValuesEMH(ds)
		Else
			saveHistoricalValuesIEC(ds)
		End If
	End Sub

	''' <summary>
	''' The database option writes to table "&lt;name&gt;_HV" and skips the CSV entirely. Otherwise
	''' the CSV gets its two header lines only when the file is new.
	''' </summary>
	Private Sub historicalDataToFile(ByVal intestazione1 As List(Of String), ByVal intestazione2 As List(Of String), _
			ByVal rows As List(Of LoadProfileRow))
		With Me.LandadorApplication.Progetto
			If .OpzioniProgetto.SaveProfileOnDatabase Then
				Dim dbName As String = .OpzioniProgetto.Database
				Dim db As Landador.Database.Driver.Connessione = .DatabaseProject.GetConnessione(dbName)
				If db Is Nothing Then
					Logger.WriteInfo(testoLog("Database {0} non trovato!".FormatWith(dbName)), True)
					Exit Sub
				End If
				Dim nomeTabella As String = Me.mName & "_HV"
				createHistoricalDataTable(db, nomeTabella, intestazione1)
				historicalDataToDB(db, nomeTabella, rows)
				Exit Sub
			End If
		End With
		Dim fileName As String = Me.mName & "_HistoricalValues.csv"
		Dim fullPath As String = LandadorApplication.Progetto.OpzioniProgetto.GenericProfileFolder & "\" & fileName
		Dim separator As String
		Dim csvDateFormat As String
		With LandadorApplication.Progetto.OpzioniProgetto
			separator = .GenericProfileSeparator
			csvDateFormat = .CsvDateTimeFormat
		End With
		Dim sb As New StringBuilder

		Dim intestazione As String
		If Not IO.File.Exists(fullPath) Then
			intestazione = intestazione1(0)
			For i As Integer = 1 To intestazione1.Count - 1
				intestazione &= separator & intestazione1(i)
			Next
			sb.AppendLine(intestazione)

			intestazione = intestazione2(0)
			For i As Integer = 1 To intestazione2.Count - 1
				intestazione &= separator & intestazione2(i)
			Next
			sb.AppendLine(intestazione)
		End If
		Dim writeFile As Boolean = False
		For i As Integer = 0 To rows.Count - 1
			With rows(i)
				' A row is written only if newer than mHistoricalDataIECFrom, and the marker moves
				' with each written row. A row that follows a newer one is therefore skipped.
				If .DataOra > mHistoricalDataIECFrom Then
					mHistoricalDataIECFrom = .DataOra
					intestazione = .DataOra.ToString(csvDateFormat)
					For j As Integer = 0 To .Valori.Count - 1
						intestazione &= separator & .Valori(j).ToString(CultureInfo.InvariantCulture)
					Next
					sb.AppendLine(intestazione)
					writeFile = True
				End If
			End With
		Next
		' If no row was new, nothing is written and the project is not saved.
		If writeFile Then
			FileUtils.WriteToFile(sb.ToString, fullPath, False)
			Logger.WriteInfo(testoLog(TestiApp.DatiStoriciSalvati.FormatWith(fullPath)), True)
			Me.LandadorApplication.SaveProject()
		End If
	End Sub

End Class
End Namespace
