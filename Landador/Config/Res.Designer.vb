Namespace Config

    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Res
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.Config.Res", GetType(Res).Assembly)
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
        '''  The text of Constant.xml: the ConstDS tables (XML).
        '''</summary>
        Friend Shared ReadOnly Property Constant() As String
            Get
                Return ResourceManager.GetString("Constant", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  The text of ConstantLoc.xml: the ConstLocDS tables (XML).
        '''</summary>
        Friend Shared ReadOnly Property ConstantLoc() As String
            Get
                Return ResourceManager.GetString("ConstantLoc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  The text of MetersConfig.xml: a serialized MetersConfig, one entry per MeterType value in enum order.
        '''</summary>
        Friend Shared ReadOnly Property MetersConfig() As String
            Get
                Return ResourceManager.GetString("MetersConfig", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  The text of ObisTables.xml: the ObisDataSet tables (XML).
        '''</summary>
        Friend Shared ReadOnly Property ObisTables() As String
            Get
                Return ResourceManager.GetString("ObisTables", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
