' Stores a downloaded generic-profile buffer either in a per-profile database table or as CSV,
' then copies its newest rows into a fixed grid of named variables. SaveReadedProfile2 is the
' entry point: it finds the profile by logical name, flags the two Itron layouts, calls
' addVarsProfili once to create the variables, hands the data to the database or file writer, and
' finally shifts older variable rows down and writes the new ones. saveReadedProfileInternal and
' getIntestazioneCsv turn the same data into CSV text and share the column rules for the Itron
' clock and billing layouts. Variable names follow prefix_timestamp_n, prefix_dateInt_n,
' prefix_timeInt_n and prefix_logicalName_attribute_n, so the code that creates them and the code
' that updates them must build names the same way.
Imports System.Globalization

Imports Landador.Driver.Cosem
Imports Landador.Driver.Cosem.Data
Imports Landador.Driver.CosemIC
Imports Landador.McLog

Imports Landador.Database.Driver
Imports Landador.Extensions.StringExtensions

Namespace Driver

    Partial Public Class Dispositivo
        Implements System.ComponentModel.INotifyPropertyChanged
        Implements IParentObject

#Region "Salvataggio profilo"

        ''' <summary>
        ''' Builds the full CSV text for one profile buffer: the two header lines from
        ''' getIntestazioneCsv, then one line per row, with columns matched to the profile's capture
        ''' objects by position. Any exception is logged and an empty string is returned, so callers
        ''' cannot tell a failure from a buffer with no output.
        ''' </summary>
        Private Function saveReadedProfileInternal(data As Cosem.Data, genericProfile As ProfGeneric, SEP_CSV As String, dateTimeFormat As String,
                                                   isLoadProfileItron As Boolean, isBillingItron As Boolean) As String

            Dim logPrefix As String = String.Concat(System.Reflection.MethodInfo.GetCurrentMethod.Name, " - ")
            Try

                Dim seq As SequenceArray = data.Value
                Dim csvText As New Text.StringBuilder
                Dim vars As SequenceStructure
                Dim row As SequenceStructure
                Dim dateTime As Date
                Dim iVar As Integer
                Dim iValue As Integer
                Dim var As Cosem.Data
                Dim value As Cosem.Data
                Dim capObj As CaptureObject
                Dim subCapObj As Cosem.CaptureObject
                Dim rowText As String = String.Empty
                ' Running timestamp for the rows. It starts at 1 Jan 2000 and is advanced by each
                ' row, so a row whose clock cannot be read is dated from the previous row.
                Dim wdate As Date = New Date(2000, 1, 1)

                'scrive l'intestazione
                csvText.Append(Me.getIntestazioneCsv(genericProfile, isLoadProfileItron, isBillingItron, SEP_CSV))

                With genericProfile

                    'a seconda del tipo di sort delle righe le ribalta
                    If .SortMethod = ProfGeneric.SortType.LIFO Then
                        ' A LIFO profile is reversed so that rows are written in the opposite of
                        ' the buffer's order, which the running timestamp below relies on.
                        seq.Elements.Reverse()
                    End If

                    'aggiunge i dati
                    For Each element As Cosem.Data In seq.Elements

                        row = element.Value
                        rowText = String.Empty

                        ' A row is skipped only while wdate still equals Anno2000 and its first
                        ' element has type 0. Once a timestamp has been derived, rows with an
                        ' empty first element are kept and dated from wdate.
                        If wdate <> Landador.modHelper.Anno2000 OrElse row.Elements(0).Type <> 0 Then

                            ' Math.Min bounds the loop by the shorter of the row and the capture
                            ' list, so extra elements on either side are ignored rather than
                            ' raising an index error.
                            For iVar = 0 To Math.Min(row.Elements.Count, .CaptureObjects.Count) - 1

                                var = row.Elements(iVar)
                                capObj = .CaptureObjects(iVar)

                                'ciclo per le istanze dei carichi ITRON su colonne separate
                                If isBillingItron Then
                                    ' Columns 1 and 2 of the Itron billing profile hold an array
                                    ' whose first element is a structure of sub-rows. Each sub-row
                                    ' gives a value in element 1 and a scaler in the first field
                                    ' of element 2, and each sub-row becomes its own CSV column.
                                    If iVar = 1 OrElse iVar = 2 Then
                                        vars = CType(CType(var.Value, SequenceArray).Elements(0).Value, SequenceStructure)
                                        For iValue = 0 To vars.Elements.Count - 1
                                            Dim subRow As SequenceStructure = vars.Elements(iValue).Value
                                            Dim val As Double = subRow.Elements(1).Value.ToInvariantString
                                            Dim scaler As Short = CType(CType(subRow.Elements(2).Value, SequenceStructure).Elements(0).Value, TypeInteger8).Value
                                            ' Applies the decimal scaler, e.g. a raw value of
                                            ' 12345 with a scaler of -2 becomes 123.45, which is
                                            ' then written in invariant culture so the decimal
                                            ' mark is always a dot.
                                            val *= Math.Pow(10, scaler)
                                            rowText &= val.ToString(System.Globalization.CultureInfo.InvariantCulture) & SEP_CSV
                                        Next

                                        ' Skips the generic handling below, because these columns
                                        ' have already been written.
                                        Continue For
                                    End If
                                End If

                                ' An attribute index of 0 means the whole object was captured, so
                                ' the value is a structure. Each element is formatted with its
                                ' matching sub-object, up to the shorter of the two lists.
                                If capObj.AttributeIndex = 0 Then

                                    'ha più attributi
                                    vars = CType(var.Value, SequenceStructure)
                                    For iValue = 0 To Math.Min(vars.Elements.Count, capObj.SubObjects.Count) - 1
                                        value = vars.Elements(iValue)
                                        subCapObj = capObj.SubObjects(iValue)
                                        rowText &= Me.getValueString(value, subCapObj) & SEP_CSV
                                    Next

                                Else

                                    ' Column 0 is the clock; every other column is formatted as a
                                    ' plain value.
                                    Select Case iVar

                                        Case 0
                                            If IsItron Then
                                                If tryGetDateTimeValue(var, dateTime) Then
                                                    ' For Itron, a year of 2000 means the meter sent no
                                                    ' real date, so the day is taken from wdate while
                                                    ' the hour and minute are kept and the seconds are
                                                    ' set to zero.
                                                    If dateTime.Year = 2000 Then
                                                        dateTime = New Date(wdate.Year, wdate.Month, wdate.Day, dateTime.Hour, dateTime.Minute, 0)
                                                    End If
                                                    ' The written timestamp is the result of
                                                    ' GetDateTimeNormalized15 plus 15 minutes. Without a
                                                    ' readable clock, the previous value simply advances
                                                    ' by 15 minutes, e.g. 10:15 becomes 10:30.
                                                    wdate = Cosem.Misc.GetDateTimeNormalized15(dateTime).AddMinutes(15)
                                                Else
                                                    wdate = wdate.AddMinutes(15)
                                                End If
                                            Else
                                                'determina la data del campione
                                                If tryGetDateTimeValue(var, dateTime) Then
                                                    wdate = dateTime
                                                Else
                                                    ' Without a readable clock, the row is dated one
                                                    ' capture period after the previous one, e.g. a
                                                    ' CapturePeriod of 900 seconds moves 10:00 to 10:15.
                                                    wdate = wdate.AddSeconds(.CapturePeriod)
                                                End If
                                            End If
                                            rowText &= Me.dateTimeToString(wdate) & SEP_CSV

                                        Case 1, 2, 3
                                            ' For the Itron load profile, columns 1 to 3 belong to
                                            ' the clock and get no CSV column, which matches the
                                            ' header starting its data columns at index 4.
                                            If isLoadProfileItron Then Continue For
                                            'aggiunge il valore
                                            rowText &= Me.getValueString(var, capObj) & SEP_CSV

                                        Case Else
                                            'aggiunge il valore
                                            rowText &= Me.getValueString(var, capObj) & SEP_CSV
                                    End Select
                                End If

                            Next

                            ' Drops the final character, the separator appended after the last
                            ' column. If no column was written the length is 0, Substring throws,
                            ' and the Catch returns an empty result.
                            rowText = rowText.Substring(0, rowText.Length - 1)

                            'aggiunge la riga
                            csvText.AppendLine(rowText)

                        End If

                    Next

                End With

                Return csvText.ToString

            Catch ex As Exception
                Logger.WriteError(testoLog(logPrefix & ex.ToString), True)
                Return String.Empty

            End Try

        End Function

        ''' <summary>
        ''' Entry point for a freshly read profile buffer ending at dataEnd. It saves the buffer to
        ''' the database or to a CSV file, then updates the profile variables when
        ''' CreateProfileVariables is on. Every exception, including the unknown-profile one, is
        ''' caught and logged here and is not rethrown.
        ''' </summary>
        Friend Sub SaveReadedProfile2(loadProfileIndex As Integer, data As Cosem.Data, dataEnd As Date)

            ' Static local, so the count survives between calls on the same instance and is never
            ' reset. With an expired licence, the first two calls still update the variables; from
            ' the third call on, the rows are discarded (counter 0→1, 1→2, then 2 > 1 clears
            ' them).
            Static contatoreLicenzaScaduta As Integer

            Dim logPrefix As String = String.Concat(System.Reflection.MethodInfo.GetCurrentMethod.Name, " - ")

            'verifica se la licenza è scaduta
            Dim licenzaScaduta As Boolean = Not Landador.modMain.LandadorApplication.LicenzaGenericProfileOK
            Dim logicalName As String
            Dim genericProfile As CosemIC.ProfGeneric

            Dim isLoadProfileItron As Boolean
            Dim isBillingItron As Boolean

            Try

                'se non ci sono elementi nell'array esce senza scrivere il csv
                If CType(data.Value, Cosem.SequenceArray).Elements.Count = 0 Then

                    ' An empty buffer still moves DownloadFrom to dataEnd, so the next download
                    ' starts after this window, and nothing is written.
                    Me.mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dataEnd
                    Exit Sub

                End If

                logicalName = Me.mDownloadDlmsProfiles(loadProfileIndex).LogicalName.ToString

                'effettua alcuni controlli per verificare che il profilo sia corretto
                genericProfile = Me.GetProfileFromName(logicalName)
                If genericProfile Is Nothing Then
                    'non dovrebbe accadere perchè è scandito dalla lista dei profili
                    Throw New Exception(Risorse.TestiApp.UnknownGenericProfile & logicalName)
                End If

                'verifica che sia un profilo Itron
                If IsItron AndAlso genericProfile.LogicalName.ValueString.StartsWith("000063") Then
                    isLoadProfileItron = True
                End If

                'verifica se è il profilo di billing itron
                If IsItron AndAlso genericProfile.LogicalName.ValueString = "0001620100FF" Then
                    isBillingItron = True
                End If

                'crea le variabili per i profili generici se previsto [OBIS_CODI]
                Me.addVarsProfili(loadProfileIndex, genericProfile)

                'salva il contenuto del file su file o database
                'qui dentro verifica se abilitato il salvataggio del profilo nel file dati
                Dim loadProfiles As New List(Of LoadProfileRow)

                ' The project option chooses between the database and CSV storage; only one of the
                ' two branches runs.
                Dim isLandadorValueSupported As Boolean = Me.LandadorApplication.Progetto.OpzioniProgetto.SaveProfileOnDatabase
                If isLandadorValueSupported Then

                    Dim proj = Me.LandadorApplication.Progetto
                    Dim dbName = proj.OpzioniProgetto.Database

                    'salva il contenuto del file (o i profili non ancora salvati) sul database
                    Dim cnn As Landador.Database.Driver.Connessione = proj.DatabaseProject.GetConnessione(dbName)
                    ' With no connection under the configured name, the database save is skipped
                    ' with an info log and the method goes on to the variable update.
                    If cnn Is Nothing Then
                        Me.Logger.WriteInfo(Me.TestoLog(Risorse.TestiApp.DatabaseNotFound.FormatWith(dbName)), True)
                    Else

                        ' The table name uses the same device-name and logical-name pattern as the
                        ' CSV file name in the other branch.
                        Dim tableName As String = String.Concat(Me.mName, "_Profile_", logicalName)

                        'crea la tabella del profilo se non esiste già
                        Me.createDlmsProfileDataTable(cnn, tableName, genericProfile, isLoadProfileItron, isBillingItron)

                        'carica i dati nel database
                        If isLoadProfileItron Then
                            Me.dlmsProfileToDB_LoadProfileItron(cnn, tableName, loadProfileIndex, data, dataEnd, genericProfile, licenzaScaduta)

                        ElseIf isBillingItron Then
                            Me.dlmsProfileToDB_BillingItron(cnn, tableName, loadProfileIndex, data, dataEnd, genericProfile, licenzaScaduta)

                        Else
                            Me.dlmsProfileToDB(cnn, tableName, loadProfileIndex, data, dataEnd, genericProfile, licenzaScaduta)

                        End If

                    End If

                Else
                    'salvataggio su file csv

                    'carica i profili da salvare nella collection "loadProfiles"
                    Dim projOpts As ProjectOptions = Me.LandadorApplication.Progetto.OpzioniProgetto

                    Dim fileNameProfile As String = String.Concat(Me.mName, "_Profile_", logicalName, ".csv")
                    Dim pathFile As String = String.Concat(projOpts.GenericProfileFolder & "\", fileNameProfile)
                    ' The header is requested only when the file does not exist yet, so appended
                    ' data never repeats it.
                    Dim createHeader As Boolean = Not IO.File.Exists(pathFile)
                    Dim sepCsv As String = projOpts.GenericProfileSeparator
                    ' loadProfiles is assigned only here; it is the list the variable update below
                    ' reads.
                    loadProfiles = Me.dlmsProfileToFile(loadProfileIndex, data, dataEnd, genericProfile,
                                                        isLoadProfileItron, isBillingItron,
                                                        licenzaScaduta, sepCsv, createHeader, pathFile)

                End If

                'se l'utente ha scelto di non creare le variabili su LandadorApplication esce subito
                If Me.CreateProfileVariables = False Then Exit Sub

                'salva i valori sulle variabili del profilo

                Dim prefixProfile As String = "P0" & loadProfileIndex + 1
                Dim loadprofileRowsToAdd As New List(Of LoadProfileRow)

                ' Reads the newest timestamp already written. addVarsProfili starts it at
                ' Anno2000, so a later date shows that earlier rows exist and must be shifted.
                Dim lastDateTime As Date = DirectCast(Me.GetVariabile(prefixProfile & "_timestamp_0").Value, Date)

                ' Sorted oldest first and then walked from the end, so only the newest
                ' RowNumProfileVariables rows are taken, e.g. 10 rows with 4 slots keeps the last
                ' 4.
                loadProfiles.Sort(Function(x, y) x.DataOra.CompareTo(y.DataOra))
                For i As Integer = loadProfiles.Count - 1 To 0 Step -1
                    loadprofileRowsToAdd.Add(loadProfiles(i))
                    If loadprofileRowsToAdd.Count = Me.RowNumProfileVariables Then Exit For
                Next
                loadProfiles.Clear()

                loadprofileRowsToAdd.Sort(Function(x, y) x.DataOra.CompareTo(y.DataOra))
                ' Sorting ascending and then reversing leaves the newest row at index 0, matching
                ' slot 0 of the variables.
                loadprofileRowsToAdd.Reverse()

                Dim iRow As Integer
                Dim iVar As Integer
                Dim var As Variabile
                Dim varCurr As Variabile
                Dim suffixVar As String
                Dim totRow As Integer

                If licenzaScaduta Then
                    If contatoreLicenzaScaduta > 1 Then
                        'cancella ogni variabile
                        loadprofileRowsToAdd.Clear()
                    Else
                        contatoreLicenzaScaduta += 1
                    End If
                End If

                totRow = loadprofileRowsToAdd.Count

                If totRow = 0 Then Exit Sub

                ' When earlier values exist and fewer new rows arrived than there are slots, old
                ' rows move down by totRow. For example, with 5 slots and 2 new rows, slot 4 takes
                ' slot 2, 3 takes 1 and 2 takes 0, and then slots 0 and 1 receive the new rows.
                ' Going downward copies each source before it is overwritten.
                If lastDateTime > Landador.modHelper.Anno2000 AndAlso totRow < Me.RowNumProfileVariables Then

                    For iRow = Me.RowNumProfileVariables - 1 To totRow Step -1

                        suffixVar = prefixProfile & "_timestamp_"
                        var = GetVariabile(suffixVar & iRow)
                        varCurr = GetVariabile(suffixVar & iRow - totRow)
                        var.Value = varCurr.Value
                        var.Status = varCurr.Status

                        suffixVar = prefixProfile & "_dateInt_"
                        var = GetVariabile(suffixVar & iRow)
                        varCurr = GetVariabile(suffixVar & iRow - totRow)
                        var.Value = varCurr.Value
                        var.Status = varCurr.Status

                        suffixVar = prefixProfile & "_timeInt_"
                        var = GetVariabile(suffixVar & iRow)
                        varCurr = GetVariabile(suffixVar & iRow - totRow)
                        var.Value = varCurr.Value
                        var.Status = varCurr.Status

                        ' Itron profiles start at capture index 4, the same start addVarsProfili
                        ' uses when it creates the variables.
                        For iVar = If(IsItron, 4, 1) To genericProfile.CaptureObjects.Count - 1

                            ' Must match the name pattern in addVarsProfili; here the row number
                            ' is appended afterwards.
                            suffixVar = "{0}_{1}_{2}_".FormatWith(prefixProfile, genericProfile.CaptureObjects(iVar).LogicalName.ToInvariantString, genericProfile.CaptureObjects(iVar).AttributeIndex)
                            var = GetVariabile(suffixVar & iRow)
                            varCurr = GetVariabile(suffixVar & iRow - totRow)
                            var.Value = varCurr.Value
                            var.Status = varCurr.Status

                        Next

                    Next

                End If

                For iRow = 0 To totRow - 1
                    'scrive le righe aggiornate

                    var = Me.GetVariabile(prefixProfile & "_timestamp_" & iRow)
                    var.Value = loadprofileRowsToAdd(iRow).DataOra
                    var.Status = StatoEnum.Connesso

                    var = Me.GetVariabile(prefixProfile & "_dateInt_" & iRow)
                    var.Value = loadprofileRowsToAdd(iRow).DataToInteger
                    var.Status = StatoEnum.Connesso

                    var = Me.GetVariabile(prefixProfile & "_timeInt_" & iRow)
                    var.Value = loadprofileRowsToAdd(iRow).OraToInteger
                    var.Status = StatoEnum.Connesso

                    Dim skipCols = 0
                    If IsItron Then
                        skipCols = 3
                    End If

                    Dim ii As Integer
                    For iVar = 1 + skipCols To genericProfile.CaptureObjects.Count - 1
                        ' ValoriStr holds only the value columns, so the index is shifted past the
                        ' clock columns, e.g. Itron iVar 4 and non-Itron iVar 1 both map to 0.
                        ii = iVar - 1 - skipCols

                        suffixVar = "{0}_{1}_{2}_{3}".FormatWith(prefixProfile, genericProfile.CaptureObjects(iVar).LogicalName.ToInvariantString, genericProfile.CaptureObjects(iVar).AttributeIndex, iRow)
                        var = Me.GetVariabile(suffixVar)

                        ' Each value is parsed into the variable's declared type. If parsing
                        ' fails, the raw string is stored instead, so a bad value never stops the
                        ' update. Floating-point values are parsed in invariant culture; the
                        ' integer and date parses use the current culture.
                        Select Case var.Datatype

                            Case ProtocolDataType.TypeInteger16

                                Try
                                    var.Value = Short.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii))
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case ProtocolDataType.TypeInteger32

                                Try
                                    var.Value = Integer.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii))
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case ProtocolDataType.TypeInteger64

                                Try
                                    var.Value = Long.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii))
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case ProtocolDataType.TypeUnsigned16

                                Try
                                    var.Value = UShort.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii))
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case ProtocolDataType.TypeUnsigned32

                                Try
                                    var.Value = UInteger.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii))
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case ProtocolDataType.TypeUnsigned64

                                Try
                                    var.Value = ULong.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii))
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case ProtocolDataType.TypeFloat32

                                Try
                                    var.Value = Single.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii), Globalization.CultureInfo.InvariantCulture)
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case ProtocolDataType.TypeFloat64

                                Try
                                    var.Value = Double.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii), Globalization.CultureInfo.InvariantCulture)
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case ProtocolDataType.TypeDateTime

                                Try
                                    var.Value = Date.Parse(loadprofileRowsToAdd(iRow).ValoriStr(ii))
                                Catch ex As Exception
                                    var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)
                                End Try

                            Case Else
                                var.Value = loadprofileRowsToAdd(iRow).ValoriStr(ii)

                        End Select
                        var.Status = StatoEnum.Connesso

                    Next

                Next

                loadprofileRowsToAdd.Clear()

                ' Raised once, after every slot has been written, rather than once per variable.
                Me.OnVarChanged()

            Catch ex As Exception
                Me.Logger.WriteError(Me.TestoLog(logPrefix & vbCrLf & ex.ToString), True)

            End Try

        End Sub

        ''' <summary>
        ''' Returns two CSV lines: the column identifiers as "logical name - attribute", and the
        ''' descriptions with any separator replaced by a comma so that a description cannot split a
        ''' column. Its column layout must match the one saveReadedProfileInternal writes.
        ''' </summary>
        Private Function getIntestazioneCsv(genericProfile As CosemIC.ProfGeneric, isLoadProfileItron As Boolean, isBillingItron As Boolean, SEP_CSV As String) As String

            Dim profile As ProfGeneric = genericProfile
            Dim capObj As Cosem.CaptureObject
            Dim subCapObj As Cosem.CaptureObject

            Dim textCols, textDesc As String
            Dim i As Integer

            Dim firstCapObjIndex As Integer
            'il clock ITRON è composto da data/ora e fuso
            'il billing ITRON contiene stringhe invece di numeri
            If isLoadProfileItron Then
                'ITRON clock - 4 valori
                capObj = Me.getClockCaptureObject
                ' The Itron load-profile clock comes from getClockCaptureObject and spans capture
                ' indexes 0 to 3, so the data columns start at 4.
                firstCapObjIndex = 4
            Else
                capObj = profile.CaptureObjects(0)
                firstCapObjIndex = 1
            End If

            textCols = String.Empty
            textDesc = String.Empty

            ' A capture object with sub-objects gets one column per sub-object; otherwise it gets
            ' a single column.
            If capObj.SubObjects.Count > 0 Then
                For Each subCapObj In capObj.SubObjects
                    textCols &= subCapObj.LogicalName.ToString & " - " & subCapObj.AttributeToString & SEP_CSV
                    textDesc &= subCapObj.Description.Replace(SEP_CSV, ",") & SEP_CSV
                Next
            Else
                textCols &= capObj.LogicalName.ToString & " - " & capObj.AttributeToString & SEP_CSV
                textDesc &= capObj.Description.Replace(SEP_CSV, ",") & SEP_CSV
            End If


            For i = firstCapObjIndex To profile.CaptureObjects.Count - 1

                capObj = profile.CaptureObjects(i)

                If isBillingItron Then
                    If i = 1 OrElse i = 2 Then
                        ' Itron billing columns 1 and 2 are expanded from the generic profile with
                        ' the same logical name, one "Value" column for each of its capture
                        ' objects.
                        Dim genProfile As ProfGeneric = Me.GenericProfileList.GetFromLogicalName(capObj.LogicalName)
                        For Each subCapObj In genProfile.CaptureObjects
                            textCols &= subCapObj.LogicalName.ToString & " - " & "Value" & SEP_CSV
                            textDesc &= subCapObj.Description.Replace(SEP_CSV, ",") & SEP_CSV
                        Next
                        Continue For
                    End If
                End If

                If capObj.SubObjects.Count > 0 Then
                    For Each subCapObj In capObj.SubObjects
                        textCols &= subCapObj.LogicalName.ToString & " - " & subCapObj.AttributeToString & SEP_CSV
                        textDesc &= subCapObj.Description.Replace(SEP_CSV, ",") & SEP_CSV
                    Next
                Else
                    textCols &= capObj.LogicalName.ToString & " - " & capObj.AttributeToString & SEP_CSV
                    textDesc &= capObj.Description.Replace(SEP_CSV, ",") & SEP_CSV
                End If

            Next

            ' RemoveRight(1) drops each line's trailing separator before the line breaks are
            ' added.
            Return textCols.RemoveRight(1) & vbCrLf & textDesc.RemoveRight(1) & vbCrLf

        End Function

        ''' <summary>
        ''' Creates the profile's variable grid once. The presence of prefix_timestamp_0 marks the
        ''' grid as created. For each of RowNumProfileVariables rows, it adds a timestamp, a date
        ''' integer, a time integer and one variable per capture object. For example, 4 rows and 6
        ''' non-Itron capture objects give 4 × (3 + 5) = 32 variables.
        ''' </summary>
        Private Sub addVarsProfili(loadProfileIndex As Integer, profile As CosemIC.ProfGeneric)

            'crea le variabili se non è stato già fatto e se previsto nelle opzioni di configurazione progetto
            Dim prefix As String = "P0" & loadProfileIndex + 1
            If Not Me.CreateProfileVariables Then
                'se l'utente ha scelto di non creare le variabili su LandadorApplication esce subito
                Exit Sub
            End If

            Dim varName As String = "{0}_timestamp_0".FormatWith(prefix)
            ' If the marker already exists, the method exits, so capture objects added to the
            ' profile later get no variables.
            If Me.IsPresent(varName) Then
                Exit Sub
            End If

            'crea le variabili se non esistono già

            Dim iRow As Integer
            Dim iVar As Integer
            Dim var As Variabile
            Dim textCol As String
            Dim firstCapObjIndex As Integer
            Dim capObj As Cosem.CaptureObject

            'aggiunge le variabili sulle righe precedenti
            For iRow = 0 To RowNumProfileVariables - 1

                'verifica se utilizza la prima colonna come orario o se è il modello ITRON
                If IsItron Then
                    'ITRON clock - 4 valori
                    capObj = Me.getClockCaptureObject
                    firstCapObjIndex = 4
                Else
                    capObj = profile.CaptureObjects(0)
                    firstCapObjIndex = 1
                End If
                Dim cap0 = capObj

                'crea la variabile del timestamp con la proprietà ObjectListElement se la variabile è presente sul profilo
                textCol = "{0}_timestamp_{1}".FormatWith(prefix, iRow)
                var = New Variabile With {.Name = textCol, .TipoDati = ProtocolDataType.TypeDateTime, .Attivo = True}
                var.Description = cap0.Description

                ' Only objects found in ObjectList get an element, cloned and given the captured
                ' attribute index, so the variable is tied to that attribute.
                If Me.ObjectList.Contains(cap0.LogicalName) Then
                    var.Element = cap0.ObjectListElement.Clone
                    var.Element.AttributeID = cap0.AttributeIndex
                End If

                ' The Anno2000 start value is what SaveReadedProfile2 compares against to tell
                ' whether a row slot has ever been filled.
                var.Value = Landador.modHelper.Anno2000

                Me.Variabili.Add(var)

                'crea la variabile della data in formato intero
                textCol = "{0}_dateInt_{1}".FormatWith(prefix, iRow)
                var = New Variabile With {.Name = textCol, .TipoDati = ProtocolDataType.TypeInteger32, .Attivo = True}
                Me.Variabili.Add(var)

                'crea la variabile dell'orario in formato intero
                textCol = "{0}_timeInt_{1}".FormatWith(prefix, iRow)
                var = New Variabile With {.Name = textCol, .TipoDati = ProtocolDataType.TypeInteger32, .Attivo = True}
                Me.Variabili.Add(var)

                For iVar = firstCapObjIndex To profile.CaptureObjects.Count - 1

                    capObj = profile.CaptureObjects(iVar)
                    textCol = "{0}_{1}_{2}_{3}".FormatWith(prefix, capObj.LogicalName.ToInvariantString, capObj.AttributeIndex, iRow)
                    var = New Variabile With {.Name = textCol, .Attivo = True}
                    var.Description = capObj.Description

                    ' The type defaults to Float32. An enum becomes Unsigned8, a data type of 0
                    ' becomes Integer32, a scaler of zero or less keeps the object's own data
                    ' type, and a positive scaler stays Float32. Objects missing from ObjectList
                    ' are Integer32.
                    Dim tipoDati As ProtocolDataType = ProtocolDataType.TypeFloat32

                    If Me.ObjectList.Contains(capObj.LogicalName) Then
                        var.Element = capObj.ObjectListElement.Clone
                        var.Element.AttributeID = capObj.AttributeIndex

                        With capObj.ObjectListElement
                            If .DataType = Cosem.Data.DataType.TypeEnum Then
                                tipoDati = ProtocolDataType.TypeUnsigned8
                            ElseIf .DataType = 0 Then
                                tipoDati = ProtocolDataType.TypeInteger32
                            ElseIf .Scaler <= 0 Then
                                tipoDati = CType(.DataType, ProtocolDataType)
                            End If
                            var.TipoDati = CInt(tipoDati)
                        End With
                    Else
                        var.TipoDati = ProtocolDataType.TypeInteger32

                    End If

                    Me.Variabili.Add(var)

                Next

            Next

            Me.Logger.WriteInfo(Me.TestoLog(Risorse.TestiApp.AggiunteVariabiliProfilo.FormatWith(prefix)), True)

        End Sub

#End Region


    End Class

End Namespace
