Imports System.Collections.Concurrent
Imports System.Threading

Namespace McLog

	''' <summary>
	''' Riquadro del Log: una lista di righe (ora, tipo, messaggio), al più maxItems, le più vecchie
	''' tolte per prime. Le righe scritte da altri thread passano da una coda e sono aggiunte nel
	''' thread dell'interfaccia, nell'ordine di scrittura.
	''' </summary>
	Public Class LoggerControl
		Inherits UserControl
		Implements ILogControl

		Private ReadOnly lvLog As New ListView
		Private ReadOnly mCoda As New ConcurrentQueue(Of ListViewItem)
		''' <summary>
		''' Holds 1 while a drain posted with BeginInvoke is pending and 0 otherwise, so a burst of
		''' lines from worker threads posts a single drain.
		''' </summary>
		Private mSvuotaInCorso As Integer
		''' <summary>
		''' The maxItems from the most recent AddLine call, read when the queue is drained.
		''' </summary>
		Private mMaxItems As Integer = 1000
		Private mHeaderBackColor As Color = SystemColors.Control

		Public Sub New()
			With lvLog
				.Dock = DockStyle.Fill
				.View = View.Details
				.FullRowSelect = True
				.HideSelection = False
				.HeaderStyle = ColumnHeaderStyle.Nonclickable
				.Columns.Add("Time", 150)
				.Columns.Add("Type", 80)
				.Columns.Add("Message", 600)
			End With
			AddHandler lvLog.DrawColumnHeader, AddressOf disegnaIntestazione
			' OwnerDraw is only switched on to colour the header, so rows and cells keep the
			' default drawing.
			AddHandler lvLog.DrawItem, Sub(s, e) e.DrawDefault = True
			AddHandler lvLog.DrawSubItem, Sub(s, e) e.DrawDefault = True
			Controls.Add(lvLog)
		End Sub

		''' <summary>La lista interna (frmMain ne usa KeyDown).</summary>
		Public ReadOnly Property Control As ListView
			Get
				Return lvLog
			End Get
		End Property

		Public Property ColumnsWidth As List(Of Integer) Implements ILogControl.ColumnsWidth
			Get
				Dim l As New List(Of Integer)
				For Each c As ColumnHeader In lvLog.Columns
					l.Add(c.Width)
				Next
				Return l
			End Get
			Set(ByVal value As List(Of Integer))
				' Extra widths, or columns without a width, are left as they are.
				If value Is Nothing Then Return
				For i As Integer = 0 To Math.Min(value.Count, lvLog.Columns.Count) - 1
					lvLog.Columns(i).Width = value(i)
				Next
			End Set
		End Property

		Public Property HeaderBackColor As Color Implements ILogControl.HeaderBackColor
			Get
				Return mHeaderBackColor
			End Get
			Set(ByVal value As Color)
				mHeaderBackColor = value
				' The header is painted by disegnaIntestazione only from the first time this
				' colour is set.
				lvLog.OwnerDraw = True
				lvLog.Invalidate()
			End Set
		End Property

		Private Sub disegnaIntestazione(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs)
			Using b As New SolidBrush(mHeaderBackColor)
				e.Graphics.FillRectangle(b, e.Bounds)
			End Using
			ControlPaint.DrawBorder(e.Graphics, e.Bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid)
			TextRenderer.DrawText(e.Graphics, e.Header.Text, lvLog.Font, Rectangle.Inflate(e.Bounds, -4, 0), lvLog.ForeColor,
								  TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
		End Sub

		Public Sub AddLine(ByVal timestamp As String, ByVal tipo As TipoLog, ByVal message As String, ByVal maxItems As Integer) Implements ILogControl.AddLine
			If IsDisposed Then Return
			Dim it As New ListViewItem(New String() {timestamp, tipo.ToString(), message})
			Select Case tipo
				Case TipoLog.Errore, TipoLog.Eccezione : it.ForeColor = Color.Red
				Case TipoLog.Avviso : it.ForeColor = Color.DarkOrange
			End Select
			mMaxItems = maxItems
			mCoda.Enqueue(it)
			' Items queued before the handle exists are added by OnHandleCreated.
			If Not IsHandleCreated Then Return ' la coda si svuota quando l'handle è creato
			If InvokeRequired Then
				' Exchange returns the old value, so only the caller that finds 0 posts a drain;
				' the others rely on that pending one.
				If Interlocked.Exchange(mSvuotaInCorso, 1) = 0 Then
					Try
						BeginInvoke(New MethodInvoker(AddressOf svuotaCoda))
					Catch ex As InvalidOperationException
						' handle distrutto nel frattempo (chiusura)
					End Try
				End If
			Else
				' On the interface thread the queue is drained at once, which also resets the
				' flag.
				svuotaCoda()
			End If
		End Sub

		Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
			MyBase.OnHandleCreated(e)
			svuotaCoda()
		End Sub

		Private Sub svuotaCoda()
			' The flag is reset before dequeuing, so a line queued during the drain is either
			' taken by this loop or sets the flag again and posts a new drain.
			Interlocked.Exchange(mSvuotaInCorso, 0)
			Dim nuove As New List(Of ListViewItem)
			Dim it As ListViewItem = Nothing
			While mCoda.TryDequeue(it)
				nuove.Add(it)
			End While
			If nuove.Count = 0 Then Return
			Dim max As Integer = Math.Max(1, mMaxItems)
			' Only the newest max lines are kept: with max 1000 and 1200 new lines, the first 200
			' are dropped.
			If nuove.Count > max Then nuove.RemoveRange(0, nuove.Count - max)
			lvLog.BeginUpdate()
			Try
				' With 900 lines shown, 300 new ones and max 1000, the excess is 200 and the 200
				' oldest are removed; a zero or negative excess removes nothing.
				Dim eccesso As Integer = lvLog.Items.Count + nuove.Count - max
				For i As Integer = 1 To eccesso
					lvLog.Items.RemoveAt(0)
				Next
				lvLog.Items.AddRange(nuove.ToArray())
			Finally
				lvLog.EndUpdate()
			End Try
			' Scrolls to the newest line; nuove is not empty here, so the index is at least 0.
			lvLog.EnsureVisible(lvLog.Items.Count - 1)
		End Sub

	End Class

End Namespace
