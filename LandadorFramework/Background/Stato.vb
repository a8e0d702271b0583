Namespace Background

	''' <summary>
	''' Pulsanti e barra della finestra di stato: CancelOnly = barra continua e Annulla;
	''' ProgressOnly = solo la barra continua; ToInfinity = barra a percentuale (Percent) e Annulla.
	''' </summary>
	Public Enum WindowOptions
		CancelOnly
		ProgressOnly
		ToInfinity
	End Enum

	''' <summary>
	''' Finestra di avanzamento di un'operazione. Show blocca (finestra modale) finché Close,
	''' chiamabile da qualsiasi thread, non la chiude; il pulsante Annulla solleva Cancel.
	''' </summary>
	Public Class Stato

		Public Event Cancel(ByVal sender As Object, ByVal e As EventArgs)

		Private ReadOnly mOwner As Form
		Private ReadOnly mLock As New Object
		Private mForm As Form
		Private mLabel As Label
		Private mBar As ProgressBar
		Private mAnnulla As Button
		Private mInCorso As Boolean
		Private mChiudi As Boolean
		Private mText As String = String.Empty
		Private mPercent As Integer
		Private mOptions As WindowOptions

		Public Sub New(ByVal owner As Form)
			mOwner = owner
		End Sub

		Public Property Text As String
			Get
				Return mText
			End Get
			Set(ByVal value As String)
				mText = value
				aggiorna()
			End Set
		End Property

		Public Property Percent As Integer
			Get
				Return mPercent
			End Get
			Set(ByVal value As Integer)
				mPercent = Math.Max(0, Math.Min(100, value))
				aggiorna()
			End Set
		End Property

		Public Property Options As WindowOptions
			Get
				Return mOptions
			End Get
			Set(ByVal value As WindowOptions)
				mOptions = value
				aggiorna()
			End Set
		End Property

		''' <summary>Mostra la finestra e ritorna quando Close la chiude.</summary>
		Public Sub Show(ByVal text As String, ByVal options As WindowOptions)
			mText = text
			mOptions = options
			mPercent = 0
			Dim f As New Form With {.FormBorderStyle = FormBorderStyle.FixedDialog, .ControlBox = False,
				.ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent, .Text = If(mOwner IsNot Nothing, mOwner.Text, String.Empty)}
			mLabel = New Label With {.Bounds = New Rectangle(12, 10, 376, 36), .AutoEllipsis = True}
			mBar = New ProgressBar With {.Bounds = New Rectangle(12, 50, 376, 18)}
			mAnnulla = New Button With {.Text = "Cancel", .Bounds = New Rectangle(313, 76, 75, 26)}
			AddHandler mAnnulla.Click, Sub(s, e) RaiseEvent Cancel(Me, EventArgs.Empty)
			AddHandler f.Shown, Sub(s, e)
									SyncLock mLock
										If mChiudi Then f.Close()
									End SyncLock
								End Sub
			f.Controls.AddRange(New Control() {mLabel, mBar, mAnnulla})
			f.ClientSize = New Size(400, 112)
			SyncLock mLock
				mForm = f
				mInCorso = True
				mChiudi = False
			End SyncLock
			applica()
			Try
				f.ShowDialog(mOwner)
			Finally
				SyncLock mLock
					mInCorso = False
					mForm = Nothing
				End SyncLock
				f.Dispose()
			End Try
		End Sub

		''' <summary>Chiude la finestra aperta da Show; senza finestra aperta non fa nulla.</summary>
		Public Sub Close()
			SyncLock mLock
				If Not mInCorso Then Return
				mChiudi = True
				Dim f As Form = mForm
				If f.IsHandleCreated Then
					f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
				End If
			End SyncLock
		End Sub

		Private Sub aggiorna()
			Dim f As Form
			SyncLock mLock
				f = mForm
			End SyncLock
			If f Is Nothing OrElse Not f.IsHandleCreated Then Return
			If f.InvokeRequired Then
				f.BeginInvoke(New MethodInvoker(AddressOf applica))
			Else
				applica()
			End If
		End Sub

		Private Sub applica()
			If mForm Is Nothing Then Return
			mLabel.Text = mText
			mAnnulla.Visible = mOptions <> WindowOptions.ProgressOnly
			If mOptions = WindowOptions.ToInfinity Then
				mBar.Style = ProgressBarStyle.Continuous
				mBar.Value = mPercent
			Else
				mBar.Style = ProgressBarStyle.Marquee
			End If
		End Sub

	End Class

End Namespace
