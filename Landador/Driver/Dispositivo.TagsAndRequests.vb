' Builds the device's tag registrations, the write handling for its internal control variables,
' and the COSEM requests that read a generic profile. Writes to the internal variables store the
' profile settings: the profile name, entry mode or date-range mode, the entry bounds and the
' dates. ReadProfileSAD and ReadProfileVAS read those settings to build a selective-access
' descriptor or a variable-access list. SaveReadedProfile then turns the returned data into a CSV
' file and clears the read trigger. The "2" variants and the "_ByEntry" variants take their bounds
' from parameters instead of the stored settings.
Option Explicit On
Option Strict On
Imports System.Xml.Serialization
Imports System.IO
Imports dlms = Landador.Driver.Cosem
Imports Landador.Driver.DataLink
Imports log = Landador.McLog
Imports System.Reflection
Imports Landador.Driver
Imports Landador.Driver.CosemIC
Imports cosem = Landador.Driver.Cosem
Imports Landador.Extensions
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Namespace Driver
Partial Public Class Dispositivo
    Implements INotifyPropertyChanged, IParentObject

    ''' <summary>
    ''' Registers tags only when the device has a parent. Internal variables start with Good
    ''' quality, while device variables start as NotConnected until they are read.
    ''' </summary>
    Friend Sub AddTags()

        If mParent IsNot Nothing Then
            For Each v In mVariabiliInterne
                Landador.LandadorApplicationOpc.AddTag(v, Quality.Good)
            Next
            For Each v In mVariabili
                Landador.LandadorApplicationOpc.AddTag(v, Quality.NotConnected)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Unlike AddTags, this runs without checking the parent, so it also runs for a device whose
    ''' tags were never added.
    ''' </summary>
    Friend Overridable Sub RemoveTags()
        For Each v In mVariabiliInterne
            LandadorApplicationOpc.RemoveTag(v, Quality.Good)
        Next
        For Each v In mVariabili
            LandadorApplicationOpc.RemoveTag(v, Quality.Good)
        Next
    End Sub
    ''' <summary>
    ''' Normalises a value written to one of the internal control variables, stores it, and rewrites
    ''' newVal through ByRef so the caller gets the coerced value. Each block compares by reference,
    ''' so only the block for the written variable runs. Any other variable passes through
    ''' unchanged, and the result is always True.
    ''' </summary>
    Friend Overridable Function WriteVarInternal([var] As VarInternal, ByRef newVal As Object) As Boolean
        ' Refresh acts as a one-shot trigger: a true write calls Refresh and the stored value
        ' falls back to False at once.
        If [var] Is mVariableRefresh Then
            Dim tmpBool As Boolean
            ' A value that cannot convert to Boolean counts as False, not as an error.
            Try
                tmpBool = CBool(newVal)
            Catch ex As Exception
                tmpBool = False
            End Try
            If tmpBool Then Refresh()
            [var].Value = False
            newVal = False
        End If

        If [var] Is mVariableActive Then
            Dim tmpBool As Boolean
            Try
                tmpBool = CBool(newVal)
            Catch ex As Exception
                tmpBool = False
            End Try
            Attivo = tmpBool
            newVal = tmpBool
        End If

        ' The read trigger can only stay true while a profile name is set, so an empty name forces
        ' it to False.
        If [var] Is mVariableReadProfile Then
            Dim tmpBool As Boolean
            Try
                tmpBool = CBool(newVal)
            Catch ex As Exception
                tmpBool = False
            End Try
            If String.IsNullOrEmpty(mVariableProfileName.Value.ToString()) Then
                tmpBool = False
            End If
            mVariableReadProfile.Value = tmpBool
            newVal = tmpBool
        End If

        If [var] Is mVariableProfileName Then
            Dim tmp As String = newVal.ToString
            mVariableProfileName.Value = tmp
            newVal = tmp
        End If

        If [var] Is mVariableReadProfileFrom Then
            ' Falls back to 00:01 of the previous day when the value is not a date. For example, a
            ' write at 15 March 10:30 gives 14 March 00:01.
            Dim tmpDefault As DateTime = New DateTime(Now.Year, Now.Month, Now.Day).AddDays(-1).AddMinutes(1)
            Dim tmpDate As DateTime
            Try
                tmpDate = CDate(newVal)
            Catch ex As Exception
                tmpDate = tmpDefault
            End Try
            mVariableReadProfileFrom.Value = tmpDate
            newVal = tmpDate
        End If

        If [var] Is mVariableReadProfileTo Then
            ' Falls back to midnight at the start of today. For example, a write at 15 March 10:30
            ' gives 15 March 00:00.
            Dim tmpDefault As DateTime = New DateTime(Now.Year, Now.Month, Now.Day)
            Dim tmpDate As DateTime
            Try
                tmpDate = CDate(newVal)
            Catch ex As Exception
                tmpDate = tmpDefault
            End Try
            mVariableReadProfileTo.Value = tmpDate
            newVal = tmpDate
        End If

        ' Entry mode and range mode exclude each other only when one is set true. Setting one
        ' false leaves the other untouched.
        If [var] Is mVariableProfileIsEntry Then
            Dim tmp As Boolean
            Try
                tmp = CBool(newVal)
            Catch ex As Exception
                tmp = False
            End Try
            mVariableProfileIsEntry.Value = tmp
            If tmp Then
                mVariableProfileIsRange.Value = False
            End If
            newVal = tmp
        End If

        If [var] Is mVariableProfileIsRange Then
            Dim tmp As Boolean
            Try
                tmp = CBool(newVal)
            Catch ex As Exception
                tmp = False
            End Try
            mVariableProfileIsRange.Value = tmp
            If tmp Then
                mVariableProfileIsEntry.Value = False
            End If
            newVal = tmp
        End If

        If [var] Is mVariableProfileEntryFrom Then
            Dim tmp As UInteger
            Try
                ' CUInt throws on negative, fractional-overflow or non-numeric input, so values
                ' such as "-5" or "abc" become 1.
                tmp = CUInt(newVal)
            Catch ex As Exception
                tmp = 1
            End Try
            mVariableProfileEntryFrom.Value = tmp
            newVal = tmp
        End If

        If [var] Is mVariableProfileEntryTo Then
            Dim tmp As UInteger
            Try
                tmp = CUInt(newVal)
            Catch ex As Exception
                tmp = 1
            End Try
            mVariableProfileEntryTo.Value = tmp
            newVal = tmp
        End If
        Return True

    End Function

    ''' <summary>
    ''' Private interface implementation that forwards to the overridable method, so a derived
    ''' override also applies to calls made through IParentObject.
    ''' </summary>
    Private Function IParentObject_WriteVarInternal([var] As VarInternal, ByRef newVal As Object) As Boolean Implements IParentObject.WriteVarInternal
        Return Me.WriteVarInternal([var], newVal)
    End Function
    ''' <summary>
    ''' Returns the name unchanged if it is free. Otherwise it increments a trailing number of up to
    ''' five digits and keeps its zero padding, so "Var007" becomes "Var008", "Var009" and so on. A
    ''' name with no trailing digits, or with six or more, gets "_1", "_2" and so on appended. Going
    ''' past the pad width widens the number, so "Var99" becomes "Var100".
    ''' </summary>
    Public Function GetUniqueVarName(name As String) As String
        If Not IsPresent(name) Then Return name
        Dim regex As Regex = New Regex("\d+$")
        Dim match As Match = regex.Match(name)
        If match.Success And match.Length < 6 Then
            Dim baseName As String = name.Substring(0, name.Length - match.Length)
            Dim indice As Integer = CInt(match.Value) + 1
            Dim format As String = New String("0"c, match.Length)
            While IsPresent(baseName & indice.ToString(format))
                indice += 1
            End While
            Return baseName & indice.ToString(format)
        Else
            Dim indice As Integer = 1
            While IsPresent(name & "_" & indice)
                indice += 1
            End While
            Return name & "_" & indice
        End If
    End Function



    ''' <summary>
    ''' Copies the device by an XML round trip through a memory stream, using the runtime type. The
    ''' copy holds only what XmlSerializer writes, which is the public read/write members, and it is
    ''' a separate object graph.
    ''' </summary>
    Public Function DeepClone() As Dispositivo
        Dim ms As New MemoryStream()
        Dim xmlSerialize As New XmlSerializer(Me.GetType)
        xmlSerialize.Serialize(ms, Me)
        ms.Position = 0
        Dim o As Object = xmlSerialize.Deserialize(ms)
        Return CType(o, Dispositivo)
    End Function

    ''' <summary>
    ''' Returns the first device variable flagged for writing, or Nothing when no variable is
    ''' flagged.
    ''' </summary>
    Public Function GetVarToWrite() As Variabile
        For Each v In mVariabili
            If v.Scrivi Then Return v
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Restituisce il riferimento al ProfGeneric con il logicalname specificato,
    ''' oppure Nothing se non presente. Se la lista dei profili è vuota solleva un'eccezione
    ''' </summary>
    ''' <param name="name">Logicalname del ProfGeneric</param>
    ''' <returns>Riferimento al ProfGeneric</returns>
    ''' <remarks></remarks>
    Public Function GetProfileFromName(name As String) As ProfGeneric
        Dim genericProfile As ProfGeneric = Nothing
        For Each genericProfile In mGenericProfileList
            ' Matches on the exact string form of the logical name, so case and separators must
            ' match.
            If genericProfile.LogicalName.ToString = name Then Return genericProfile
        Next
        If genericProfile Is Nothing Then
            Throw New Exception(Landador.Risorse.TestiApp.UnknownGenericProfile & name)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a capture object for attribute 2 (the time) of the clock object, class 8, at
    ''' 0-0:1.0.0.255. Itron devices use it to restrict ranges instead of the profile's first
    ''' column.
    ''' </summary>
    Private Function getClockCaptureObject() As cosem.CaptureObject
        Dim obj As New cosem.CaptureObject() With {.ClassID = 8, .LogicalName = New cosem.OctetString("00-00-01-00-00-FF"), .AttributeIndex = 2, .DataIndex = 0}
        Return obj
    End Function


#Region "Parametri connessione"
    ''' <summary>
    ''' CUShort throws OverflowException if a configured address falls outside 0 to 65535.
    ''' </summary>
    Friend Function GetHdlcParameters() As HdlcParameters
        Return New HdlcParameters With {
                        .ClientMACAddress = CUShort(HdlcClientAddress),
                        .ServerAddressSize = HdlcAddressSize,
                        .ServerUpperMACAddressValue = CUShort(HdlcLogicalAddress),
                        .ServerLowerMACAddressValue = CUShort(HdlcPhysicalAddress),
                        .SetupVersion = HdlcSetupVersion,
                        .UseFrameSize = HdlcUseFrameSize,
                        .MaxInfoFieldLengthReceive = MaxInfoFieldLengthReceive,
                        .MaxInfoFieldLengthTransmit = MaxInfoFieldLengthTransmit,
                        .WindowSizeReceive = HdlcWindowSizeReceive,
                        .WindowSizeTransmit = HdlcWindowSizeTransmit
                        }
    End Function
    ''' <summary>
    ''' The wrapper reuses the HDLC client address as its source port and the logical address as its
    ''' destination port.
    ''' </summary>
    Friend Function GetWrapperParameters() As WrapperParameters
        Return New WrapperParameters With {
                        .SourcePort = CUShort(HdlcClientAddress),
                        .DestinationPort = CUShort(HdlcLogicalAddress)
                        }
    End Function


#End Region

#Region "PROFILI"
    ''' <summary>
    ''' Builds selective access from the stored settings. Entry mode is tested first, so it wins if
    ''' both flags are set. Returns Nothing when neither mode is on.
    ''' </summary>
    Friend Function ReadProfileSAD(pg As CosemIC.ProfGeneric) As cosem.SelectiveAccessDescriptor
        checkLicenza()
        Dim sad As New cosem.SelectiveAccessDescriptor With {.AccessSelector = New cosem.TypeUnsigned8}

        If CBool(mVariableProfileIsEntry.Value) Then
            Logger.WriteInfo(testoLog("Generic Profile: " & pg.LogicalName.ToString & " - Range from "), True)
            sad.AccessSelector.Value = 2 'entry selector
            ' The entry descriptor takes the stored entry bounds, plus 1 and the capture-object
            ' count as its last two arguments, so the span covers every capture object.
            Dim p2 As New cosem.EntryDescriptor(CUInt(mVariableProfileEntryFrom.Value), CUInt(mVariableProfileEntryTo.Value), 1, CUShort(pg.CaptureObjects.Count))
            Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.LetturaProfiloEntry.FormatWith(pg.LogicalName, CUInt(mVariableProfileEntryFrom.Value).ToString, CUInt(mVariableProfileEntryTo.Value).ToString)), True)
            sad.AccessParameters = CType(p2.GetValue, cosem.Data)

        ElseIf CBool(mVariableProfileIsRange.Value) Then
            sad.AccessSelector.Value = 1 'range selector
            Dim p2 As New cosem.RangeDescriptor
            ' Itron devices restrict the range by the clock object. Other devices use the
            ' profile's first capture object, which needs at least one capture object to exist.
            If IsItron Then
                p2.RestrictingObject = getClockCaptureObject()
            Else
                p2.RestrictingObject = pg.CaptureObjects(0)
            End If
            ' Each bound is encoded as COSEM date-time bytes wrapped in an octet string before it
            ' is set as the range limit.
            Dim ctDate As New cosem.TypeDateTime() With {.Value = CDate(mVariableReadProfileFrom.Value)}
            Dim ctString As New cosem.OctetString() With {.Value = ctDate.Bytes.ToArray}
            p2.FromValue.Value = ctString
            ctDate = New cosem.TypeDateTime With {.Value = CDate(mVariableReadProfileTo.Value)}
            ctString = New cosem.OctetString() With {.Value = ctDate.Bytes.ToArray}
            p2.ToValue.Value = ctString
            sad.AccessParameters = CType(p2.GetValue, cosem.Data)
            Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.LetturaProfiloDate.FormatWith(pg.LogicalName, CDate(mVariableReadProfileFrom.Value).ToString(Me.LandadorApplication.DateTimeFormat.DateTime), CDate(mVariableReadProfileTo.Value).ToString(Me.LandadorApplication.DateTimeFormat.DateTime))), True)

        Else
            Return Nothing
        End If
        Return sad
    End Function
    'ONLY FOR HOT DLMS PROFILE DOWNLOAD, OTHER PART ARE DISABLED
    Friend Function ReadProfileSAD2(pg As CosemIC.ProfGeneric, stepProfileDateFrom As Date, stepProfileDateTo As Date) As cosem.SelectiveAccessDescriptor
        Dim sad As New cosem.SelectiveAccessDescriptor With {.AccessSelector = New cosem.TypeUnsigned8}
        sad.AccessSelector.Value = 1 'range selector
        Dim p2 As New cosem.RangeDescriptor
        If IsItron Then
            p2.RestrictingObject = getClockCaptureObject()
        Else
            p2.RestrictingObject = pg.CaptureObjects(0)
        End If
        Dim ctDate As New cosem.TypeDateTime() With {.Value = stepProfileDateFrom}
        Dim ctString As New cosem.OctetString() With {.Value = ctDate.Bytes.ToArray}
        p2.FromValue.Value = ctString
        ctDate = New cosem.TypeDateTime With {.Value = stepProfileDateTo}
        ctString = New cosem.OctetString() With {.Value = ctDate.Bytes.ToArray}
        p2.ToValue.Value = ctString
        sad.AccessParameters = CType(p2.GetValue, cosem.Data)
        Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.LetturaProfiloDate.FormatWith(pg.LogicalName, stepProfileDateFrom.ToString(Me.LandadorApplication.DateTimeFormat.DateTime), stepProfileDateTo.ToString(Me.LandadorApplication.DateTimeFormat.DateTime))), True)

        Return sad
    End Function
    ''' <summary>
    ''' Requests entries 1 to num across all capture objects, so num = 10 asks for the first ten
    ''' entries.
    ''' </summary>
    Friend Function ReadProfileSAD_ByEntry(pg As CosemIC.ProfGeneric, num As Integer) As cosem.SelectiveAccessDescriptor
        checkLicenza()
        Dim sad As New cosem.SelectiveAccessDescriptor With {.AccessSelector = New cosem.TypeUnsigned8}
        sad.AccessSelector.Value = 2 'entry selector
        Dim p2 As New cosem.EntryDescriptor(1, CUInt(num), 1, CUShort(pg.CaptureObjects.Count))
        Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.LetturaProfiloEntry.FormatWith(pg.LogicalName, "1", num.ToString)), True)
        sad.AccessParameters = CType(p2.GetValue, cosem.Data)
        Return sad
    End Function
    ''' <summary>
    ''' Builds the variable-access list for the profile named in the internal name variable. The
    ''' list is empty when neither entry mode nor range mode is set.
    ''' </summary>
    Friend Function ReadProfileVAS() As List(Of dlms.VariableAccessSpecification)
        checkLicenza()
        Dim list As New List(Of cosem.VariableAccessSpecification)
        Dim vas As New cosem.VariableAccessSpecification
        Dim pa As New cosem.ParametrisedAccess()
        Dim tmp As String = mVariableProfileName.Value.ToString
        ' GetProfileFromName returns Nothing for an unknown name when the list is not empty, so
        ' this check turns that case into an exception as well.
        Dim pg As ProfGeneric = GetProfileFromName(tmp)
        If pg Is Nothing Then
            Throw New Exception(Landador.Risorse.TestiApp.UnknownGenericProfile & tmp)
        End If
        ' pg(2) gives the variable that the parametrised access targets.
        pa.VariableName = pg(2)

        If CBool(mVariableProfileIsEntry.Value) Then
            pa.Selector = cosem.ParametrisedAccess.AccessSelectorType.Entry
            Dim p As New cosem.EntryDescriptor(CUInt(mVariableProfileEntryFrom.Value), CUInt(mVariableProfileEntryTo.Value), 1, CUShort(pg.CaptureObjects.Count))
            Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.LetturaProfiloEntry.FormatWith(pg.LogicalName, CUInt(mVariableProfileEntryFrom.Value).ToString, CUInt(mVariableProfileEntryTo.Value).ToString)), True)
            pa.Parameter = p

        ElseIf CBool(mVariableProfileIsRange.Value) Then
            pa.Selector = cosem.ParametrisedAccess.AccessSelectorType.Range
            ' Unlike ReadProfileSAD, this always restricts by the first capture object, even on
            ' Itron devices.
            Dim sap2 As New cosem.RangeDescriptor With {.RestrictingObject = pg.CaptureObjects(0)}
            Dim ctDate As New cosem.TypeDateTime() With {.Value = CDate(mVariableReadProfileFrom.Value)}
            Dim ctString As New cosem.OctetString() With {.Value = ctDate.Bytes.ToArray}
            sap2.FromValue.Value = ctString
            ctDate = New cosem.TypeDateTime With {.Value = CDate(mVariableReadProfileTo.Value)}
            ctString = New cosem.OctetString() With {.Value = ctDate.Bytes.ToArray}
            sap2.ToValue.Value = ctString
            Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.LetturaProfiloDate.FormatWith(pg.LogicalName, CDate(mVariableReadProfileFrom.Value).ToString(Me.LandadorApplication.DateTimeFormat.DateTime), CDate(mVariableReadProfileTo.Value).ToString(Me.LandadorApplication.DateTimeFormat.DateTime))), True)
            pa.Parameter = sap2

        Else
            Return list
        End If

        vas.Value = pa
        list.Add(vas)


        Return list
    End Function

    'ONLY FOR HOT DLMS PROFILE DOWNLOAD, OTHER PART ARE DISABLED
    Friend Function ReadProfileVAS2(ByVal loadProfileIndex As Integer, stepProfileDateFrom As Date, stepProfileDateTo As Date) As List(Of cosem.VariableAccessSpecification)
        Dim list As New List(Of cosem.VariableAccessSpecification)
        Dim vas As New cosem.VariableAccessSpecification
        Dim pa As New cosem.ParametrisedAccess()
        Dim tmp As String = mDownloadDlmsProfiles(loadProfileIndex).LogicalName.ToString
        Dim pg As ProfGeneric = GetProfileFromName(tmp)
        If pg Is Nothing Then
            Throw New Exception(Landador.Risorse.TestiApp.UnknownGenericProfile & tmp)
        End If
        pa.VariableName = pg(2)
        pa.Selector = cosem.ParametrisedAccess.AccessSelectorType.Range
        Dim sap2 As New cosem.RangeDescriptor With {.RestrictingObject = pg.CaptureObjects(0)}
        Dim ctDate As New cosem.TypeDateTime() With {.Value = stepProfileDateFrom}
        Dim ctString As New cosem.OctetString() With {.Value = ctDate.Bytes.ToArray}
        sap2.FromValue.Value = ctString
        ctDate = New cosem.TypeDateTime With {.Value = stepProfileDateTo}
        ctString = New cosem.OctetString() With {.Value = ctDate.Bytes.ToArray}
        sap2.ToValue.Value = ctString
        Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.LetturaProfiloDate.FormatWith(pg.LogicalName, stepProfileDateFrom.ToString(Me.LandadorApplication.DateTimeFormat.DateTime), stepProfileDateTo.ToString(Me.LandadorApplication.DateTimeFormat.DateTime))), True)

        pa.Parameter = sap2
        vas.Value = pa
        list.Add(vas)
        Return list
    End Function

    ''' <summary>
    ''' Entry counterpart of ReadProfileSAD_ByEntry, wrapped as a one-item variable-access list.
    ''' </summary>
    Friend Function ReadProfileVAS_ByEntry(pg As CosemIC.ProfGeneric, num As Integer) As List(Of cosem.VariableAccessSpecification)
        checkLicenza()
        Dim list As New List(Of cosem.VariableAccessSpecification)
        Dim vas As New cosem.VariableAccessSpecification
        Dim pa As New cosem.ParametrisedAccess() With {.VariableName = pg(2), .Selector = cosem.ParametrisedAccess.AccessSelectorType.Entry}
        Dim p As New cosem.EntryDescriptor(1, CUInt(num), 1, CUShort(pg.CaptureObjects.Count))
        Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.LetturaProfiloEntry.FormatWith(pg.LogicalName, "1", num.ToString)), True)
        pa.Parameter = p
        vas.Value = pa
        list.Add(vas)
        Return list
    End Function

    ''' <summary>
    ''' Resets the read trigger before anything else, so it returns to False even if a later step
    ''' throws. The profile name is then resolved, the data is formatted as CSV text with the
    ''' project's separator and date format, and the file is written only when that text is not
    ''' empty or whitespace.
    ''' </summary>
    Friend Sub SaveReadedProfile(data As cosem.Data)

        Dim method As String = MethodBase.GetCurrentMethod.Name & " - "
        mVariableReadProfile.Value = False

        Dim genProfFormat As String
        Dim genProfFilename As String
        Dim genProfDataFilename As String

        Dim options As ProjectOptions = Me.LandadorApplication.Progetto.OpzioniProgetto

        Dim tmp As String = mVariableProfileName.Value.ToString
        Dim pg As ProfGeneric = GetProfileFromName(tmp)
        If pg Is Nothing Then
            Throw New Exception(method & Landador.Risorse.TestiApp.UnknownGenericProfile & tmp)
        End If

        ' Two Itron-only formatting flags are chosen from the logical name: a prefix match for
        ' block profiles and an exact name for the panel summary.
        Dim itronBlockProfile As Boolean = If(IsItron AndAlso pg.LogicalName.ValueString.StartsWith("0000630"), True, False)
        Dim itronPanelSummary As Boolean = If(IsItron AndAlso pg.LogicalName.ValueString = "0001620100FF", True, False)
        Dim dati As String = saveReadedProfileInternal(data, pg, options.GenericProfileSeparator, options.CsvDateTimeFormat, itronBlockProfile, itronPanelSummary)

        If dati.IsNotEmptyOrWhiteSpace Then
            ' Slashes and colons cannot appear in Windows file names, so they are swapped. A
            ' format "dd/MM/yyyy HH:mm:ss" becomes "dd-MM-yyyy HH.mm.ss", giving "<folder>\<Name>
            ' <logical name> <timestamp>.csv". A device without IEC formats (set only by
            ' frmOpzioniIEC) takes the application's format.
            genProfFilename = If(mDateTimeFormat, Me.LandadorApplication.DateTimeFormat.DateTime).Replace("/", "-").Replace(":", ".")
            ' Now is formatted with the sanitised pattern, so the file name carries the time of
            ' saving, not the time range that was read.
            genProfDataFilename = pg.LogicalName.ToString & " " & Now.ToString(genProfFilename) & ".csv"
            genProfFormat = options.GenericProfileFolder & "\" & Name & " " & genProfDataFilename

            Landador.Utils.FileUtils.WriteToFile(dati, genProfFormat, True)

            ' Logs the profile name as written in the variable, together with the full path of the
            ' file.
            Logger.WriteInfo(testoLog(Landador.Risorse.TestiApp.DatiProfiloSalvati.FormatWith(tmp, genProfFormat)), True)
        End If

        options = Nothing
    End Sub

#End Region

End Class
End Namespace
