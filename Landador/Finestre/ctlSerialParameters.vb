' Edits serial settings through four combo boxes inside a group box. The constructor fills baud
' rate and parity from the application configuration, and data bits and stop bits with fixed
' values. Assigning SerialParameters copies the object's values into the combos, and
' ControlToClass copies the selections back into a given object. Any selection change is reported
' as TextChanged, and ModeA locks the baud rate.
Imports Landador.Driver
Imports Landador.DriverIO
Imports SerialParameters = Landador.Driver.SerialParameters
Imports Landador.Risorse
Imports Landador.Utils

Namespace Finestre
Public Class ctlSerialParameters

    Dim mSerialParameters As SerialParameters

#Region "Designer support"

    ''' <summary>
    ''' Configurazione seriale da usare
    ''' </summary>
    ''' <value>Oggeto SerialParameters</value>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property SerialParameters() As SerialParameters
        Get
            Return mSerialParameters
        End Get
        Set(ByVal Value As SerialParameters)
            ' The object is only read here. Edits in the combos reach it only when ControlToClass
            ' is called.
            mSerialParameters = Value
            If Not mSerialParameters Is Nothing Then
                With mSerialParameters
                    Me.cmbBaudrate.SelectedItem = .BaudRate.ToString
                    Me.cmbDataBits.SelectedItem = .DataBits.ToString
                    If .StopBits = StopBitEnum.One Then
                        Me.cmbStopBits.SelectedItem = "1"
                    Else
                        Me.cmbStopBits.SelectedItem = "2"
                    End If
                    ' Parity goes by position: the combo's item order must match the numeric
                    ' ParityEnum values, because ControlToClass casts the index back the same way.
                    Me.cmbParità.SelectedIndex = .Parity
                End With
            End If
        End Set
    End Property
    ''' <summary>
    ''' Testo del controllo (per Groupbox)
    ''' </summary>
    ''' <value>Testo in visualizzazione</value>
    ''' <returns>Testo in visualizzazione</returns>
    <System.ComponentModel.Localizable(True), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Overrides Property Text() As String
        Get
            ' Text is kept in the group box caption, so the designer-set, localizable text appears
            ' as its title.
            Return Me.gbSerialParameters.Text
        End Get
        Set(ByVal Value As String)
            Me.gbSerialParameters.Text = Value
        End Set
    End Property
#End Region

#Region "Costructor"
    Sub New()
        ' Load serial baudrate from configuration
        MyBase.New()
        Me.InitializeComponent()
        Dim Config As Risorse.Configuration = modMain.LandadorApplication.Config
        ' The SerialParameters setter can only select items already loaded here.
        ControlUtils.LoadComboBox(Me.cmbBaudrate, Config.Baudrate)
        ControlUtils.LoadComboBox(Me.cmbParità, Config.Parity)
        Config = Nothing
        Me.cmbDataBits.Items.Add("7")
        Me.cmbDataBits.Items.Add("8")

        Me.cmbStopBits.Items.Add("1")
        Me.cmbStopBits.Items.Add("2")
    End Sub
#End Region

    ''' <summary>
    ''' Esegue la sincronizzazione tra Controllo e Configurazione Seriale
    ''' </summary>
    ''' <param name = "sp">Configurazione Seriale</param>
    Public Sub ControlToClass(ByVal sp As SerialParameters)
        Dim sb As StopBitEnum
        ' Anything other than "1", including no selection, becomes two stop bits.
        If CType(Me.cmbStopBits.SelectedItem, String) = "1" Then
            sb = StopBitEnum.One
        Else
            sb = StopBitEnum.Two
        End If
        sp.BaudRate = CType(Me.cmbBaudrate.SelectedItem, Integer)
        sp.DataBits = CType(Me.cmbDataBits.SelectedItem, Integer)
        sp.StopBits = sb
        sp.Parity = CType(Me.cmbParità.SelectedIndex, ParityEnum)
    End Sub

    ''' <summary>
    ''' Rende la proprietà "Text" uguale alle altre (EVENTO COMPLETATO)
    ''' </summary>
    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBaudrate.SelectedIndexChanged, cmbParità.SelectedIndexChanged, cmbDataBits.SelectedIndexChanged, cmbStopBits.SelectedIndexChanged
        ' Raising TextChanged for each combo lets one handler on the control notice any parameter
        ' change.
        Me.OnTextChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Indica l'abilitazione della modalità A mediante la modifica di Enable di Baudrate
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Property ModeA() As Boolean
        Get
            ' ModeA has no field of its own. It is read back from whether the baud rate combo is
            ' enabled.
            Return Not Me.cmbBaudrate.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.cmbBaudrate.Enabled = Not (Value)
            If Value = True Then
                ' Switching on forces the first baud rate item, and an empty list would throw
                ' here. Switching off re-enables the combo without changing the selection.
                Me.cmbBaudrate.SelectedIndex = 0
            End If
        End Set
    End Property

End Class
End Namespace
