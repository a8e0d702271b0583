Namespace Finestre
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents TV As Landador.Controlli.TreeViewEx
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents Timer1Secondo As System.Windows.Forms.Timer
    Friend WithEvents TabControl As Landador.Controlli.TabControlEx
    Friend WithEvents tpVariabili As System.Windows.Forms.TabPage
    Friend WithEvents tpLog As System.Windows.Forms.TabPage
    Friend WithEvents NI As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents msFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileNuovo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileApri As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSalva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSalvaConNome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileProgettiRecenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileEsportaValori As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileEsci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditTaglia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditCopia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditIncolla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msEditProprietà As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddConnessione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddVariabile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiOpzioni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiOpzioniDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiAvvio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiUltimoProgetto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiExitWithNoClient As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiRidotto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoGuida As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msAiutoRegistrazione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoAbout As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
