Namespace Risorse

    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class TestiDatabase
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiDatabase", GetType(TestiDatabase).Assembly)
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
        '''  Cerca una stringa localizzata simile a Riga aggiunta.
        '''</summary>
        Public Shared ReadOnly Property AggiuntaRiga() As String
            Get
                Return ResourceManager.GetString("AggiuntaRiga", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Database {0} - Tabella {1}: {2}.
        '''</summary>
        Public Shared ReadOnly Property ConnessioneDispositivo() As String
            Get
                Return ResourceManager.GetString("ConnessioneDispositivo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Database {0}: {1}.
        '''</summary>
        Public Shared ReadOnly Property ConnessioneLog() As String
            Get
                Return ResourceManager.GetString("ConnessioneLog", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tabella {0} creata.
        '''</summary>
        Public Shared ReadOnly Property CreataTabella() As String
            Get
                Return ResourceManager.GetString("CreataTabella", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Campione inserito ({0}).
        '''</summary>
        Public Shared ReadOnly Property InseritoCampione() As String
            Get
                Return ResourceManager.GetString("InseritoCampione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scrittura campo {0} = {1}.
        '''</summary>
        Public Shared ReadOnly Property ScritturaCampo() As String
            Get
                Return ResourceManager.GetString("ScritturaCampo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Stato connessione: {0}.
        '''</summary>
        Public Shared ReadOnly Property StatoConnessione() As String
            Get
                Return ResourceManager.GetString("StatoConnessione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Al cambiamento.
        '''</summary>
        Public Shared ReadOnly Property TriggerModeChange() As String
            Get
                Return ResourceManager.GetString("TriggerModeChange", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Fronte di discesa.
        '''</summary>
        Public Shared ReadOnly Property TriggerModeFD() As String
            Get
                Return ResourceManager.GetString("TriggerModeFD", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Fronte di salita.
        '''</summary>
        Public Shared ReadOnly Property TriggerModeFS() As String
            Get
                Return ResourceManager.GetString("TriggerModeFS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a (nessuno).
        '''</summary>
        Public Shared ReadOnly Property NessunTrigger() As String
            Get
                Return ResourceManager.GetString("NessunTrigger", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Variabile mappata.
        '''</summary>
        Public Shared ReadOnly Property VariabileMappata() As String
            Get
                Return ResourceManager.GetString("VariabileMappata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Database.
        '''</summary>
        Public Shared ReadOnly Property TitoloDatabase() As String
            Get
                Return ResourceManager.GetString("TitoloDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nuova connessione.
        '''</summary>
        Public Shared ReadOnly Property NuovaConnessione() As String
            Get
                Return ResourceManager.GetString("NuovaConnessione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nuova tabella.
        '''</summary>
        Public Shared ReadOnly Property NuovaTabella() As String
            Get
                Return ResourceManager.GetString("NuovaTabella", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Proprietà tabella.
        '''</summary>
        Public Shared ReadOnly Property ProprietaTabella() As String
            Get
                Return ResourceManager.GetString("ProprietaTabella", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Elimina.
        '''</summary>
        Public Shared ReadOnly Property Elimina() As String
            Get
                Return ResourceManager.GetString("Elimina", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Chiudi.
        '''</summary>
        Public Shared ReadOnly Property Chiudi() As String
            Get
                Return ResourceManager.GetString("Chiudi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione.
        '''</summary>
        Public Shared ReadOnly Property Connessione() As String
            Get
                Return ResourceManager.GetString("Connessione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Abilitata.
        '''</summary>
        Public Shared ReadOnly Property Abilitata() As String
            Get
                Return ResourceManager.GetString("Abilitata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Applica.
        '''</summary>
        Public Shared ReadOnly Property Applica() As String
            Get
                Return ResourceManager.GetString("Applica", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tipo di database.
        '''</summary>
        Public Shared ReadOnly Property TipoDatabase() As String
            Get
                Return ResourceManager.GetString("TipoDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Stringa di connessione.
        '''</summary>
        Public Shared ReadOnly Property StringaConnessione() As String
            Get
                Return ResourceManager.GetString("StringaConnessione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nuovo tentativo dopo (s).
        '''</summary>
        Public Shared ReadOnly Property WatchTime() As String
            Get
                Return ResourceManager.GetString("WatchTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Colonne.
        '''</summary>
        Public Shared ReadOnly Property Colonne() As String
            Get
                Return ResourceManager.GetString("Colonne", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lunghezza.
        '''</summary>
        Public Shared ReadOnly Property Lunghezza() As String
            Get
                Return ResourceManager.GetString("Lunghezza", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Aggiungi.
        '''</summary>
        Public Shared ReadOnly Property Aggiungi() As String
            Get
                Return ResourceManager.GetString("Aggiungi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Modifica.
        '''</summary>
        Public Shared ReadOnly Property Modifica() As String
            Get
                Return ResourceManager.GetString("Modifica", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nome già presente.
        '''</summary>
        Public Shared ReadOnly Property NomeEsistente() As String
            Get
                Return ResourceManager.GetString("NomeEsistente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Eliminare {0}?.
        '''</summary>
        Public Shared ReadOnly Property ConfermaElimina() As String
            Get
                Return ResourceManager.GetString("ConfermaElimina", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
