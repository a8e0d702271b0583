Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Resources
Imports System.Threading

Namespace Utils

	''' <summary>
	''' Put on a form (ManagedControl): when the Shared ApplicationUICulture changes, the form's
	''' localized resources are applied again through ComponentResourceManager, to the form
	''' ("$this") and to each component held in one of its fields, keyed by the field's name as
	''' the designer does. Properties named in ExcludeProperties keep their current value, and so
	''' do the form's own position and size.
	''' </summary>
	Public Class CultureManager
		Inherits Component

		Private Shared ReadOnly mManagers As New List(Of WeakReference)
		Private Shared mApplicationUICulture As CultureInfo
		Private Shared ReadOnly mFormProperties() As String = {"Location", "Size", "ClientSize"}

		Private ReadOnly mExcludeProperties As New List(Of String)

		Public Sub New()
			SyncLock mManagers
				mManagers.Add(New WeakReference(Me))
			End SyncLock
		End Sub

		Public Sub New(ByVal container As IContainer)
			Me.New()
			container.Add(Me)
		End Sub

		<DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
		Public ReadOnly Property ExcludeProperties As List(Of String)
			Get
				Return mExcludeProperties
			End Get
		End Property

		Public Property ManagedControl As Control

		''' <summary>
		''' The UI culture of the application: setting it sets the current thread's and the default
		''' UI culture and re-applies the resources of every managed form.
		''' </summary>
		Public Shared Property ApplicationUICulture As CultureInfo
			Get
				Return If(mApplicationUICulture, Thread.CurrentThread.CurrentUICulture)
			End Get
			Set(ByVal value As CultureInfo)
				mApplicationUICulture = value
				Thread.CurrentThread.CurrentUICulture = value
				CultureInfo.DefaultThreadCurrentUICulture = value
				Dim managers As New List(Of CultureManager)
				SyncLock mManagers
					mManagers.RemoveAll(Function(w) Not w.IsAlive)
					For Each w As WeakReference In mManagers
						Dim m = TryCast(w.Target, CultureManager)
						If m IsNot Nothing Then managers.Add(m)
					Next
				End SyncLock
				For Each m As CultureManager In managers
					m.applyCulture(value)
				Next
			End Set
		End Property

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				SyncLock mManagers
					mManagers.RemoveAll(Function(w) Not w.IsAlive OrElse w.Target Is Me)
				End SyncLock
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private Sub applyCulture(ByVal culture As CultureInfo)
			Dim ctl As Control = ManagedControl
			If ctl Is Nothing OrElse ctl.IsDisposed Then Return
			If ctl.InvokeRequired Then
				ctl.Invoke(New Action(Of CultureInfo)(AddressOf applyCulture), culture)
				Return
			End If

			Dim rm As New ComponentResourceManager(ctl.GetType())
			Try
				' A form without resources has nothing to apply.
				rm.GetResourceSet(CultureInfo.InvariantCulture, True, True)
			Catch ex As MissingManifestResourceException
				Return
			End Try

			ctl.SuspendLayout()
			Try
				apply(rm, ctl, "$this", culture, mFormProperties)
				Dim t As Type = ctl.GetType()
				Dim winForms As Assembly = GetType(Control).Assembly
				While t IsNot Nothing AndAlso t.Assembly IsNot winForms
					For Each f As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
						Dim comp = TryCast(f.GetValue(ctl), IComponent)
						If comp Is Nothing OrElse comp Is ctl OrElse comp Is Me Then Continue For
						' WithEvents fields are stored as "_name".
						apply(rm, comp, If(f.Name.StartsWith("_"), f.Name.Substring(1), f.Name), culture, Nothing)
					Next
					t = t.BaseType
				End While
			Finally
				ctl.ResumeLayout(True)
			End Try
		End Sub

		Private Sub apply(ByVal rm As ComponentResourceManager, ByVal comp As Object, ByVal name As String, ByVal culture As CultureInfo, ByVal keep() As String)
			Dim kept As New List(Of KeyValuePair(Of PropertyDescriptor, Object))
			Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(comp)
			For Each p As String In If(keep, New String() {}).Concat(mExcludeProperties)
				Dim pd As PropertyDescriptor = props(p)
				If pd IsNot Nothing AndAlso Not pd.IsReadOnly Then kept.Add(New KeyValuePair(Of PropertyDescriptor, Object)(pd, pd.GetValue(comp)))
			Next
			rm.ApplyResources(comp, name, culture)
			For Each k In kept
				If Not Object.Equals(k.Key.GetValue(comp), k.Value) Then k.Key.SetValue(comp, k.Value)
			Next
		End Sub

	End Class

End Namespace
