Namespace Finestre
Partial Class frmMain
    Inherits System.Windows.Forms.Form


    Friend WithEvents cmNiSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmNiEsci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents slSimulation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slData As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slOra As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
End Class
End Namespace
