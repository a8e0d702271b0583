' Maps dropped variables onto a Modbus slave memory area. The left control lists slaves and
' registers, and the right control lists the project's connections. A drop lands at the row
' selected in the slave control. The space the new variables need is cleared first. Then a Modbus
' variable is created for each item and recorded as a mapping in the project. Window bounds,
' splitter positions and right-grid column widths are saved and restored through Setting.
Imports System.Windows.Forms
Imports Landador.Driver
Imports Landador.Utility
Imports C1.Win.FlexGrid
Imports Landador.Modbus
Imports Landador.Mapping
Imports Landador.Controlli.Drawing
Imports System


Namespace Finestre
Friend Class frmModbusMapping
    Inherits Form

    Dim mInitOK As Boolean

    Dim mProject As Driver.Project
    Dim mLandadorApplication As LandadorApplication

    Dim mModificato As Boolean
    Dim mIsOK As Boolean

    Private mEP As New ErrorProvider

    ''' <summary>
    ''' The project is read from the application once, here, and form_Load uses it, so it must be
    ''' set before the form is shown.
    ''' </summary>
    Public Sub New(ma As LandadorApplication)
        MyBase.New()

        Me.InitializeComponent()

        mLandadorApplication = ma
        mProject = ma.Progetto

        mInitOK = True
    End Sub


    Public Property Setting As MappingSetting
        Get
            Dim h As New MappingSetting With {
                .Left = Me.Left,
                .Top = Me.Top,
                .Width = Me.Width,
                .Height = Me.Height,
                .State = Me.WindowState,
                .SplitPosition = VSplitter.SplitPosition,
                .LeftSplitPosition = ctlModbusSlave.SplitPosizion,
                .RightSplitPosition = ctlDlms.SplitPosizion
            }
            ' The list is cleared before copying, so only the right grid's current column widths
            ' are stored.
            h.RightGrdColumnsWidth.Clear()
            h.RightGrdColumnsWidth.AddRange(ctlDlms.GrdColumnsWidth)
            Return h
        End Get

        Set(s As MappingSetting)
            ' A null setting keeps the current layout. A minimized state is restored as normal,
            ' and split positions of zero or less keep the controls' own values.
            If s IsNot Nothing Then
                With s
                    SetBounds(.Left, .Top, .Width, .Height)
                    If .State = FormWindowState.Minimized Then .State = FormWindowState.Normal
                    Me.WindowState = .State
                    VSplitter.SplitPosition = .SplitPosition
                    If .LeftSplitPosition > 0 Then ctlModbusSlave.SplitPosizion = .LeftSplitPosition
                    If .RightSplitPosition > 0 Then ctlDlms.SplitPosizion = .RightSplitPosition
                    ctlDlms.GrdColumnsWidth = .RightGrdColumnsWidth
                End With
            End If
        End Set
    End Property


    Private Sub rendering()
        ' With the default system color the form keeps its standard look; otherwise the owner's
        ' color is applied and the splitter gets a darker shade of it.
        If Owner.BackColor = SystemColors.Control Then Exit Sub

        Dim baseColor As Color = Owner.BackColor
        Dim c1 As Color = Colors.DarkColor(baseColor, 15)
        Dim c2 As Color = Colors.DarkColor(baseColor, 30)

        VSplitter.BackColor = c2
        Me.BackColor = baseColor
    End Sub

    Private Sub form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = AssemblyVersion.Icon
        rendering()

        ctlModbusSlave.UpdateTV(mProject.Slaves, mProject.DictionaryVars, mProject.Mappings)
        ctlDlms.UpdateTV(mProject.Connessioni)
    End Sub

    Private Sub frm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub


    Private Sub ModbusSlave_DragDrop(sender As Object, e As DragEventArgs) Handles ctlModbusSlave.DragDrop
        ' Only a List(Of IVariable) payload is accepted; any other drag is ignored.
        Dim data As Object = e.Data.GetData(GetType(List(Of IVariable)))
        If data Is Nothing Then Exit Sub

        dragDropVar(CType(data, List(Of IVariable)))
    End Sub

    Private Sub ModbusSlave_Changed(sender As Object, e As EventArgs) Handles ctlModbusSlave.TextChanged
        mLandadorApplication.Modificato = True
    End Sub

    Private Sub dragDropVar(variabili As List(Of IVariable))
        Dim hMapping As Mapping.Mapping
        Dim dest As Modbus.Variable

        Dim address As UShort
        Dim bit As Integer
        ' Gives the first register address and bit of the selected row, or stops the drop when
        ' there is none.
        If Not ctlModbusSlave.GetStartingRow(address, bit) Then Exit Sub

        ' This first pass counts the registers the drop will occupy so they can be cleared.
        ' Example: start at bit 14, then three booleans and a two-register value. The bits go to
        ' 15, wrap to 0 with one register counted, then reach 1. The value adds 2, plus 1 for the
        ' partly used register, for a total of 4.
        Dim totElementsInByte As Integer = 0
        Dim numBit As Integer = bit
        Dim allBoolean As Boolean = True
        Dim var As IVariable
        For Each var In variabili
            If ctlModbusSlave.MemoryArea.IsRegisterArea AndAlso var.Datatype = ProtocolDataType.TypeBoolean Then
                'Elenco di bit
                numBit += 1
                If numBit = 16 Then
                    numBit = 0
                    totElementsInByte += 1
                End If
            Else
                allBoolean = False
                totElementsInByte += var.Length
                If numBit > 0 Then totElementsInByte += 1
                numBit = 0
            End If
        Next

        ' Clears the counted space, telling the control whether every dropped item was a bit.
        ctlModbusSlave.EliminaVariabili(allBoolean, address, totElementsInByte)

        Dim multiBit As Boolean = False

        For Each var In variabili
            ' A non-boolean that follows bits in a partly filled register starts at the next
            ' register, bit 0. Example: from address 100 bit 14, booleans A, B and C, then an
            ' integer. A gets 100.14. B gets 100.15, and the address wraps to 101. C gets 101.0,
            ' so the integer goes to 102.
            If multiBit AndAlso var.Datatype <> ProtocolDataType.TypeBoolean Then
                bit = 0
                address += 1US
                multiBit = False
            End If

            dest = New Modbus.Variable() 'Destinazione

            With dest
                .Name = mapUtilsModbusSlave.GetVarName(ctlModbusSlave.MemoryArea)
                .AddressBase1 = address
                .DataType = mapUtilsModbusSlave.ConvertDataType(var.Datatype)
                .Length = var.Length

                ' In a register area, bits pack 16 per register, and multiBit records that the
                ' current register still has free bits.
                If ctlModbusSlave.MemoryArea.IsRegisterArea AndAlso var.Datatype = ProtocolDataType.TypeBoolean Then
                    'Elenco di bit
                    .Bit = bit
                    bit += 1
                    If bit = 16 Then
                        bit = 0
                        address += 1US
                        multiBit = False
                    Else
                        multiBit = True
                    End If
                Else
                    ' Bit -1 marks a value that is not a single bit, and the address advances by
                    ' its element count.
                    .Bit = -1
                    bit = 0
                    address += CUShort(dest.NumElements)
                End If

            End With

            ctlModbusSlave.MemoryArea.Variables.Add(dest)

            ' Each destination is paired with its source variable. The pair is added to the
            ' project's mapping list and indexed by the destination in DictionaryVars.
            hMapping = New Mapping.Mapping(New DlmsMap(var), New ModbusSlaveMap(dest))
            mProject.Mappings.Add(hMapping)

            mProject.DictionaryVars.Add(dest, hMapping)

        Next

        ctlModbusSlave.UpdateGrid()
        mLandadorApplication.Modificato = True
    End Sub


    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' The help topic is taken from the form's Tag.
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnModbusSlave_Click(sender As Object, e As EventArgs) Handles btnModbusSlave.Click
        ' Closes the form, the same as btnClose.
        Me.Close()
    End Sub

End Class
End Namespace
