' Declares the main window's designer-held controls (menu items, toolbar buttons and separators, a
' tab page, a panel, a status label and a logger control) together with constants and private
' fields for the form class. The WithEvents controls let event handlers attach through Handles
' clauses. The constants fix a CSV file filter, an import/export header and its separator.
Imports System.ComponentModel
Imports System.Threading
Imports System.IO
Imports C1.Win.FlexGrid

Imports Landador.Finestre
Imports Landador.Controlli
Imports Landador.Utils
Imports Landador.McLog
Imports Landador.Licensing
Imports Landador.Driver
Imports Landador.Schedulazione
Imports Landador.Background
Imports Landador.Globalization
Imports Landador.Finestre.Proprieta
Imports Landador.Configurazione
Imports Landador.Serializzazione

Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements Landador.ILandadorFormMain

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents makes each control's events bindable by Handles clauses, so replacing one of
    ''' these fields rewires those handlers to the new instance.
    ''' </summary>
    Friend WithEvents msStrumentiConfigServer As ToolStripMenuItem
    Friend WithEvents tpStato As TabPage
    Friend WithEvents msAddSep1 As ToolStripSeparator
    Friend WithEvents msAddModbusSlave As ToolStripMenuItem
    Friend WithEvents msAddMapping As ToolStripMenuItem
    Friend WithEvents tsModbusSlave As ToolStripButton
    Friend WithEvents tsMapping As ToolStripButton
    Friend WithEvents tsSep5 As ToolStripSeparator
    Friend WithEvents ctlLogger As Landador.McLog.LoggerControl
    Friend WithEvents cmListaOggetti As ToolStripMenuItem
    Friend WithEvents cmLoadProfile As ToolStripMenuItem
    Friend WithEvents msStrumentiTopMost As ToolStripMenuItem
    Friend WithEvents pnlSX_TV As Panel
    Friend WithEvents msAiutoUpdate As ToolStripMenuItem
    Friend WithEvents slVer As ToolStripStatusLabel
    Friend WithEvents msStrumentiOpzioniOPC As ToolStripMenuItem
    Friend WithEvents msStrumentiSchedulazioni As ToolStripMenuItem
    Friend WithEvents msAddSep2 As ToolStripSeparator
    Friend WithEvents msAddDatabase As ToolStripMenuItem
    Friend WithEvents msAddMappingDatabase As ToolStripMenuItem
    Friend WithEvents tsDatabase As ToolStripButton
    Friend WithEvents tsMappingDatabase As ToolStripButton
    Friend WithEvents tsSep6 As ToolStripSeparator
    Friend WithEvents tsDecode As ToolStripButton

    Private Const IntervalTimerChiusura As Integer = 200

    Private Const MAX_FILE_RECENTI As Integer = 20

    ''' <summary>
    ''' Friend rather than Private, so this marker is readable across the whole assembly.
    ''' </summary>
    Friend Const NO_NAME As String = "__NO_NAME__"

    Private mLandadorApplication As LandadorApplication

    Private mClicks As Integer

    Private mLeft2 As Integer
    Private mTop2 As Integer
    Private mWidth2 As Integer
    Private mHeight2 As Integer

    Private mSortingCol As Integer

    ''' <summary>
    ''' Written as description|pattern, the pair format that file dialog Filter properties expect.
    ''' </summary>
    Private Const FilterCSV As String = "File CSV (*.csv)|*.csv"
    ''' <summary>
    ''' Seven column names joined with a literal ";", so changing IMP_EXP_SEP without rewriting this
    ''' header would leave the header and the separator out of step.
    ''' </summary>
    Private Const IMP_EXP_INTESTAZIONE As String = "Connection;Meter;Variable;Value;Timestamp;Indirizzo;Description"
    Private Const IMP_EXP_SEP As String = ";"

End Class

End Namespace
