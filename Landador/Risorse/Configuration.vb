' Holds two typed datasets of meter constants and exposes their tables. Both are empty after
' construction. Load fills them from XML strings kept in resources, replacing any earlier rows,
' and then reloads the framework's own constant tables. The two shared lookup helpers work on any
' DataTable whose first column is an integer ID and whose second column is a name.
Imports Landador.Driver
Imports Landador.Data
Namespace Risorse

	Public Class Configuration

		Private ReadOnly mConstants As ConstDS
		Private ReadOnly mConstantsLoc As Landador.Config.ConstLocDS

		''' <summary>
		''' Only creates empty datasets; no table has rows until Load is called.
		''' </summary>
		Public Sub New()
			mConstants = New ConstDS
			mConstantsLoc = New Landador.Config.ConstLocDS
		End Sub

		Public Sub Load()
			Dim str As New IO.StringReader(Landador.Config.Res.Constant)
			' Clearing first makes a repeated Load replace the rows instead of adding to them.
			mConstants.Clear()
			mConstants.ReadXml(str)
			str.Close()

			str = New IO.StringReader(Landador.Config.Res.ConstantLoc)
			mConstantsLoc.Clear()
			mConstantsLoc.ReadXml(str)
			str.Close()

			' Runs after both datasets are read, so one Load call also refreshes the framework's
			' date and time format table.
			Landador.UtilityConfig.Config.Load()
		End Sub


		Public ReadOnly Property Constants() As ConstDS
			Get
				Return mConstants
			End Get
		End Property

		Public ReadOnly Property ConstantsLoc() As Landador.Config.ConstLocDS
			Get
				Return mConstantsLoc
			End Get
		End Property

#Region " ---------- const ----------- "

		Public ReadOnly Property Baudrate() As ConstDS.BaudrateDataTable
			Get
				Return mConstants.Baudrate
			End Get
		End Property

		Public ReadOnly Property Obis() As ConstDS.OBISDataTable
			Get
				Return mConstants.OBIS
			End Get
		End Property

		Public ReadOnly Property AddressSize() As ConstDS.AddressSizeDataTable
			Get
				Return mConstants.AddressSize
			End Get
		End Property

		Public ReadOnly Property ClassID() As ConstDS.ClassIDDataTable
			Get
				Return mConstants.ClassID
			End Get
		End Property

		Public ReadOnly Property ManagedClassID() As ConstDS.ManagedClassIDDataTable
			Get
				Return mConstants.ManagedClassID
			End Get
		End Property

		Public ReadOnly Property ReferencingType() As ConstDS.ReferencingTypeDataTable
			Get
				Return mConstants.ReferencingType
			End Get
		End Property

		Public ReadOnly Property AuthenticationType() As ConstDS.AuthenticationTypeDataTable
			Get
				Return mConstants.AuthenticationType
			End Get
		End Property

		Public ReadOnly Property UnitValue() As ConstDS.UnitValueDataTable
			Get
				Return mConstants.UnitValue
			End Get
		End Property

		Public ReadOnly Property VarDataType() As ConstDS.VarDataTypeDataTable
			Get
				Return mConstants.VarDataType
			End Get
		End Property

		Public ReadOnly Property DlmsDataType() As ConstDS.DlmsDataTypeDataTable
			Get
				Return mConstants.DlmsDataType
			End Get
		End Property

		Public ReadOnly Property AttributesValue() As ConstDS.AttributesValueDataTable
			Get
				Return mConstants.AttributesValue
			End Get
		End Property


		Public ReadOnly Property Parity() As Landador.Config.ConstLocDS.ParityDataTable
			Get
				Return mConstantsLoc.Parity
			End Get
		End Property

		Public ReadOnly Property TipoConnessione() As Landador.Config.ConstLocDS.TipoConnessioneDataTable
			Get
				Return mConstantsLoc.TipoConnessione
			End Get
		End Property

		Public ReadOnly Property MeterType() As Landador.Config.ConstLocDS.MeterTypeDataTable
			Get
				Return mConstantsLoc.MeterType
			End Get
		End Property

		Public ReadOnly Property SecurityDlms() As Landador.Config.ConstLocDS.SecurityDlmsDataTable
			Get
				Return mConstantsLoc.SecurityDlms
			End Get
		End Property


		''' <summary>
		''' Scans AttributesValue in table order and collects the AttributeID of each row for the
		''' given class; duplicates are kept, and a class with no rows gives an empty list.
		''' </summary>
		Public Function GetClassAttributes(ByVal classID As Integer) As List(Of SByte)
			Dim ris As New List(Of SByte)
			For Each a As ConstDS.AttributesValueRow In mConstants.AttributesValue
				If a.ClassID = classID Then ris.Add(a.AttributeID)
			Next
			Return ris
		End Function

		Public Shared Function GetNomeFromID(ByVal dt As System.Data.DataTable, ByVal ID As Integer) As String
			' The filter compares the first column with the ID, e.g. "ID=3"; the first matching
			' row's second column is returned as text, or an empty string when nothing matches.
			Dim r() As System.Data.DataRow = dt.Select(dt.Columns(0).ColumnName & "=" & ID)
			If r.Length = 0 Then Return String.Empty
			Return r(0).Item(1).ToString
		End Function

		Public Shared Function GetIDFromNome(ByVal dt As System.Data.DataTable, ByVal name As String) As Integer
			' Single quotes are doubled so the name stays one literal: it's becomes Name='it''s'.
			Dim r() As System.Data.DataRow = dt.Select(dt.Columns(1).ColumnName & "='" & Replace(name, "'", "''") & "'")
			' Callers cannot tell this -1 apart from a row whose ID is really -1.
			If r.Length = 0 Then Return -1
			Return CInt(r(0).Item(0))
		End Function

#End Region

	End Class

End Namespace
