' Models a confirmed-service-error PDU made of a service code, an error category and one detail
' code whose enum depends on the category. The list constructor consumes these three bytes in that
' order from the front of the shared buffer. It stores the detail in the field matching the
' category and throws PduException for an undefined code. Bytes writes a leading tag byte and then
' the same three values, and ToString prints the same category-selected detail. In all three
' members the category decides which detail field is read.
Option Explicit On
Option Strict On
Option Infer Off

Imports Landador.Extensions
Imports Landador.Risorse
Namespace Driver.Cosem
	Friend Class ConfirmedServiceError
		Inherits PDU

		''' <summary>
		''' These are the service codes the constructor accepts; any other first byte, such as 2,
		''' throws after only that byte has been removed.
		''' </summary>
		Public Enum ConfirmedServiceErrorValues
			InitiateError = 1
			Read = 5
			Write = 6
		End Enum

		''' <summary>
		''' This is the error category, which selects which detail enum below applies. There is no
		''' member with value 8, so a category byte of 8 is rejected.
		''' </summary>
		Enum ServiceErrorValues
			ApplicationReference = 0
			HardwareResource = 1
			VdeStateError = 2
			Service = 3
			Definition = 4
			Access = 5
			Initiate = 6
			LoadDataSet = 7
			Task = 9
			OtherError = 10
		End Enum
		''' <summary>
		''' Each enum below lists the detail codes for the category of the same name. Every one
		''' starts at Other = 0, so a detail field that was never assigned reports Other.
		''' </summary>
		Enum ApplicationReferenceValues
			Other = 0
			TimeElapsed = 1
			ApplicationUnreachable = 2
			ApplicationReferenceInvalid = 3
			ApplicationContextUnsupported = 4
			ProviderCommunicationError = 5
			DecipheringError = 6
		End Enum
		Enum HardwareResourceValues
			Other = 0
			MemoryUnavailable = 1
			ProcessorResourceUnavailable = 2
			MassStorageUnavailable = 3
			OtherResourceUnavailable = 4
		End Enum
		Enum VdeStateErrorValues
			Other = 0
			NoDlmsContext = 1
			LoadingDataSet = 2
			StatusNochange = 3
			StatusInoperable = 4
		End Enum
		Enum ServiceValues
			Other = 0
			PduSize = 1
			ServiceUnsupported = 2
		End Enum
		Enum DefinitionValues
			Other = 0
			ObjectUndefined = 1
			ObjectClassInconsistent = 2
			ObjectAttributeInconsistent = 3
		End Enum
		Enum AccessValues
			Other = 0
			ScopeOfAccessViolated = 1
			ObjectAccessInvalid = 2
			HardwareFault = 3
			ObjectUnavailable = 4
		End Enum
		Enum InitiateValues
			Other = 0
			DlmsVersionTooLow = 1
			IncompatibleConformance = 2
			PduSizeTooShort = 3
			RefusedByTheVDEHandler = 4
		End Enum
		Enum LoadDataSetValues
			Other = 0
			PrimitiveOutOfSequence = 1
			NotLoadable = 2
			DatasetSizeTooLarge = 3
			NotAwaitedSegment = 4
			InterpretationFailure = 5
			StorageFailure = 6
			DataSetNotReady = 7
		End Enum
		Enum TaskValues
			Other = 0
			NoRemoteControl = 1
			TiStopped = 2
			TiRunning = 3
			TiUnusable = 4
		End Enum

		''' <summary>
		''' This is the raw detail byte for the OtherError category. Unlike the other details it is
		''' not checked against any enum, so any value from 0 to 255 is kept as received.
		''' </summary>
		Public Property OtherValue As Byte
			Get
				Return mOtherValue
			End Get
			Set
				mOtherValue = Value
			End Set
		End Property
		Public Property TaskValue As TaskValues
			Get
				Return mTaskValue
			End Get
			Set
				mTaskValue = Value
			End Set
		End Property
		Public Property LoadDataSetValue As LoadDataSetValues
			Get
				Return mLoadDataSetValue
			End Get
			Set
				mLoadDataSetValue = Value
			End Set
		End Property
		Public Property InitiateValue As InitiateValues
			Get
				Return mInitiateValue
			End Get
			Set
				mInitiateValue = Value
			End Set
		End Property
		Public Property AccessValue As AccessValues
			Get
				Return mAccessValue
			End Get
			Set
				mAccessValue = Value
			End Set
		End Property
		Public Property DefinitionValue As DefinitionValues
			Get
				Return mDefinitionValue
			End Get
			Set
				mDefinitionValue = Value
			End Set
		End Property
		Public Property ServiceValue As ServiceValues
			Get
				Return mServiceValue
			End Get
			Set
				mServiceValue = Value
			End Set
		End Property
		Public Property VdeStateErrorValue As VdeStateErrorValues
			Get
				Return mVdeStateErrorValue
			End Get
			Set
				mVdeStateErrorValue = Value
			End Set
		End Property
		Public Property HardwareResourceValue As HardwareResourceValues
			Get
				Return mHardwareResourceValue
			End Get
			Set
				mHardwareResourceValue = Value
			End Set
		End Property
		Public Property ApplicationReferenceValue As ApplicationReferenceValues
			Get
				Return mApplicationReferenceValue
			End Get
			Set
				mApplicationReferenceValue = Value
			End Set
		End Property
		''' <summary>
		''' The category chooses which detail field Bytes and ToString read. If it is set without
		''' also setting the matching detail, that field's previous value is emitted, which is 0 if
		''' it was never assigned.
		''' </summary>
		Public Property ServiceErrorValue As ServiceErrorValues
			Get
				Return mServiceErrorValue
			End Get
			Set
				mServiceErrorValue = Value
			End Set
		End Property
		Public Property ConfirmedServiceErrorValue As ConfirmedServiceErrorValues
			Get
				Return mConfirmedServiceErrorValue
			End Get
			Set
				mConfirmedServiceErrorValue = Value
			End Set
		End Property
		''' <summary>
		''' The PDU type is fixed after the base constructor runs, so both the empty and the parsed
		''' instance report ConfirmedServiceError.
		''' </summary>
		Public Sub New()
			MyBase.New()
			mType = PduType.ConfirmedServiceError
		End Sub
		''' <summary>
		''' The tag byte must already be stripped, because bytes(0) is read as the service code.
		''' Each read is followed by RemoveAt(0), so a successful parse removes exactly three bytes,
		''' and on a bad code the bytes already read stay removed.
		''' </summary>
		Public Sub New(bytes As List(Of Byte))
			Me.New()

			Dim value As Integer = CInt(bytes(0))
			bytes.RemoveAt(0)
			If System.Enum.IsDefined(GetType(ConfirmedServiceErrorValues), value) Then
				mConfirmedServiceErrorValue = CType(value, ConfirmedServiceErrorValues)
				' The category byte is read only after the service code validates, so a bad
				' service code leaves the category in the buffer.
				value = CInt(bytes(0))
				bytes.RemoveAt(0)
				If System.Enum.IsDefined(GetType(ServiceErrorValues), value) Then
					mServiceErrorValue = CType(value, ServiceErrorValues)
					' The detail byte is removed before it is validated, so a rejected detail
					' still consumes all three bytes. For example, {5, 3, 2} gives Read, Service
					' and ServiceUnsupported.
					value = CInt(bytes(0))
					bytes.RemoveAt(0)
					Select Case mServiceErrorValue
						Case ServiceErrorValues.ApplicationReference
							If System.Enum.IsDefined(GetType(ApplicationReferenceValues), value) Then
								mApplicationReferenceValue = CType(value, ApplicationReferenceValues)
							Else
								Throw New PduException("ApplicationReference: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						Case ServiceErrorValues.HardwareResource
							If System.Enum.IsDefined(GetType(HardwareResourceValues), value) Then
								mHardwareResourceValue = CType(value, HardwareResourceValues)
							Else
								Throw New PduException("HardwareResource: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						Case ServiceErrorValues.VdeStateError
							If System.Enum.IsDefined(GetType(VdeStateErrorValues), value) Then
								mVdeStateErrorValue = CType(value, VdeStateErrorValues)
							Else
								Throw New PduException("VdeStateError: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						Case ServiceErrorValues.Service
							If System.Enum.IsDefined(GetType(ServiceValues), value) Then
								mServiceValue = CType(value, ServiceValues)
							Else
								Throw New PduException("Service: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						Case ServiceErrorValues.Definition
							If System.Enum.IsDefined(GetType(DefinitionValues), value) Then
								mDefinitionValue = CType(value, DefinitionValues)
							Else
								Throw New PduException("Definition: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						Case ServiceErrorValues.Access
							If System.Enum.IsDefined(GetType(AccessValues), value) Then
								mAccessValue = CType(value, AccessValues)
							Else
								Throw New PduException("Access: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						Case ServiceErrorValues.Initiate
							If System.Enum.IsDefined(GetType(InitiateValues), value) Then
								mInitiateValue = CType(value, InitiateValues)
							Else
								Throw New PduException("Initiate: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						Case ServiceErrorValues.LoadDataSet
							If System.Enum.IsDefined(GetType(LoadDataSetValues), value) Then
								mLoadDataSetValue = CType(value, LoadDataSetValues)
							Else
								Throw New PduException("LoadDataSet: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						Case ServiceErrorValues.Task
							If System.Enum.IsDefined(GetType(TaskValues), value) Then
								mTaskValue = CType(value, TaskValues)
							Else
								Throw New PduException("Task: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
							End If
						' OtherError accepts any detail unchecked. By contrast, category 9 (Task)
						' with detail 5 throws, because TaskValues stops at 4.
						Case ServiceErrorValues.OtherError
							mOtherValue = CByte(value)
					End Select
				Else
					Throw New PduException("ServiceError: " & TestiApp.IllegalValueFound.FormatWith(value.ToString))
				End If
			Else
				' At this point value still holds the service code. This overload passes the
				' instance itself, while the category and detail errors pass a text prefix.
				Throw New PduException(Me, TestiApp.IllegalValueFound.FormatWith(value.ToString))
			End If
		End Sub
		Public Overrides ReadOnly Property Bytes As List(Of Byte)
			Get
				Dim lst As New List(Of Byte)
				' The tag byte is written ahead of the three fields, but the constructor does not
				' read it. A list produced by Bytes therefore needs this byte removed before it
				' can be passed to the constructor.
				Const byValue As Byte = &HE
				With lst
					.Add(byValue)
					' For example, Read with Access and ObjectUnavailable yields {&HE, 5, 5, 4}.
					.Add(CByte(mConfirmedServiceErrorValue))
					.Add(CByte(mServiceErrorValue))
					Select Case mServiceErrorValue
						Case ServiceErrorValues.ApplicationReference
							.Add(CByte(mApplicationReferenceValue))
						Case ServiceErrorValues.HardwareResource
							.Add(CByte(mHardwareResourceValue))
						Case ServiceErrorValues.VdeStateError
							.Add(CByte(mVdeStateErrorValue))
						Case ServiceErrorValues.Service
							.Add(CByte(mServiceValue))
						Case ServiceErrorValues.Definition
							.Add(CByte(mDefinitionValue))
						Case ServiceErrorValues.Access
							.Add(CByte(mAccessValue))
						Case ServiceErrorValues.Initiate
							.Add(CByte(mInitiateValue))
						Case ServiceErrorValues.LoadDataSet
							.Add(CByte(mLoadDataSetValue))
						Case ServiceErrorValues.Task
							.Add(CByte(mTaskValue))
						Case ServiceErrorValues.OtherError
							.Add(mOtherValue)
					End Select
				End With
				Return lst
			End Get
		End Property
		Public Overrides Function ToString() As String
			Dim sb As New Text.StringBuilder

			' Two header lines come first, then the detail chosen by the category. The last entry
			' uses Append, so the text ends without a trailing newline.
			sb.AppendLine(Misc.MemberToString("Value", mConfirmedServiceErrorValue.ToString))
			sb.AppendLine(Misc.MemberToString("ServiceError", mServiceErrorValue.ToString))
			Select Case mServiceErrorValue
				Case ServiceErrorValues.ApplicationReference
					sb.Append(Misc.MemberToString("ApplicationReference", mApplicationReferenceValue.ToString))
				Case ServiceErrorValues.HardwareResource
					sb.Append(Misc.MemberToString("HardwareResource", mHardwareResourceValue.ToString))
				Case ServiceErrorValues.VdeStateError
					sb.Append(Misc.MemberToString("VdeStateError", mVdeStateErrorValue.ToString))
				Case ServiceErrorValues.Service
					sb.Append(Misc.MemberToString("Service", mServiceValue.ToString))
				Case ServiceErrorValues.Definition
					sb.Append(Misc.MemberToString("Definition", mDefinitionValue.ToString))
				Case ServiceErrorValues.Access
					sb.Append(Misc.MemberToString("Access", mAccessValue.ToString))
				Case ServiceErrorValues.Initiate
					sb.Append(Misc.MemberToString("Initiate", mInitiateValue.ToString))
				Case ServiceErrorValues.LoadDataSet
					sb.Append(Misc.MemberToString("LoadDataSet", mLoadDataSetValue.ToString))
				Case ServiceErrorValues.Task
					sb.Append(Misc.MemberToString("Task", mTaskValue.ToString))
				Case ServiceErrorValues.OtherError
					sb.Append(Misc.MemberToString("OtherError", mOtherValue.ToString))
			End Select

			Return sb.ToString
		End Function

		''' <summary>
		''' Only the detail field that matches mServiceErrorValue is meaningful; the others keep
		''' whatever they last held.
		''' </summary>
		Private mConfirmedServiceErrorValue As ConfirmedServiceErrorValues
		Private mServiceErrorValue As ServiceErrorValues

		Private mApplicationReferenceValue As ApplicationReferenceValues
		Private mHardwareResourceValue As HardwareResourceValues
		Private mVdeStateErrorValue As VdeStateErrorValues
		Private mServiceValue As ServiceValues
		Private mDefinitionValue As DefinitionValues
		Private mAccessValue As AccessValues
		Private mInitiateValue As InitiateValues
		Private mLoadDataSetValue As LoadDataSetValues
		Private mTaskValue As TaskValues
		Private mOtherValue As Byte
	End Class
End Namespace
