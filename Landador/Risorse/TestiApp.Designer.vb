Namespace Risorse
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class TestiApp
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiApp", GetType(TestiApp).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Aggiunte Variabili al Profilo.
        '''</summary>
        Friend Shared ReadOnly Property AggiunteVariabiliProfilo() As String
            Get
                Return ResourceManager.GetString("AggiunteVariabiliProfilo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tutti.
        '''</summary>
        Friend Shared ReadOnly Property AllDays() As String
            Get
                Return ResourceManager.GetString("AllDays", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a In attesa di riga P01...
        '''</summary>
        Friend Shared ReadOnly Property AttesaRigaP01() As String
            Get
                Return ResourceManager.GetString("AttesaRigaP01", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Bad Command.
        '''</summary>
        Friend Shared ReadOnly Property BadCommand() As String
            Get
                Return ResourceManager.GetString("BadCommand", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Formato data non valido.
        '''</summary>
        Friend Shared ReadOnly Property BadDateFormat() As String
            Get
                Return ResourceManager.GetString("BadDateFormat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Formato data non valido.
        '''</summary>
        Friend Shared ReadOnly Property BadElementDataType() As String
            Get
                Return ResourceManager.GetString("BadElementDataType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Bad Message.
        '''</summary>
        Friend Shared ReadOnly Property BadMessage() As String
            Get
                Return ResourceManager.GetString("BadMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [BadNumberOfBytes].
        '''</summary>
        Friend Shared ReadOnly Property BadNumberOfBytes() As String
            Get
                Return ResourceManager.GetString("BadNumberOfBytes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Bad Object List.
        '''</summary>
        Friend Shared ReadOnly Property BadObjectList() As String
            Get
                Return ResourceManager.GetString("BadObjectList", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Bad PDU in user-information.
        '''</summary>
        Friend Shared ReadOnly Property BadPduInUserInformation() As String
            Get
                Return ResourceManager.GetString("BadPduInUserInformation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Bad Readout.
        '''</summary>
        Friend Shared ReadOnly Property BadReadout() As String
            Get
                Return ResourceManager.GetString("BadReadout", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Bad Received Message.
        '''</summary>
        Friend Shared ReadOnly Property BadReceivedMessage() As String
            Get
                Return ResourceManager.GetString("BadReceivedMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Bad Service point Assignment.
        '''</summary>
        Friend Shared ReadOnly Property BadSapAssignment() As String
            Get
                Return ResourceManager.GetString("BadSapAssignment", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Formato orario non valido.
        '''</summary>
        Friend Shared ReadOnly Property BadTimeFormat() As String
            Get
                Return ResourceManager.GetString("BadTimeFormat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [Baudrate Error].
        '''</summary>
        Friend Shared ReadOnly Property BaudrateError() As String
            Get
                Return ResourceManager.GetString("BaudrateError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Block #.
        '''</summary>
        Friend Shared ReadOnly Property BlockNumber() As String
            Get
                Return ResourceManager.GetString("BlockNumber", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Caratteri non riconosciuti - riga descartata: &lt;{0}&gt;.
        '''</summary>
        Friend Shared ReadOnly Property CaratteriNonRiconosciuti() As String
            Get
                Return ResourceManager.GetString("CaratteriNonRiconosciuti", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connesso.
        '''</summary>
        Friend Shared ReadOnly Property connected() As String
            Get
                Return ResourceManager.GetString("connected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [DatabaseNotFound].
        '''</summary>
        Friend Shared ReadOnly Property DatabaseNotFound() As String
            Get
                Return ResourceManager.GetString("DatabaseNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Data od ora non riconosciuta - riga descartata: &lt;{0}&gt;.
        '''</summary>
        Friend Shared ReadOnly Property DataOraNonRiconosciuta() As String
            Get
                Return ResourceManager.GetString("DataOraNonRiconosciuta", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dati profilo salvati.
        '''</summary>
        Friend Shared ReadOnly Property DatiProfiloSalvati() As String
            Get
                Return ResourceManager.GetString("DatiProfiloSalvati", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dati salvati nel database.
        '''</summary>
        Friend Shared ReadOnly Property DatiProfiloSalvatiDB() As String
            Get
                Return ResourceManager.GetString("DatiProfiloSalvatiDB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dati storici salvati.
        '''</summary>
        Friend Shared ReadOnly Property DatiStoriciSalvati() As String
            Get
                Return ResourceManager.GetString("DatiStoriciSalvati", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dati salvati nel database.
        '''</summary>
        Friend Shared ReadOnly Property DatiStoriciSalvatiDB() As String
            Get
                Return ResourceManager.GetString("DatiStoriciSalvatiDB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Di.
        '''</summary>
        Friend Shared ReadOnly Property Di() As String
            Get
                Return ResourceManager.GetString("Di", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Disconnesso.
        '''</summary>
        Friend Shared ReadOnly Property disconnected() As String
            Get
                Return ResourceManager.GetString("disconnected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Domenica.
        '''</summary>
        Friend Shared ReadOnly Property Domenica() As String
            Get
                Return ResourceManager.GetString("Domenica", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Elemento.
        '''</summary>
        Friend Shared ReadOnly Property Element() As String
            Get
                Return ResourceManager.GetString("Element", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Elementi.
        '''</summary>
        Friend Shared ReadOnly Property Elements() As String
            Get
                Return ResourceManager.GetString("Elements", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Eliminare lo schedule
        '''dal meter?.
        '''</summary>
        Friend Shared ReadOnly Property EliminareSchedule() As String
            Get
                Return ResourceManager.GetString("EliminareSchedule", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Too Long Field.
        '''</summary>
        Friend Shared ReadOnly Property ErrorDimensioneCampo() As String
            Get
                Return ResourceManager.GetString("ErrorDimensioneCampo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore lettura lista oggetti.
        '''</summary>
        Friend Shared ReadOnly Property ErroreLetturaListaOggetti() As String
            Get
                Return ResourceManager.GetString("ErroreLetturaListaOggetti", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Fase.
        '''</summary>
        Friend Shared ReadOnly Property Fase() As String
            Get
                Return ResourceManager.GetString("Fase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Missing Fields.
        '''</summary>
        Friend Shared ReadOnly Property FieldMissing() As String
            Get
                Return ResourceManager.GetString("FieldMissing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Giorno/i del mese.
        '''</summary>
        Friend Shared ReadOnly Property GiorniMese() As String
            Get
                Return ResourceManager.GetString("GiorniMese", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Giorno/i della settimana.
        '''</summary>
        Friend Shared ReadOnly Property GiorniSettimana() As String
            Get
                Return ResourceManager.GetString("GiorniSettimana", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Giovedì.
        '''</summary>
        Friend Shared ReadOnly Property Giovedì() As String
            Get
                Return ResourceManager.GetString("Giovedì", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Illegal Values Found.
        '''</summary>
        Friend Shared ReadOnly Property IllegalValueFound() As String
            Get
                Return ResourceManager.GetString("IllegalValueFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Intervallo di misura non riconosciuto (diverso da 15, 30 o 60 minuti):  &lt;{0}&gt;.
        '''</summary>
        Friend Shared ReadOnly Property IntervalloMisuraNonRiconosciuto() As String
            Get
                Return ResourceManager.GetString("IntervalloMisuraNonRiconosciuto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [Invoke ID and Priority].
        '''</summary>
        Friend Shared ReadOnly Property InvokeIdAndPriority() As String
            Get
                Return ResourceManager.GetString("InvokeIdAndPriority", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lettura objectlist.
        '''</summary>
        Friend Shared ReadOnly Property LetturaObjectList() As String
            Get
                Return ResourceManager.GetString("LetturaObjectList", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lettura profilo da: {0}.
        '''</summary>
        Friend Shared ReadOnly Property LetturaProfiloDa() As String
            Get
                Return ResourceManager.GetString("LetturaProfiloDa", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a {0} Lettura profilo: {1} - {2} (passo {3}).
        '''</summary>
        Friend Shared ReadOnly Property LetturaProfiloDate() As String
            Get
                Return ResourceManager.GetString("LetturaProfiloDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a {0} Lettura profilo entry: (indirizzi {1}..{2}) - totale {3}.
        '''</summary>
        Friend Shared ReadOnly Property LetturaProfiloEntry() As String
            Get
                Return ResourceManager.GetString("LetturaProfiloEntry", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a {0} Lettura profilo... (indirizzo {1}).
        '''</summary>
        Friend Shared ReadOnly Property LetturaProfiloWait() As String
            Get
                Return ResourceManager.GetString("LetturaProfiloWait", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lettura dati istantanei.
        '''</summary>
        Friend Shared ReadOnly Property LetturaValoriElementi() As String
            Get
                Return ResourceManager.GetString("LetturaValoriElementi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [LRC Error].
        '''</summary>
        Friend Shared ReadOnly Property LRC_Error() As String
            Get
                Return ResourceManager.GetString("LRC_Error", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lunedì.
        '''</summary>
        Friend Shared ReadOnly Property Lunedì() As String
            Get
                Return ResourceManager.GetString("Lunedì", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Martedì.
        '''</summary>
        Friend Shared ReadOnly Property Martedì() As String
            Get
                Return ResourceManager.GetString("Martedì", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Mercoledì.
        '''</summary>
        Friend Shared ReadOnly Property Mercoledì() As String
            Get
                Return ResourceManager.GetString("Mercoledì", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Meter Model Generico (definito dall&apos;utente).
        '''</summary>
        Friend Shared ReadOnly Property MeterTypeGeneric() As String
            Get
                Return ResourceManager.GetString("MeterTypeGeneric", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Messaggio con campi non validi.
        '''</summary>
        Friend Shared ReadOnly Property ModeControlError() As String
            Get
                Return ResourceManager.GetString("ModeControlError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nessuno.
        '''</summary>
        Friend Shared ReadOnly Property Nessuno() As String
            Get
                Return ResourceManager.GetString("Nessuno", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Modulo non abilitato alla telegestione tramite GSM.
        '''</summary>
        Friend Shared ReadOnly Property NoLicenzaGsm() As String
            Get
                Return ResourceManager.GetString("NoLicenzaGsm", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [NoObject].
        '''</summary>
        Friend Shared ReadOnly Property NoObject() As String
            Get
                Return ResourceManager.GetString("NoObject", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Numero di valori di misura diverso dalle precedenti registrazioni.
        '''</summary>
        Friend Shared ReadOnly Property NumeroValoriDiversoDaP1() As String
            Get
                Return ResourceManager.GetString("NumeroValoriDiversoDaP1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Numero di valori di misura non riconosciuto (diverso da 1 o 2):  &lt;{0}&gt;.
        '''</summary>
        Friend Shared ReadOnly Property NumeroValoriMisuraNonRiconosciuto() As String
            Get
                Return ResourceManager.GetString("NumeroValoriMisuraNonRiconosciuto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [ObjectList].
        '''</summary>
        Friend Shared ReadOnly Property ObjectList() As String
            Get
                Return ResourceManager.GetString("ObjectList", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Elementi presenti nell&apos;objectlist.
        '''</summary>
        Friend Shared ReadOnly Property ObjectListElements() As String
            Get
                Return ResourceManager.GetString("ObjectListElements", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ogni X Minuti.
        '''</summary>
        Friend Shared ReadOnly Property OgniXminuti() As String
            Get
                Return ResourceManager.GetString("OgniXminuti", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ore.
        '''</summary>
        Friend Shared ReadOnly Property Ore() As String
            Get
                Return ResourceManager.GetString("Ore", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Physical Layer.
        '''</summary>
        Friend Shared ReadOnly Property PhysicalLayer() As String
            Get
                Return ResourceManager.GetString("PhysicalLayer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore parametri protocollo DLMS.
        '''</summary>
        Friend Shared ReadOnly Property ProtocolControlError() As String
            Get
                Return ResourceManager.GetString("ProtocolControlError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Physical Layer non connesso!.
        '''</summary>
        Friend Shared ReadOnly Property PysicalLayerNotConnected() As String
            Get
                Return ResourceManager.GetString("PysicalLayerNotConnected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a {0} Lettura p.01...
        '''</summary>
        Friend Shared ReadOnly Property ReadFromDevice() As String
            Get
                Return ResourceManager.GetString("ReadFromDevice", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lettura dei dati del profilo fallita.
        '''</summary>
        Friend Shared ReadOnly Property ReadingProfileFailed() As String
            Get
                Return ResourceManager.GetString("ReadingProfileFailed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lettura dei dati del profilo fallita: {0}.
        '''</summary>
        Friend Shared ReadOnly Property ReadingProfileFailed2() As String
            Get
                Return ResourceManager.GetString("ReadingProfileFailed2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [Readout].
        '''</summary>
        Friend Shared ReadOnly Property Readout() As String
            Get
                Return ResourceManager.GetString("Readout", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Result.
        '''</summary>
        Friend Shared ReadOnly Property Result() As String
            Get
                Return ResourceManager.GetString("Result", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ripetizioni.
        '''</summary>
        Friend Shared ReadOnly Property Ripetizioni() As String
            Get
                Return ResourceManager.GetString("Ripetizioni", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Sabato.
        '''</summary>
        Friend Shared ReadOnly Property Sabato() As String
            Get
                Return ResourceManager.GetString("Sabato", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [SapAssignmentList].
        '''</summary>
        Friend Shared ReadOnly Property SapAssignmentList() As String
            Get
                Return ResourceManager.GetString("SapAssignmentList", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Sempre.
        '''</summary>
        Friend Shared ReadOnly Property Sempre() As String
            Get
                Return ResourceManager.GetString("Sempre", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Start At 300.
        '''</summary>
        Friend Shared ReadOnly Property StartAt300() As String
            Get
                Return ResourceManager.GetString("StartAt300", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Status non Riconosciuto.
        '''</summary>
        Friend Shared ReadOnly Property StatusNonRiconosciuto() As String
            Get
                Return ResourceManager.GetString("StatusNonRiconosciuto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Too Few Bytes.
        '''</summary>
        Friend Shared ReadOnly Property TooFewBytes() As String
            Get
                Return ResourceManager.GetString("TooFewBytes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a [UnexpectedTag].
        '''</summary>
        Friend Shared ReadOnly Property UnexpectedTag() As String
            Get
                Return ResourceManager.GetString("UnexpectedTag", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Unknown Generic Profile.
        '''</summary>
        Friend Shared ReadOnly Property UnknownGenericProfile() As String
            Get
                Return ResourceManager.GetString("UnknownGenericProfile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a 12.
        '''</summary>
        Friend Shared ReadOnly Property UnoEDue() As String
            Get
                Return ResourceManager.GetString("UnoEDue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Aggiornamento ora.
        '''</summary>
        Friend Shared ReadOnly Property UpdateClock() As String
            Get
                Return ResourceManager.GetString("UpdateClock", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Valore di misura non riconosciuto:  &lt;{0}&gt; - Barrare le due grandezze trasformate (V1 e V2) nelle Intestazioni della tabella..
        '''</summary>
        Friend Shared ReadOnly Property ValoreMisuraNonRiconosciuto() As String
            Get
                Return ResourceManager.GetString("ValoreMisuraNonRiconosciuto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Venerdì.
        '''</summary>
        Friend Shared ReadOnly Property Venerdì() As String
            Get
                Return ResourceManager.GetString("Venerdì", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore comunicazione TCP/IP.
        '''</summary>
        Friend Shared ReadOnly Property WrapperTcpError() As String
            Get
                Return ResourceManager.GetString("WrapperTcpError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scrivi Variabile.
        '''</summary>
        Friend Shared ReadOnly Property WriteVar() As String
            Get
                Return ResourceManager.GetString("WriteVar", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
