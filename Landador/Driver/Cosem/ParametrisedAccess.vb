' Encodes a variable name followed by a one-byte access selector and a range or entry descriptor.
' The list constructor parses these in wire order from the shared buffer, with each part consuming
' its own bytes. Bytes writes them back in the same order.
Option Explicit On
Option Strict On
Option Infer Off

Imports Landador.Risorse
Imports Landador.Extensions
Namespace Driver.Cosem
	Friend Class ParametrisedAccess
		Inherits SubPDU
		Enum AccessSelectorType
			Range = 1
			Entry = 2
		End Enum

		Private mVariableName As ObjectName
		Public Property VariableName As ObjectName
			Get
				Return mVariableName
			End Get
			Set
				mVariableName = Value
			End Set
		End Property
		Private mSelector As AccessSelectorType = AccessSelectorType.Range
		Public Property Selector As AccessSelectorType
			Get
				Return mSelector
			End Get
			Set
				mSelector = Value
			End Set
		End Property
		Private mParameter As SubPdu
		Public Property Parameter As SubPDU
			get
				return mParameter
			End Get
			Set
				mParameter = Value
			End Set
		End Property

		Public Sub New()
			MyBase.New(SubPduType.ParametrisedAccess)
		End Sub
		Public Sub New(bytes As List(Of Byte))
			Me.New
			mVariableName = New ObjectName(bytes)
			' The selector byte follows the name's bytes. A 1 builds a RangeDescriptor and a 2
			' builds an EntryDescriptor from the remaining buffer; any other value throws after
			' the byte has been removed.
			Dim value As Integer = CInt(bytes(0))
			bytes.RemoveAt(0)
			mParameter = New Data
			Select Case value
				Case 1
					mParameter = New RangeDescriptor(bytes)
				Case 2
					mParameter = New EntryDescriptor(bytes)
				Case else
					throw new PduException("ParametrisedAccess: Unexpected Selector " & value.ToString)
			End Select
			' The selector is stored only after a descriptor has been parsed, so an instance built
			' from bytes has a selector that matches its parameter's type.
			mSelector = CType(value, AccessSelectorType)
		End Sub
		Public Overrides ReadOnly Property Bytes As List(Of Byte)
			Get
				Dim lst As New List(Of Byte)

				lst.AddRange(mVariableName.Bytes)
				lst.Add(CType(mSelector, Byte))
				lst.AddRange(mParameter.Bytes)
				Return lst
			End Get
		End Property

		''' <summary>
		''' Returns Nothing, because this access has no single value to expose.
		''' </summary>
		Public Overrides Function GetValue() As Object
			Return Nothing
		End Function

		Public Overrides Function ToString() As String
			Dim sb As New Text.StringBuilder

			sb.AppendLine()
			sb.AppendLine(Misc.Indent(Misc.MemberToString("Selector", mSelector.ToString)))
			sb.AppendLine(Misc.Indent(Misc.MemberToString("VariableName", mVariableName.ToString)))
			sb.AppendLine(Misc.Indent("- Parameter:"))
			sb.AppendLine(misc.Indent(Misc.Indent(mParameter.ToString)))
			Return sb.ToString
		End Function
	End Class
End Namespace
