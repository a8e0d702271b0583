Imports System.Windows.Forms
Imports Landador.McLog

Public Class LoggerTests

	''' <summary>
	''' The control is put on a shown Form so it has a window handle; callers dispose that form
	''' through FindForm.
	''' </summary>
	Private Shared Function Pannello(ByVal log As Log) As LoggerControl
		Dim ctl As New LoggerControl
		Dim f As New Form
		f.Controls.Add(ctl)
		f.Show()
		log.LogControl = ctl
		Return ctl
	End Function

	Private Shared Function Righe(ByVal ctl As LoggerControl, ByVal col As Integer) As List(Of String)
		' Column 1 holds the line type and column 2 the message.
		Return ctl.Control.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(col).Text).ToList()
	End Function

	<Fact>
	Public Sub WorkerThreadLinesReachThePaneInOrderWithTheirType()
		Dim log As New Log
		Dim ctl = Pannello(log)
		Dim t As New Threading.Thread(Sub()
										  For i = 1 To 200
											  If i Mod 2 = 0 Then log.WriteError("r" & i, True) Else log.WriteInfo("r" & i, True)
										  Next
									  End Sub)
		t.Start()
		Dim limite = Date.Now.AddSeconds(10)
		' Pumps messages until the worker is done and all 200 rows have arrived, capped at 10
		' seconds, so rows sent from the worker thread can be added.
		While (t.IsAlive OrElse ctl.Control.Items.Count < 200) AndAlso Date.Now < limite
			Application.DoEvents()
		End While
		Assert.Equal(Enumerable.Range(1, 200).Select(Function(i) "r" & i), Righe(ctl, 2))
		Assert.Equal("Info", Righe(ctl, 1)(0))
		Assert.Equal("Errore", Righe(ctl, 1)(1))
		ctl.FindForm().Dispose()
	End Sub

	<Fact>
	Public Sub PaneKeepsMaxControlItemDroppingTheOldest()
		Dim log As New Log With {.MaxControlItem = 3}
		Dim ctl = Pannello(log)
		For i = 1 To 5
			log.WriteInfo("r" & i, True)
		Next
		' After five writes with a cap of 3, r1 and r2 have been dropped.
		Assert.Equal({"r3", "r4", "r5"}, Righe(ctl, 2))
		ctl.FindForm().Dispose()
	End Sub

	<Fact>
	Public Sub LogFileGetsTheTypesTheSettingsAskFor()
		Dim file = IO.Path.GetTempFileName()
		IO.File.WriteAllText(file, "old" & Environment.NewLine)
		Dim log As New Log
		' Trace is off and Dati is on, so the trace line is not written but the data and error
		' lines are. The existing old line is kept because writing appends, and the file is read
		' only after Dispose.
		log.Impostazioni = New ImpostazioniLog With {.SuFile = True, .NomeFile = file, .Trace = False, .Dati = True}
		log.WriteTrace("trace line", True)
		log.WriteDati("data line", True)
		log.WriteError("error line", True)
		log.Dispose()
		Dim righe = IO.File.ReadAllLines(file)
		IO.File.Delete(file)
		Assert.Equal(3, righe.Length)
		Assert.Equal("old", righe(0))
		Assert.EndsWith(vbTab & "Dati" & vbTab & "data line", righe(1))
		Assert.EndsWith(vbTab & "Errore" & vbTab & "error line", righe(2))
	End Sub

End Class
