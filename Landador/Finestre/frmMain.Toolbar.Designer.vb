Namespace Finestre
Partial Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Gestione elenco variabili dispositivi connessioni"

    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents tsNuovo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsApri As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSalva As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsConnessione As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDispositivo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsVariabile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsTaglia As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCopia As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsIncolla As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsElimina As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsProperty As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsEsci As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmsTV As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmTaglia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmCopia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmIncolla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmProprietà As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmConnessione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmVariabile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grdVariabili As C1.Win.FlexGrid.C1FlexGrid
    Friend WithEvents bsVariabile As System.Windows.Forms.BindingSource
    Friend WithEvents grdDisp As C1.Win.FlexGrid.C1FlexGrid
    Friend WithEvents bsDispositivo As System.Windows.Forms.BindingSource
    Friend WithEvents CultureManager1 As Landador.Utils.CultureManager
    Friend WithEvents msStrumentiItaliano As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiInglese As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents tpDispositivi As System.Windows.Forms.TabPage
    Friend WithEvents tpConnessioni As System.Windows.Forms.TabPage
    Friend WithEvents grdConnessioni As C1.Win.FlexGrid.C1FlexGrid
    Friend WithEvents bsConnessione As System.Windows.Forms.BindingSource
    Friend WithEvents msStrumentiSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiSimulation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblByteLetti As System.Windows.Forms.TextBox
    Friend WithEvents lblByteLettiLbl As System.Windows.Forms.Label
    Friend WithEvents cmNI As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmNiVisualizza As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmNiNascondi As System.Windows.Forms.ToolStripMenuItem

#End Region

End Class
End Namespace
