Imports System.ComponentModel
Imports System.Drawing.Text

Namespace Controlli

    ''' <summary>
    ''' The icons of the forms, drawn in code (a coloured square with a letter), in one ImageList
    ''' that the forms hand to their tool strips, tab controls, buttons and trees. The keys are the
    ''' StatoEnum names and the ImageKeyTSI / ImageKey values of the forms' resources.
    ''' </summary>
    Public Class IconImageList
        Inherits Component

        ' Key, letter, colour (RGB).
        Private Shared ReadOnly Icons As Object(,) = {
            {"Disconnesso", "D", &H808080}, {"Connesso", "C", &H9600}, {"Errore", "E", &HC80000},
            {"Indefinito", "?", &HE69600}, {"LastKnowValue", "L", &H3C64C8},
            {"Nuovo", "N", &H2E75B6}, {"Apri", "A", &H2E75B6}, {"Salva", "S", &H2E75B6},
            {"SalvaConNome", "S", &H1F4E79}, {"EsportaValori", "X", &H548235}, {"Esci", "Q", &HA50021},
            {"Taglia", "T", &H7F6000}, {"Copia", "C", &H7F6000}, {"Incolla", "I", &H7F6000},
            {"Elimina", "X", &HC00000}, {"Proprieta", "P", &H595959},
            {"Connessione", "C", &H7030A0}, {"Dispositivo", "D", &H7030A0}, {"Variabile", "V", &H7030A0},
            {"ModbusSlave", "M", &HC55A11}, {"Mapping", "M", &H843C0C},
            {"Database", "B", &HBF8F00}, {"MappingDatabase", "B", &H806000},
            {"Start", ">", &H9600}, {"Stop", "S", &HC00000}, {"Decode", "H", &H404040},
            {"Opzioni", "O", &H595959}, {"OpzioniOPC", "O", &H3A3A3A}, {"ConfigServer", "S", &H3A3A3A},
            {"Italiano", "it", &H9600}, {"Inglese", "en", &H203864}, {"Ridotto", "R", &H595959},
            {"TopMost", "T", &H595959}, {"Guida", "?", &H2F5597}, {"Help", "?", &H2F5597},
            {"Update", "U", &H2F5597}, {"Chiudi", "X", &HA50021}, {"OK", "K", &H9600},
            {"First", "|<", &H404040}, {"Prev", "<", &H404040}, {"Next", ">", &H404040}, {"Last", ">|", &H404040},
            {"Connessioni", "C", &H7030A0}, {"Dispositivi", "D", &H7030A0}, {"Variabili", "V", &H7030A0},
            {"Log", "L", &H404040}, {"Stato", "S", &H548235}, {"Profilo", "P", &H548235},
            {"Scala", "K", &H548235}, {"Impostazioni", "I", &H595959}, {"Sicurezza", "Z", &HBF8F00},
            {"Servizi", "Z", &H2E75B6}}

        Private ReadOnly mImageList As New ImageList()
        Private ReadOnly mKeysTSI As New Dictionary(Of ToolStripItem, String)

        Public Sub New()
            mImageList.ColorDepth = ColorDepth.Depth32Bit
            mImageList.ImageSize = New Size(16, 16)
            For i As Integer = 0 To Icons.GetLength(0) - 1
                mImageList.Images.Add(CStr(Icons(i, 0)), drawIcon(CStr(Icons(i, 1)), Color.FromArgb(&HFF000000 Or CInt(Icons(i, 2)))))
            Next
        End Sub

        Private Shared Function drawIcon(ByVal letter As String, ByVal c As Color) As Bitmap
            Dim bmp As New Bitmap(16, 16, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmp),
                  b As New SolidBrush(c),
                  p As New Pen(Drawing.Colors.DarkColor(c, 30)),
                  f As New Font(FontFamily.GenericSansSerif, If(letter.Length > 1, 6.0F, 8.0F), FontStyle.Bold, GraphicsUnit.Pixel),
                  sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
                g.FillRectangle(b, 1, 1, 14, 14)
                g.DrawRectangle(p, 1, 1, 13, 13)
                g.DrawString(letter, f, Brushes.White, New RectangleF(0, 0, 16, 16), sf)
            End Using
            Return bmp
        End Function

        <Browsable(False)>
        Public ReadOnly Property ImageList As ImageList
            Get
                Return mImageList
            End Get
        End Property

        ''' <summary>
        ''' Gives the control the image list (or takes it away with False).
        ''' </summary>
        Public Sub SetImageList(ByVal ctl As Control, ByVal value As Boolean)
            Dim il As ImageList = If(value, mImageList, Nothing)
            If TypeOf ctl Is ToolStrip Then
                DirectCast(ctl, ToolStrip).ImageList = il
            ElseIf TypeOf ctl Is TabControl Then
                DirectCast(ctl, TabControl).ImageList = il
            ElseIf TypeOf ctl Is ButtonBase Then
                DirectCast(ctl, ButtonBase).ImageList = il
            ElseIf TypeOf ctl Is TreeView Then
                DirectCast(ctl, TreeView).ImageList = il
            ElseIf TypeOf ctl Is Label Then
                DirectCast(ctl, Label).ImageList = il
            End If
        End Sub

        ''' <summary>
        ''' Shows the image of the key on the item (menu items too, which have no image list of
        ''' their own) and remembers the key, so it can be set again after the texts are reloaded.
        ''' An empty key leaves the item as it is.
        ''' </summary>
        Public Sub SetImageKeyTSI(ByVal item As ToolStripItem, ByVal key As String)
            If item Is Nothing OrElse String.IsNullOrEmpty(key) Then Exit Sub
            mKeysTSI(item) = key
            item.Image = mImageList.Images(key)
        End Sub

        Public Function GetImageKeyTSI(ByVal item As ToolStripItem) As String
            Dim key As String = Nothing
            If item IsNot Nothing Then mKeysTSI.TryGetValue(item, key)
            Return key
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then mImageList.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
