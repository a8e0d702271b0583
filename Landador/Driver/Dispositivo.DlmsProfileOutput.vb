Imports System.ComponentModel
Imports System.Globalization
Imports System.ServiceProcess
Imports System.Text
Imports Landador.Data
Imports Landador.Driver
Imports Landador.Extensions
Imports Landador.Utils
Imports Landador.Win32
Imports Landador.ModbusSlave.Data
Imports Landador.Modbus
Imports System.IO.Ports
Imports C1.Win.FlexGrid
Imports Landador.McLog

Namespace Driver
Partial Public Class Dispositivo
    Implements INotifyPropertyChanged
    Implements IParentObject

#Region "Attributi"


#End Region

#Region "Metodi Privati"

    ''' <summary>
    ''' Turns one profile buffer into CSV text with one line per kept row, and returns a
    ''' LoadProfileRow for every kept row, whether or not it was written. Column 0 becomes the
    ''' timestamp; the other columns are formatted by getValueString. A line is written only for a
    ''' new file or for a row later than DownloadFrom of the profile at loadProfileIndex, and
    ''' DownloadFrom advances as lines are written. With llicenzaKO set, output is reduced as
    ''' handled at stop_loop and lRetryVar.
    ''' </summary>
    Private Function dlmsProfileToFile(ByVal loadProfileIndex As Integer, ByVal data As Cosem.Data, ByVal dataEnd As Date, ByVal lGenericProfile As CosemIC.ProfGeneric, ByVal lIsLoadProfileItron As Boolean, ByVal lIsBillingItron As Boolean, ByVal llicenzaKO As Boolean, ByVal lSEP_CSV As String, ByVal lFileNew As Boolean, ByVal lPath As String) As List(Of LoadProfileRow)
        Dim returnValue As New List(Of LoadProfileRow)
        ' Static, so it keeps its value between calls on this instance. It is reset whenever
        ' llicenzaKO is False. Otherwise it counts written lines across calls, and once it is
        ' above 5 every later line is blanked like a stop_loop row.
        Static lRetryVar As Integer = 0
        Dim sb As New StringBuilder
        Dim lTempDate As Date
        If llicenzaKO = False Then
            lRetryVar = 0
        End If

        ' The header is produced only for a new file; for an existing file only data lines are
        ' built.
        If lFileNew = True Then
            sb.Append(getIntestazioneCsv(lGenericProfile, lIsLoadProfileItron, lIsBillingItron, lSEP_CSV))
        End If


        Dim profileGeneric As CosemIC.ProfGeneric = lGenericProfile
        Dim dataSequence As Cosem.SequenceArray = data.Value

        ' Rows are handled oldest first. The carried-forward timestamp (previous time plus a
        ' period) and the DownloadFrom comparison both assume time increases from row to row.
        If profileGeneric.SortMethod = CosemIC.ProfGeneric.SortType.LIFO Then
            dataSequence.Elements.Reverse()
        End If

        Dim dataStr As String
        Dim profileRow As LoadProfileRow

        Dim captureObject, subCaptureObject As Cosem.CaptureObject
        Dim subData, singleData As Cosem.Data
        ' The running timestamp starts at 1 January 2000 and is carried from row to row; a row
        ' without a decodable time derives its time from it.
        Dim dateTimeTmp As New Date(2000, 1, 1)
        Dim stop_loop As Boolean
        For i As Integer = 0 To dataSequence.Elements.Count - 1
            ' Licence-KO mode keeps rows 0–6 and the last row intact; the other rows are still
            ' processed but blanked at update_datastr. For example, with 10 rows, rows 0–6 and 9
            ' are full, while rows 7 and 8 keep only the timestamp and "Demo Mode...".
            If i > 6 AndAlso i <> (dataSequence.Elements.Count - 1) AndAlso llicenzaKO <> False Then
                stop_loop = True
            Else
                stop_loop = False
            End If

            Dim sequence As Cosem.SequenceStructure = dataSequence.Elements(i).Value

            dataStr = String.Empty

            ' A row whose first element is null-data is dropped while dateTimeTmp still equals
            ' Anno2000, because no earlier time exists to derive its timestamp from. Once a time
            ' is known, such rows are kept.
            If dateTimeTmp <> Anno2000 OrElse sequence.Elements(0).Type <> Cosem.Data.DataType.NullData Then

                profileRow = New LoadProfileRow(Me)

                ' The shorter of the data elements and the capture objects sets the column count;
                ' any extra elements on either side are ignored.
                For j As Integer = 0 To Math.Min(sequence.Elements.Count, profileGeneric.CaptureObjects.Count) - 1

                    Dim singleDataValueString As String = String.Empty
                    singleData = sequence.Elements(j)
                    captureObject = lGenericProfile.CaptureObjects(j)

                    ' In an Itron billing profile, columns 1 and 2 hold an array whose first
                    ' element is a structure of entries. Each entry has the raw value at index 1
                    ' and, at index 2, a structure whose first item is the Integer8 scaler. For
                    ' example, 12345 with scaler −2 gives 123.45. The scaled values are joined
                    ' with the separator into consecutive cells.
                    If lIsBillingItron Then
                        If j = 1 OrElse j = 2 Then
                            Dim progressivo As Cosem.SequenceStructure = CType(CType(singleData.Value, Cosem.SequenceArray).Elements(0).Value, Cosem.SequenceStructure)
                            For z As Integer = 0 To progressivo.Elements.Count - 1
                                Dim singoloComplexObj As Cosem.SequenceStructure = progressivo.Elements(z).Value
                                Dim valore As Double = singoloComplexObj.Elements(1).Value.ToInvariantString
                                Dim scaler As Short = CType(CType(singoloComplexObj.Elements(2).Value, Cosem.SequenceStructure).Elements(0).Value, Cosem.TypeInteger8).Value
                                valore = valore * Math.Pow(10, scaler)
                                singleDataValueString = singleDataValueString & valore.ToString(CultureInfo.InvariantCulture) & lSEP_CSV
                            Next
                            singleDataValueString = singleDataValueString.RemoveRight(1)
                            ' Jumps past the generic handling, but not past the licence blanking
                            ' at update_datastr.
                            GoTo update_datastr
                        End If
                    End If

                    ' Attribute index 0 means the whole object was captured. The element is a
                    ' structure whose items pair with SubObjects by position, and each item is
                    ' formatted and joined. In an Itron billing profile, the fifth item (k = 4) of
                    ' column 0 becomes the row's timestamp.
                    If captureObject.AttributeIndex = 0 Then
                        Dim element As Cosem.SequenceStructure = singleData.Value
                        For k As Integer = 0 To Math.Min(element.Elements.Count, captureObject.SubObjects.Count) - 1
                            subData = element.Elements(k)
                            subCaptureObject = captureObject.SubObjects(k)

                            singleDataValueString &= getValueString(subData, subCaptureObject) & lSEP_CSV

                            If j = 0 Then
                                If lIsBillingItron AndAlso k = 4 Then dateTimeTmp = getDateTimeFromOctetString(subData)
                            End If
                        Next
                        singleDataValueString = singleDataValueString.RemoveRight(1)

                    Else
                        If j = 0 Then
                            ' For Itron timestamps, a decoded time whose year is 2000 keeps only
                            ' its hour and minute and takes its date from the previous timestamp.
                            ' The result goes through Cosem.Misc.GetDateTimeNormalized15 and is
                            ' moved on 15 minutes. Without a decodable time, the previous
                            ' timestamp simply advances 15 minutes, e.g. 10:15 becomes 10:30.
                            If IsItron Then
                                '-- Leggo l'orario dal profilo
                                If tryGetDateTimeValue(singleData, lTempDate) Then
                                    If lTempDate.Year = 2000 Then lTempDate = New Date(dateTimeTmp.Year, dateTimeTmp.Month, dateTimeTmp.Day, lTempDate.Hour, lTempDate.Minute, 0)
                                    dateTimeTmp = Cosem.Misc.GetDateTimeNormalized15(lTempDate).AddMinutes(15)
                                Else
                                    dateTimeTmp = dateTimeTmp.AddMinutes(15)
                                End If
                            ElseIf tryGetDateTimeValue(singleData, lTempDate) Then
                                dateTimeTmp = lTempDate
                            Else
                                dateTimeTmp = dateTimeTmp.AddSeconds(profileGeneric.CapturePeriod)
                            End If

                            singleDataValueString = dateTimeToString(dateTimeTmp)
                            ' DataOra is set only here, that is, for a column 0 that is a single
                            ' attribute rather than a whole-object capture.
                            profileRow.DataOra = dateTimeTmp

                        Else

                            Select Case j
                                Case 3, 2, 1
                                    ' In an Itron load profile, columns 1 to 3 are left out
                                    ' altogether. Continue For also bypasses the blanking and the
                                    ' append, so neither the CSV line nor ValoriStr gets a cell
                                    ' for them.
                                    If lIsLoadProfileItron Then
                                        Continue For
                                    End If

                                    singleDataValueString = CStr(getValueString(singleData, captureObject))
                                    ' ValoriStr receives only single-attribute columns from index
                                    ' 1 onward; whole-object and Itron billing cells go to the CSV
                                    ' line only.
                                    profileRow.ValoriStr.Add(singleDataValueString)
                                Case Else


                                    singleDataValueString = CStr(getValueString(singleData, captureObject))
                                    profileRow.ValoriStr.Add(singleDataValueString)

                            End Select

                        End If
                    End If

update_datastr:
                    ' Blanking keeps column 0 so the line still has its timestamp, writes "Demo
                    ' Mode..." in column 1 and empties the rest. The separators stay, so the
                    ' column count does not change.
                    If stop_loop OrElse lRetryVar > 5 Then
                        If j <> 0 Then
                            If j = 1 Then
                                singleDataValueString = "Demo Mode..."
                            Else
                                singleDataValueString = String.Empty
                            End If
                        End If
                    End If

                    dataStr = dataStr & singleDataValueString & lSEP_CSV
                Next
                ' RemoveRight(1) drops the separator left after the last cell.
                dataStr = dataStr.RemoveRight(1)
                ' Every kept row is returned, even one that is not written to the file.
                returnValue.Add(profileRow)
                ' Only rows later than DownloadFrom are appended to an existing file, while a new
                ' file gets every row. Because DownloadFrom is raised for each written row, a
                ' repeated download does not append rows already saved.
                Dim add_in_file As Boolean = (dateTimeTmp > mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom)
                If lFileNew OrElse add_in_file Then
                    sb.AppendLine(dataStr)
                    ' Counts written lines only in licence-KO mode; this feeds the lRetryVar > 5
                    ' check.
                    If llicenzaKO Then lRetryVar += 1
                End If
                If add_in_file Then mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dateTimeTmp
            End If

        Next

        ' After the loop, DownloadFrom moves up to dataEnd if that is later. The next read then
        ' starts at the end of the requested range, even when the last rows were empty or dropped.
        If dataEnd > mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom Then
            mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dataEnd
        End If

        profileGeneric = Nothing

        ' With mCreateOnlyProfileVariables set, nothing is written or logged. The rows are still
        ' returned, DownloadFrom still advances and the project is still saved.
        If mCreateOnlyProfileVariables = False Then

            FileUtils.WriteToFile(sb.ToString, lPath, False)

            Logger.WriteInfo(TestoLog(Risorse.TestiApp.DatiProfiloSalvati.FormatWith(lGenericProfile.LogicalName.ToString, lPath)), True)
        End If

        LandadorApplication.SaveProject()

        Return returnValue
    End Function
    ''' <summary>
    ''' Inserts each kept row of a profile buffer into nomeTabella, one INSERT per row, and advances
    ''' DownloadFrom as dlmsProfileToFile does. Values are listed without column names, so their
    ''' order must follow the table built by createDlmsProfileDataTable: Timestamp first, then the
    ''' capture objects from index 1.
    ''' </summary>
    Private Sub dlmsProfileToDB(ByVal db As Database.Driver.Connessione, ByVal nomeTabella As String, ByVal loadProfileIndex As Integer, ByVal data As Cosem.Data, ByVal dataEnd As Date, ByVal lGenericProfile As CosemIC.ProfGeneric, ByVal llicenzaKO As Boolean)
        Dim lTempDate As Date
        Dim profileGeneric As CosemIC.ProfGeneric = lGenericProfile
        Dim dataSequence As Cosem.SequenceArray = data.Value

        If profileGeneric.SortMethod = CosemIC.ProfGeneric.SortType.LIFO Then
            dataSequence.Elements.Reverse()
        End If

        Dim captureObject, subCaptureObject As Cosem.CaptureObject
        Dim subData, singleData As Cosem.Data
        Dim dateTimeTmp As New Date(2000, 1, 1)
        Dim dataValueString, query As String
        Dim dataValuesStr As String = String.Empty
        For i As Integer = 0 To dataSequence.Elements.Count - 1

            ' Licence-KO mode inserts only rows 0 to 6 and the last row. Unlike the CSV output,
            ' the other rows are left out entirely; for example, 10 rows give 8 inserts.
            If i <= 6 OrElse i = (dataSequence.Elements.Count - 1) OrElse llicenzaKO = False Then


                ' Rebuilt for each row because FormatWith below replaces query with the filled-in
                ' text.
                query = "INSERT INTO [{0}] VALUES ({1})"
                Dim sequence As Cosem.SequenceStructure = dataSequence.Elements(i).Value


                If dateTimeTmp <> Anno2000 OrElse sequence.Elements(0).Type <> Cosem.Data.DataType.NullData Then

                    For j As Integer = 0 To Math.Min(sequence.Elements.Count, profileGeneric.CaptureObjects.Count) - 1
                        dataValueString = String.Empty
                        singleData = sequence.Elements(j)
                        captureObject = lGenericProfile.CaptureObjects(j)

                        If captureObject.AttributeIndex = 0 Then
                            Dim element As Cosem.SequenceStructure = singleData.Value
                            For k As Integer = 0 To Math.Min(element.Elements.Count, captureObject.SubObjects.Count) - 1
                                subData = element.Elements(k)
                                subCaptureObject = captureObject.SubObjects(k)

                                dataValueString = dataValueString & Landador.Data.Layer.DataLayer.FieldsSeparator & getValueString(subData, subCaptureObject)

                            Next
                            dataValueString = dataValueString.RemoveRight(1)
                        Else

                            ' Column 0 starts a new value list. The assignment replaces the
                            ' previous row's values with this row's timestamp, and later columns
                            ' are appended after FieldsSeparator.
                            If j = 0 Then
                                If tryGetDateTimeValue(singleData, lTempDate) Then
                                    dateTimeTmp = lTempDate
                                Else
                                    ' Without a decodable time, the previous timestamp advances by
                                    ' CapturePeriod seconds.
                                    dateTimeTmp = dateTimeTmp.AddSeconds(profileGeneric.CapturePeriod)
                                End If

                                dataValuesStr = db.DataLayer.DateTimeMsToString(dateTimeTmp)

                            ElseIf j = 1 OrElse j = 2 OrElse j = 3 Then

                                ' The db overload formats capture-time attributes with
                                ' db.DataLayer.DateTimeMsToString rather than as display text.
                                dataValueString = getValueString(db, singleData, captureObject)
                                dataValuesStr = dataValuesStr & Landador.Data.Layer.DataLayer.FieldsSeparator & dataValueString

                            Else


                                dataValueString = getValueString(db, singleData, captureObject)
                                dataValuesStr = dataValuesStr & Landador.Data.Layer.DataLayer.FieldsSeparator & dataValueString

                            End If

                        End If
                    Next

                    ' Produces INSERT INTO [nomeTabella] VALUES (timestamp followed by the column
                    ' values), with no column list.
                    query = query.FormatWith(nomeTabella, dataValuesStr)

                    executeQuery(db, nomeTabella, query)
                    ' Only moves DownloadFrom forward. Rows earlier than DownloadFrom are still
                    ' inserted, since nothing here filters them.
                    If dateTimeTmp > mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom Then mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dateTimeTmp

                End If
            End If
        Next

        If dataEnd > mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom Then
            mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dataEnd
        End If

        profileGeneric = Nothing

        Logger.WriteInfo(TestoLog(Risorse.TestiApp.DatiProfiloSalvatiDB.FormatWith(nomeTabella, db.Name)), True)

        LandadorApplication.SaveProject()

    End Sub

    ''' <summary>
    ''' Database variant for an Itron load profile. Timestamps are rebuilt as in the Itron branch of
    ''' dlmsProfileToFile, and columns 1 to 3 are not inserted. This matches
    ''' createDlmsProfileDataTable, which starts the columns at index 4 for such profiles.
    ''' </summary>
    Private Sub dlmsProfileToDB_LoadProfileItron(ByVal db As Database.Driver.Connessione, ByVal nomeTabella As String, ByVal loadProfileIndex As Integer, ByVal data As Cosem.Data, ByVal dataEnd As Date, ByVal lGenericProfile As CosemIC.ProfGeneric, ByVal llicenzaKO As Boolean)
        Dim lTempDate As Date

        Dim profileGeneric As CosemIC.ProfGeneric = lGenericProfile
        Dim dataSequence As Cosem.SequenceArray = data.Value

        If profileGeneric.SortMethod = CosemIC.ProfGeneric.SortType.LIFO Then
            dataSequence.Elements.Reverse()
        End If

        Dim captureObject, subCaptureObject As Cosem.CaptureObject
        Dim subData, singleData As Cosem.Data
        Dim dateTimeTmp As New Date(2000, 1, 1)
        Dim dataValueString, query As String
        Dim dataValuesStr As String = String.Empty
        For i As Integer = 0 To dataSequence.Elements.Count - 1

            If i <= 6 OrElse i = (dataSequence.Elements.Count - 1) OrElse llicenzaKO = False Then

                query = "INSERT INTO [{0}] VALUES ({1})"
                Dim sequence As Cosem.SequenceStructure = dataSequence.Elements(i).Value


                If dateTimeTmp <> Anno2000 OrElse sequence.Elements(0).Type <> Cosem.Data.DataType.NullData Then

                    For j As Integer = 0 To Math.Min(sequence.Elements.Count, profileGeneric.CaptureObjects.Count) - 1
                        dataValueString = String.Empty
                        singleData = sequence.Elements(j)
                        captureObject = lGenericProfile.CaptureObjects(j)

                        If captureObject.AttributeIndex = 0 Then
                            Dim element As Cosem.SequenceStructure = singleData.Value
                            For k As Integer = 0 To Math.Min(element.Elements.Count, captureObject.SubObjects.Count) - 1
                                subData = element.Elements(k)
                                subCaptureObject = captureObject.SubObjects(k)

                                dataValueString = dataValueString & Landador.Data.Layer.DataLayer.FieldsSeparator & getValueString(subData, subCaptureObject)

                            Next
                            dataValueString = dataValueString.RemoveRight(1)



                        Else

                            If j = 0 Then
                                '-- Leggo l'orario dal profilo
                                If tryGetDateTimeValue(singleData, lTempDate) Then
                                    ' Year 2000 is treated as a time with no usable date: hour and
                                    ' minute are kept and the date comes from the previous
                                    ' timestamp.
                                    If lTempDate.Year = 2000 Then lTempDate = New Date(dateTimeTmp.Year, dateTimeTmp.Month, dateTimeTmp.Day, lTempDate.Hour, lTempDate.Minute, 0)
                                    dateTimeTmp = Cosem.Misc.GetDateTimeNormalized15(lTempDate).AddMinutes(15)
                                Else
                                    dateTimeTmp = dateTimeTmp.AddMinutes(15)
                                End If

                                dataValuesStr = db.DataLayer.DateTimeMsToString(dateTimeTmp)
                            ElseIf j = 1 OrElse j = 2 OrElse j = 3 Then
                                ' Skipped so the value list lines up with the table, which has no
                                ' columns for indexes 1 to 3.
                                Continue For
                            Else


                                dataValueString = getValueString(db, singleData, captureObject)
                                dataValuesStr = dataValuesStr & Landador.Data.Layer.DataLayer.FieldsSeparator & dataValueString


                            End If

                        End If
                    Next

                    query = query.FormatWith(nomeTabella, dataValuesStr)

                    executeQuery(db, nomeTabella, query)
                    If dateTimeTmp > mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom Then mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dateTimeTmp

                End If
            End If
        Next

        If dataEnd > mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom Then
            mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dataEnd
        End If

        profileGeneric = Nothing

        Logger.WriteInfo(TestoLog(Risorse.TestiApp.DatiProfiloSalvatiDB.FormatWith(nomeTabella, db.Name)), True)

        LandadorApplication.SaveProject()

    End Sub

    ''' <summary>
    ''' Database variant for an Itron billing profile. Column 0 may be a whole-object capture whose
    ''' fifth item gives the timestamp. Columns 1 and 2 always take the scaled-entry route, whatever
    ''' their attribute index, and createDlmsProfileDataTable gives them no table column.
    ''' </summary>
    Private Sub dlmsProfileToDB_BillingItron(ByVal db As Database.Driver.Connessione, ByVal nomeTabella As String, ByVal loadProfileIndex As Integer, ByVal data As Cosem.Data, ByVal dataEnd As Date, ByVal lGenericProfile As CosemIC.ProfGeneric, ByVal llicenzaKO As Boolean)
        Dim lTempDate As Date

        Dim profileGeneric As CosemIC.ProfGeneric = lGenericProfile
        Dim dataSequence As Cosem.SequenceArray = data.Value

        If profileGeneric.SortMethod = CosemIC.ProfGeneric.SortType.LIFO Then
            dataSequence.Elements.Reverse()
        End If

        Dim captureObject, subCaptureObject As Cosem.CaptureObject
        Dim subData, singleData As Cosem.Data
        Dim dateTimeTmp As New Date(2000, 1, 1)
        Dim dataValueString, query As String
        Dim dataValuesStr As String = String.Empty
        For i As Integer = 0 To dataSequence.Elements.Count - 1

            If i <= 6 OrElse i = (dataSequence.Elements.Count - 1) OrElse llicenzaKO = False Then

                query = "INSERT INTO [{0}] VALUES ({1})"
                Dim sequence As Cosem.SequenceStructure = dataSequence.Elements(i).Value


                If dateTimeTmp <> Anno2000 OrElse sequence.Elements(0).Type <> Cosem.Data.DataType.NullData Then

                    For j As Integer = 0 To Math.Min(sequence.Elements.Count, profileGeneric.CaptureObjects.Count) - 1
                        dataValueString = String.Empty
                        singleData = sequence.Elements(j)
                        captureObject = lGenericProfile.CaptureObjects(j)


                        ' Checked before AttributeIndex, so columns 1 and 2 never reach the
                        ' generic branches. Each entry value is scaled by 10^scaler; for example,
                        ' 500 with scaler 1 gives 5000.
                        If j = 1 OrElse j = 2 Then
                            Dim progressivo As Cosem.SequenceStructure = CType(CType(singleData.Value, Cosem.SequenceArray).Elements(0).Value, Cosem.SequenceStructure)
                            For z As Integer = 0 To progressivo.Elements.Count - 1
                                Dim singoloComplexObj As Cosem.SequenceStructure = progressivo.Elements(z).Value
                                Dim valore As Double = singoloComplexObj.Elements(1).Value.ToInvariantString
                                Dim scaler As Short = CType(CType(singoloComplexObj.Elements(2).Value, Cosem.SequenceStructure).Elements(0).Value, Cosem.TypeInteger8).Value
                                valore = valore * Math.Pow(10, scaler)
                                dataValueString = dataValueString & Landador.Data.Layer.DataLayer.FieldsSeparator & valore.ToString(CultureInfo.InvariantCulture)

                            Next

                        ElseIf captureObject.AttributeIndex = 0 Then
                            Dim element As Cosem.SequenceStructure = singleData.Value
                            For k As Integer = 0 To Math.Min(element.Elements.Count, captureObject.SubObjects.Count) - 1
                                subData = element.Elements(k)
                                subCaptureObject = captureObject.SubObjects(k)

                                dataValueString = dataValueString & Landador.Data.Layer.DataLayer.FieldsSeparator & getValueString(subData, subCaptureObject)

                                ' The fifth item of column 0 holds the capture time as an octet
                                ' string; it becomes the running timestamp.
                                If j = 0 AndAlso k = 4 Then
                                    dateTimeTmp = getDateTimeFromOctetString(subData)
                                End If
                            Next
                            dataValueString = dataValueString.RemoveRight(1)
                            ' Starts this row's value list with that timestamp, as the
                            ' single-attribute timestamp branch below does.
                            If j = 0 Then dataValuesStr = db.DataLayer.DateTimeMsToString(dateTimeTmp)
                        Else

                            If j = 0 Then
                                '-- Leggo l'orario dal profilo
                                If tryGetDateTimeValue(singleData, lTempDate) Then
                                    If lTempDate.Year = 2000 Then lTempDate = New Date(dateTimeTmp.Year, dateTimeTmp.Month, dateTimeTmp.Day, lTempDate.Hour, lTempDate.Minute, 0)
                                    dateTimeTmp = Cosem.Misc.GetDateTimeNormalized15(lTempDate).AddMinutes(15)
                                Else
                                    dateTimeTmp = dateTimeTmp.AddMinutes(15)
                                End If

                                dataValuesStr = db.DataLayer.DateTimeMsToString(dateTimeTmp)
                            Else


                                dataValueString = getValueString(db, singleData, captureObject)
                                dataValuesStr = dataValuesStr & Landador.Data.Layer.DataLayer.FieldsSeparator & dataValueString


                            End If

                        End If
                    Next

                    query = query.FormatWith(nomeTabella, dataValuesStr)

                    executeQuery(db, nomeTabella, query)
                    If dateTimeTmp > mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom Then mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dateTimeTmp

                End If
            End If
        Next

        If dataEnd > mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom Then
            mDownloadDlmsProfiles(loadProfileIndex).DownloadFrom = dataEnd
        End If

        profileGeneric = Nothing

        Logger.WriteInfo(TestoLog(Risorse.TestiApp.DatiProfiloSalvatiDB.FormatWith(nomeTabella, db.Name)), True)

        LandadorApplication.SaveProject()

    End Sub


    ''' <summary>
    ''' Creates nomeTabella only when TableExist reports it missing for the upper-cased name; an
    ''' existing table is kept as is, even if the profile's capture objects have changed. The
    ''' columns are a non-null Timestamp, then one nullable column per capture object named "logical
    ''' name - attribute". Each column is typed through ConvertDataType and the database's
    ''' GetSqlDatatype.
    ''' </summary>
    Private Sub createDlmsProfileDataTable(ByVal db As Database.Driver.Connessione, ByVal nomeTabella As String, ByVal genericProfile As CosemIC.ProfGeneric, ByVal isLoadProfileItron As Boolean, ByVal isBillingItron As Boolean)
        Dim name As String = String.Empty
        Dim query As String
        Dim columns As String
        Dim captureObject As Cosem.CaptureObject
        If db.TableExist(nomeTabella.ToUpper) = False Then
            query = "CREATE TABLE [{0}] ([Timestamp] DATETIME NOT NULL{1})"
            columns = String.Empty
            With genericProfile

                Dim firstIndex As Integer
                ' Itron load profiles start at index 4, leaving out capture objects 1 to 3, which
                ' the Itron insert also skips. Other profiles start at 1 because column 0 fills
                ' Timestamp.
                If isLoadProfileItron Then
                    captureObject = getClockCaptureObject()
                    firstIndex = 4
                Else
                    captureObject = .CaptureObjects(0)
                    firstIndex = 1
                End If


                For j As Integer = firstIndex To .CaptureObjects.Count - 1
                    captureObject = .CaptureObjects(j)

                    ' Columns 1 and 2 of an Itron billing profile add no table column; Continue
                    ' For skips them after looking up, in GenericProfileList, the profile their
                    ' logical name refers to.
                    If isBillingItron AndAlso (j = 1 OrElse j = 2) Then

                        Dim itronInternalCapObj As CosemIC.ProfGeneric = GenericProfileList.GetFromLogicalName(captureObject.LogicalName)

                        For Each cp As Cosem.CaptureObject In itronInternalCapObj.CaptureObjects
                            name = cp.LogicalName.ToString & " - " & cp.AttributeToString
                        Next
                        Continue For

                    End If

                    ' Whole-object captures (those with sub-objects) are not handled here; the
                    ' exception stops table creation for the whole profile.
                    If captureObject.SubObjects.Count > 0 Then Throw New Exception("Attribute ID All to implement!!!!!!!")

                    name = captureObject.LogicalName.ToString & " - " & captureObject.AttributeToString
                    Dim dataType As DatabaseDataType = ConvertDataType(captureObject.ObjectListElement.DataType)
                    ' A value of -1 means ConvertDataType found no database type. The column is
                    ' left out with a warning, and creation goes on with the next capture object.
                    If dataType = -1 Then
                        Logger.WriteAvviso("Datatype not compatible with Database: {0}".FormatWith(captureObject.ObjectListElement.DataType.ToString), True)
                        Continue For
                    End If

                    Dim sqlDataType As String = db.DataLayer.GetSqlDatatype(dataType, 1)
                    columns = columns & ", [{0}] {1} NULL".FormatWith(name, sqlDataType)
                Next



            End With

            query = query.FormatWith(nomeTabella, columns)

            executeQuery(db, nomeTabella, query)

            Logger.WriteTrace(TestoLog(Risorse.TestiDatabase.CreataTabella.FormatWith(nomeTabella)), True)
        End If
    End Sub


    ''' <summary>
    ''' Formats one captured attribute for the database, choosing by class and attribute index.
    ''' Attribute 1 is taken as the logical name for every class and is returned via ToString.
    ''' Scaler_unit, status and capture-time attributes go to their own formatters, with capture
    ''' times written through db.DataLayer. Anything unmatched, including unknown classes, falls
    ''' back to getAttributeValue or ValueToString.
    ''' </summary>
    Private Function getValueString(ByVal db As Database.Driver.Connessione, ByVal element As Cosem.Data, ByVal captureObject As Cosem.CaptureObject) As String

        If captureObject.AttributeIndex = 1 Then
            Return element.Value.ToString()
        End If

        Select Case captureObject.ClassID
            ' Class 1 (Data) has no special attribute after the logical name; everything goes to
            ' getAttributeValue.
            Case 1
                Select Case captureObject.AttributeIndex
                    Case Else
                        Return getAttributeValue(element, captureObject)
                End Select

            ' Class 3 (Register): attribute 3 is scaler_unit, as in Register.AttributeIDs.
            Case 3
                Select Case captureObject.AttributeIndex
                    Case 3
                        Return getAttributeScalerUnit(element)
                    Case Else
                        Return getAttributeValue(element, captureObject)
                End Select

            Case 4
                Select Case captureObject.AttributeIndex
                    Case 3
                        Return getAttributeScalerUnit(element)
                    Case 4
                        Return getAttributeStatus(element)
                    Case 5
                        Return getAttributeCaptureTime(db, element)
                    Case Else
                        Return getAttributeValue(element, captureObject)
                End Select
            ' In this class, scaler_unit is attribute 4 and status is 5, while attributes 6 and 7
            ' are both decoded as dates.
            Case 5
                Select Case captureObject.AttributeIndex
                    Case 3
                        Return getAttributeValue(element, captureObject)
                    Case 4
                        Return getAttributeScalerUnit(element)
                    Case 5
                        Return getAttributeStatus(element)
                    Case 6
                        Return getAttributeCaptureTime(db, element)
                    Case 7
                        Return getAttributeCaptureTime(db, element)
                    Case 8
                        Return getAttributeValue(element, captureObject)
                    Case 9
                        Return getAttributeValue(element, captureObject)
                    Case Else
                        Return getAttributeValue(element, captureObject)
                End Select


            ' Attribute 2 is decoded as a date, attribute 3 goes to getAttributeValue and
            ' attribute 4 to getAttributeStatus; the rest use ValueToString.
            Case 8
                Select Case captureObject.AttributeIndex
                    Case 2
                        Return getAttributeCaptureTime(db, element)
                    Case 3
                        Return getAttributeValue(element, captureObject)
                    Case 4
                        Return getAttributeStatus(element)
                    Case Else
                        Return element.Value.ValueToString
                End Select

            Case Else
                Return element.Value.ValueToString
        End Select

    End Function

    ''' <summary>
    ''' Decodes the octet-string date with getDateTimeFromOctetString and writes it in the text
    ''' format db.DataLayer uses for dates.
    ''' </summary>
    Private Function getAttributeCaptureTime(ByVal db As Database.Driver.Connessione, ByVal element As Cosem.Data) As String
        Dim singleDateTimeTmp As Date = getDateTimeFromOctetString(element)
        Return db.DataLayer.DateTimeMsToString(singleDateTimeTmp)
    End Function

#End Region

    ''' <summary>
    ''' Returns 2 only while the current task is ReadLoadProfile2; every other task gives 1.
    ''' </summary>
    Public Function GetProfileNumber() As Integer

        If mTask = MeterTask.ReadLoadProfile2 Then
            Return 2
        End If
        Return 1


    End Function
End Class
End Namespace
