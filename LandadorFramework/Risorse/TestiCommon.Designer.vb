Namespace Risorse

    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class TestiCommon
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiCommon", GetType(TestiCommon).Assembly)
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
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Client connesso (sessione {0}).
        '''</summary>
        Public Shared ReadOnly Property ConnectEnd() As String
            Get
                Return ResourceManager.GetString("ConnectEnd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione di un client in corso.
        '''</summary>
        Public Shared ReadOnly Property ConnectInit() As String
            Get
                Return ResourceManager.GetString("ConnectInit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione {0} - Dispositivo {1}: {2}.
        '''</summary>
        Public Shared ReadOnly Property ConnessioneDispositivo() As String
            Get
                Return ResourceManager.GetString("ConnessioneDispositivo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione {0}: {1}.
        '''</summary>
        Public Shared ReadOnly Property ConnessioneLog() As String
            Get
                Return ResourceManager.GetString("ConnessioneLog", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione a {0} in corso.
        '''</summary>
        Public Shared ReadOnly Property Connetti() As String
            Get
                Return ResourceManager.GetString("Connetti", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lunghezza del messaggio non valida: {0}.
        '''</summary>
        Public Shared ReadOnly Property ControlloLunghezza() As String
            Get
                Return ResourceManager.GetString("ControlloLunghezza", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Client disconnesso (sessione {0}).
        '''</summary>
        Public Shared ReadOnly Property Disconnect() As String
            Get
                Return ResourceManager.GetString("Disconnect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dispositivo.
        '''</summary>
        Public Shared ReadOnly Property Dispositivo() As String
            Get
                Return ResourceManager.GetString("Dispositivo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nella lettura del file.
        '''</summary>
        Public Shared ReadOnly Property ErrorReadFile() As String
            Get
                Return ResourceManager.GetString("ErrorReadFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nella scrittura del file.
        '''</summary>
        Public Shared ReadOnly Property ErrorWriteFile() As String
            Get
                Return ResourceManager.GetString("ErrorWriteFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Host remoto.
        '''</summary>
        Public Shared ReadOnly Property HostRemoto() As String
            Get
                Return ResourceManager.GetString("HostRemoto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione {0}: nessun dispositivo configurato.
        '''</summary>
        Public Shared ReadOnly Property InitPolling() As String
            Get
                Return ResourceManager.GetString("InitPolling", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dispositivo {0}: nessuna variabile configurata.
        '''</summary>
        Public Shared ReadOnly Property InitPolling2() As String
            Get
                Return ResourceManager.GetString("InitPolling2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ultima lettura.
        '''</summary>
        Public Shared ReadOnly Property LastReadTime() As String
            Get
                Return ResourceManager.GetString("LastReadTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Selezionare una connessione.
        '''</summary>
        Public Shared ReadOnly Property mnuAddDispositivo_Click() As String
            Get
                Return ResourceManager.GetString("mnuAddDispositivo_Click", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a La connessione non ha dispositivi.
        '''</summary>
        Public Shared ReadOnly Property mnuAddVariabile_Click() As String
            Get
                Return ResourceManager.GetString("mnuAddVariabile_Click", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a La connessione ha più dispositivi: selezionare un dispositivo.
        '''</summary>
        Public Shared ReadOnly Property mnuAddVariabile_Click2() As String
            Get
                Return ResourceManager.GetString("mnuAddVariabile_Click2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nessuna.
        '''</summary>
        Public Shared ReadOnly Property Nessuna() As String
            Get
                Return ResourceManager.GetString("Nessuna", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nuovo valore.
        '''</summary>
        Public Shared ReadOnly Property NuovoValore() As String
            Get
                Return ResourceManager.GetString("NuovoValore", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dispositivo non in linea.
        '''</summary>
        Public Shared ReadOnly Property Offline() As String
            Get
                Return ResourceManager.GetString("Offline", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Porta COM.
        '''</summary>
        Public Shared ReadOnly Property PortaCOM() As String
            Get
                Return ResourceManager.GetString("PortaCOM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Porta remota.
        '''</summary>
        Public Shared ReadOnly Property PortaRemota() As String
            Get
                Return ResourceManager.GetString("PortaRemota", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Progetto caricato: {0}.
        '''</summary>
        Public Shared ReadOnly Property ProjectLoad() As String
            Get
                Return ResourceManager.GetString("ProjectLoad", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scalato.
        '''</summary>
        Public Shared ReadOnly Property Scaled() As String
            Get
                Return ResourceManager.GetString("Scaled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scrittura variabile {0} = {1}.
        '''</summary>
        Public Shared ReadOnly Property ScritturaVariabile() As String
            Get
                Return ResourceManager.GetString("ScritturaVariabile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Senza nome.
        '''</summary>
        Public Shared ReadOnly Property SenzaNome() As String
            Get
                Return ResourceManager.GetString("SenzaNome", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Servizio {0} avviato.
        '''</summary>
        Public Shared ReadOnly Property ServiceStarted() As String
            Get
                Return ResourceManager.GetString("ServiceStarted", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Servizio {0} arrestato.
        '''</summary>
        Public Shared ReadOnly Property ServiceStopped() As String
            Get
                Return ResourceManager.GetString("ServiceStopped", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Servizio {0} arrestato per lo spegnimento del sistema.
        '''</summary>
        Public Shared ReadOnly Property ServiceStopped2() As String
            Get
                Return ResourceManager.GetString("ServiceStopped2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Impostazioni applicazione modificate (sessione {0}).
        '''</summary>
        Public Shared ReadOnly Property SetAppSettings() As String
            Get
                Return ResourceManager.GetString("SetAppSettings", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Impostazioni servizio modificate (sessione {0}).
        '''</summary>
        Public Shared ReadOnly Property SetSettings() As String
            Get
                Return ResourceManager.GetString("SetSettings", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Sottoscritto.
        '''</summary>
        Public Shared ReadOnly Property Sottoscritto() As String
            Get
                Return ResourceManager.GetString("Sottoscritto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Applicazione avviata (sessione {0}).
        '''</summary>
        Public Shared ReadOnly Property StartApplication() As String
            Get
                Return ResourceManager.GetString("StartApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Stato.
        '''</summary>
        Public Shared ReadOnly Property Status() As String
            Get
                Return ResourceManager.GetString("Status", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Applicazione arrestata (sessione {0}).
        '''</summary>
        Public Shared ReadOnly Property StopApplication() As String
            Get
                Return ResourceManager.GetString("StopApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Arresto comunicazione.
        '''</summary>
        Public Shared ReadOnly Property StopComunicazione() As String
            Get
                Return ResourceManager.GetString("StopComunicazione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nessuna connessione configurata.
        '''</summary>
        Public Shared ReadOnly Property strConnessione1() As String
            Get
                Return ResourceManager.GetString("strConnessione1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a File aperto: {0}.
        '''</summary>
        Public Shared ReadOnly Property strFileAperto() As String
            Get
                Return ResourceManager.GetString("strFileAperto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Il progetto è stato modificato. Salvare le modifiche?.
        '''</summary>
        Public Shared ReadOnly Property strModifiche() As String
            Get
                Return ResourceManager.GetString("strModifiche", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Progetto modificato.
        '''</summary>
        Public Shared ReadOnly Property strModifiche2() As String
            Get
                Return ResourceManager.GetString("strModifiche2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ci sono client OPC connessi. Uscire comunque?.
        '''</summary>
        Public Shared ReadOnly Property strOPC1() As String
            Get
                Return ResourceManager.GetString("strOPC1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Avvio comunicazione - versione .
        '''</summary>
        Public Shared ReadOnly Property strOPCServer2() As String
            Get
                Return ResourceManager.GetString("strOPCServer2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Chiusura.
        '''</summary>
        Public Shared ReadOnly Property strOPCServer3() As String
            Get
                Return ResourceManager.GetString("strOPCServer3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Comunicazione arrestata.
        '''</summary>
        Public Shared ReadOnly Property strOPCServer4() As String
            Get
                Return ResourceManager.GetString("strOPCServer4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tipo connessione.
        '''</summary>
        Public Shared ReadOnly Property TipoConnessione() As String
            Get
                Return ResourceManager.GetString("TipoConnessione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Valori ammessi: .
        '''</summary>
        Public Shared ReadOnly Property ValoriAmmessi() As String
            Get
                Return ResourceManager.GetString("ValoriAmmessi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a La variabile {0} esiste già.
        '''</summary>
        Public Shared ReadOnly Property VariabileEsistente() As String
            Get
                Return ResourceManager.GetString("VariabileEsistente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a La variabile {0} esiste già con un tipo non compatibile.
        '''</summary>
        Public Shared ReadOnly Property VariabileNonCompatibile() As String
            Get
                Return ResourceManager.GetString("VariabileNonCompatibile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Attesa chiusura applicazione ({0}).
        '''</summary>
        Public Shared ReadOnly Property WaitingAppClosed2() As String
            Get
                Return ResourceManager.GetString("WaitingAppClosed2", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
