Imports System.ServiceModel
Imports System.Windows.Forms
Imports C1.Win.FlexGrid
Imports Landador.Controlli
Imports Landador.Data
Imports Landador.Driver
Imports Landador.Extensions
Imports Landador.Strumento
Imports Microsoft.VisualBasic.FileIO
Imports Landador.Strumento.DLMS

Namespace Finestre
Partial Friend Class frmDispositivi
    Inherits System.Windows.Forms.Form

#Region " Private "
#End Region

#Region " Form Control "


    Private Sub cmbSchedulazione_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmbSchedulazione.SelectedIndexChanged

        'poiche' nel caso di DLMS si cambia il pannello ad ogni selezionchange della schedulazione, qui cambio la schedulazioneDLMS
        'per poter poi capire qual'è la schedulazione corrente (la scriva qua è letta per caricare le config DLMS).
        'La schedulazione DLMS viene cosi' salvata nel db. Altrimenti, senza questa riga, venendo fatta la raccolta dati dominiale dallo scheduler virtuale di Chrono,
        'ci vorrebbe la versione dell'apllicazione driver aggiornata per fare la raccolta dati (invece se questa riga è presente, il cambio della schedulaz
        'dal software driver fa si che le configurazioni DLMS vengano modficiate anche lato MasterDB)
        'RE: il cambio schedulaz DLMS viene fatta anche attraverso la griglia delle installazioni, ma non verrebbe salvata nel MasterDB
        'e quindi le info circa il cambio schedulaz DLMS verrebbero perse (il MasterDB sarebbe non allineato all'istallato)
        If cmbSchedulazioneDLMS.Items.Count > 0 Then
            ' Checked because assigning a non-negative SelectedIndex to a combo with no items
            ' throws. Both schedule combos are kept on the same index, so they must list the same
            ' schedules in the same order.
            cmbSchedulazioneDLMS.SelectedIndex = cmbSchedulazione.SelectedIndex
        End If
        modifica(True)
    End Sub

    Private Sub cmbSchedulazioneDLMS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmbSchedulazioneDLMS.SelectedIndexChanged

        'poiche' nel caso di DLMS si cambia il pannello ad ogni selezionchange della schedulazione, qui cambio la schedulazione per poter poi
        'capire qual'è la schedulazione corrente (la scriva qua è letta per caricare le config DLMS).
        'La schedulazione DLMS viene cosi salvata nel db
        cmbSchedulazione.SelectedIndex = cmbSchedulazioneDLMS.SelectedIndex
        modifica(True)
    End Sub

    ''' <summary>
    ''' With the driver running, the download is only flagged on the device and this window stays
    ''' open. Otherwise the request travels only in mTask with an OK result, since the window
    ''' closes.
    ''' </summary>
    Private Sub btnDownloadProfileDLMS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDownloadProfileDLMS.Click
        If Me.mLandadorApplication.DriverAvviato Then
            Me.mDispositivo.IsProfileToDownload = True
        Else
            mTask = DeviceTask.LoadProfileDlms
            Me.DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub txtNumeroRigheIEC_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtNumeroRigheIEC.ValueChanged
        ' Keeps the IEC and general row counts equal, so the same number is stored whichever field
        ' was edited.
        Me.txtNumeroRighe.SetValue(Me.txtNumeroRigheIEC.IntegerValue())
        Me.modifica(True)
    End Sub

    Private Sub txtNumeroRighe_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtNumeroRighe.ValueChanged
        Me.txtNumeroRigheIEC.SetValue(Me.txtNumeroRighe.IntegerValue())
        Me.modifica(True)
    End Sub

#End Region

    ''' <summary>
    ''' Tells the code that opened the window what to run after it closes; None means nothing was
    ''' requested.
    ''' </summary>
    Public Enum DeviceTask
        None
        Readout
        LeggiListaOggetti
        ShowListaOggetti
        LeggiSapAssignment
        GenericProfileDlms
        LoadProfileIec
        LoadProfileDlms
    End Enum

End Class
End Namespace
