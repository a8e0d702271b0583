Namespace Risorse
'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("ConstDS"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class ConstDS
    Inherits Global.System.Data.DataSet
    
    Private tableOBIS As OBISDataTable
    
    Private tableAddressSize As AddressSizeDataTable
    
    Private tableReferencingType As ReferencingTypeDataTable
    
    Private tableClassID As ClassIDDataTable
    
    Private tableManagedClassID As ManagedClassIDDataTable
    
    Private tableDlmsDataType As DlmsDataTypeDataTable
    
    Private tableVarDataType As VarDataTypeDataTable
    
    Private tableAuthenticationType As AuthenticationTypeDataTable
    
    Private tableAttributesValue As AttributesValueDataTable
    
    Private tableUnitValue As UnitValueDataTable
    
    Private tableBaudrate As BaudrateDataTable
    
    Private tableStatusValues As StatusValuesDataTable
    
    Private tableDateFormat As DateFormatDataTable
    
    Private tableTimeFormat As TimeFormatDataTable
    
    Private tableTimeFormatShort As TimeFormatShortDataTable
    
    Private tableCsvDateTimeFormat As CsvDateTimeFormatDataTable
    
    Private tableDatetimeFormat As DatetimeFormatDataTable
    
    Private tableDateTimeFormatShort As DateTimeFormatShortDataTable
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("OBIS")) Is Nothing) Then
                MyBase.Tables.Add(New OBISDataTable(ds.Tables("OBIS")))
            End If
            If (Not (ds.Tables("AddressSize")) Is Nothing) Then
                MyBase.Tables.Add(New AddressSizeDataTable(ds.Tables("AddressSize")))
            End If
            If (Not (ds.Tables("ReferencingType")) Is Nothing) Then
                MyBase.Tables.Add(New ReferencingTypeDataTable(ds.Tables("ReferencingType")))
            End If
            If (Not (ds.Tables("ClassID")) Is Nothing) Then
                MyBase.Tables.Add(New ClassIDDataTable(ds.Tables("ClassID")))
            End If
            If (Not (ds.Tables("ManagedClassID")) Is Nothing) Then
                MyBase.Tables.Add(New ManagedClassIDDataTable(ds.Tables("ManagedClassID")))
            End If
            If (Not (ds.Tables("DlmsDataType")) Is Nothing) Then
                MyBase.Tables.Add(New DlmsDataTypeDataTable(ds.Tables("DlmsDataType")))
            End If
            If (Not (ds.Tables("VarDataType")) Is Nothing) Then
                MyBase.Tables.Add(New VarDataTypeDataTable(ds.Tables("VarDataType")))
            End If
            If (Not (ds.Tables("AuthenticationType")) Is Nothing) Then
                MyBase.Tables.Add(New AuthenticationTypeDataTable(ds.Tables("AuthenticationType")))
            End If
            If (Not (ds.Tables("AttributesValue")) Is Nothing) Then
                MyBase.Tables.Add(New AttributesValueDataTable(ds.Tables("AttributesValue")))
            End If
            If (Not (ds.Tables("UnitValue")) Is Nothing) Then
                MyBase.Tables.Add(New UnitValueDataTable(ds.Tables("UnitValue")))
            End If
            If (Not (ds.Tables("Baudrate")) Is Nothing) Then
                MyBase.Tables.Add(New BaudrateDataTable(ds.Tables("Baudrate")))
            End If
            If (Not (ds.Tables("StatusValues")) Is Nothing) Then
                MyBase.Tables.Add(New StatusValuesDataTable(ds.Tables("StatusValues")))
            End If
            If (Not (ds.Tables("DateFormat")) Is Nothing) Then
                MyBase.Tables.Add(New DateFormatDataTable(ds.Tables("DateFormat")))
            End If
            If (Not (ds.Tables("TimeFormat")) Is Nothing) Then
                MyBase.Tables.Add(New TimeFormatDataTable(ds.Tables("TimeFormat")))
            End If
            If (Not (ds.Tables("TimeFormatShort")) Is Nothing) Then
                MyBase.Tables.Add(New TimeFormatShortDataTable(ds.Tables("TimeFormatShort")))
            End If
            If (Not (ds.Tables("CsvDateTimeFormat")) Is Nothing) Then
                MyBase.Tables.Add(New CsvDateTimeFormatDataTable(ds.Tables("CsvDateTimeFormat")))
            End If
            If (Not (ds.Tables("DateTimeFormat")) Is Nothing) Then
                MyBase.Tables.Add(New DatetimeFormatDataTable(ds.Tables("DateTimeFormat")))
            End If
            If (Not (ds.Tables("DateTimeFormatShort")) Is Nothing) Then
                MyBase.Tables.Add(New DateTimeFormatShortDataTable(ds.Tables("DateTimeFormatShort")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property OBIS() As OBISDataTable
        Get
            Return Me.tableOBIS
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AddressSize() As AddressSizeDataTable
        Get
            Return Me.tableAddressSize
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ReferencingType() As ReferencingTypeDataTable
        Get
            Return Me.tableReferencingType
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ClassID() As ClassIDDataTable
        Get
            Return Me.tableClassID
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ManagedClassID() As ManagedClassIDDataTable
        Get
            Return Me.tableManagedClassID
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property DlmsDataType() As DlmsDataTypeDataTable
        Get
            Return Me.tableDlmsDataType
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property VarDataType() As VarDataTypeDataTable
        Get
            Return Me.tableVarDataType
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AuthenticationType() As AuthenticationTypeDataTable
        Get
            Return Me.tableAuthenticationType
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AttributesValue() As AttributesValueDataTable
        Get
            Return Me.tableAttributesValue
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property UnitValue() As UnitValueDataTable
        Get
            Return Me.tableUnitValue
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Baudrate() As BaudrateDataTable
        Get
            Return Me.tableBaudrate
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property StatusValues() As StatusValuesDataTable
        Get
            Return Me.tableStatusValues
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property DateFormat() As DateFormatDataTable
        Get
            Return Me.tableDateFormat
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property TimeFormat() As TimeFormatDataTable
        Get
            Return Me.tableTimeFormat
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property TimeFormatShort() As TimeFormatShortDataTable
        Get
            Return Me.tableTimeFormatShort
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property CsvDateTimeFormat() As CsvDateTimeFormatDataTable
        Get
            Return Me.tableCsvDateTimeFormat
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property DatetimeFormat() As DatetimeFormatDataTable
        Get
            Return Me.tableDatetimeFormat
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property DateTimeFormatShort() As DateTimeFormatShortDataTable
        Get
            Return Me.tableDateTimeFormatShort
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As ConstDS = CType(MyBase.Clone,ConstDS)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("OBIS")) Is Nothing) Then
                MyBase.Tables.Add(New OBISDataTable(ds.Tables("OBIS")))
            End If
            If (Not (ds.Tables("AddressSize")) Is Nothing) Then
                MyBase.Tables.Add(New AddressSizeDataTable(ds.Tables("AddressSize")))
            End If
            If (Not (ds.Tables("ReferencingType")) Is Nothing) Then
                MyBase.Tables.Add(New ReferencingTypeDataTable(ds.Tables("ReferencingType")))
            End If
            If (Not (ds.Tables("ClassID")) Is Nothing) Then
                MyBase.Tables.Add(New ClassIDDataTable(ds.Tables("ClassID")))
            End If
            If (Not (ds.Tables("ManagedClassID")) Is Nothing) Then
                MyBase.Tables.Add(New ManagedClassIDDataTable(ds.Tables("ManagedClassID")))
            End If
            If (Not (ds.Tables("DlmsDataType")) Is Nothing) Then
                MyBase.Tables.Add(New DlmsDataTypeDataTable(ds.Tables("DlmsDataType")))
            End If
            If (Not (ds.Tables("VarDataType")) Is Nothing) Then
                MyBase.Tables.Add(New VarDataTypeDataTable(ds.Tables("VarDataType")))
            End If
            If (Not (ds.Tables("AuthenticationType")) Is Nothing) Then
                MyBase.Tables.Add(New AuthenticationTypeDataTable(ds.Tables("AuthenticationType")))
            End If
            If (Not (ds.Tables("AttributesValue")) Is Nothing) Then
                MyBase.Tables.Add(New AttributesValueDataTable(ds.Tables("AttributesValue")))
            End If
            If (Not (ds.Tables("UnitValue")) Is Nothing) Then
                MyBase.Tables.Add(New UnitValueDataTable(ds.Tables("UnitValue")))
            End If
            If (Not (ds.Tables("Baudrate")) Is Nothing) Then
                MyBase.Tables.Add(New BaudrateDataTable(ds.Tables("Baudrate")))
            End If
            If (Not (ds.Tables("StatusValues")) Is Nothing) Then
                MyBase.Tables.Add(New StatusValuesDataTable(ds.Tables("StatusValues")))
            End If
            If (Not (ds.Tables("DateFormat")) Is Nothing) Then
                MyBase.Tables.Add(New DateFormatDataTable(ds.Tables("DateFormat")))
            End If
            If (Not (ds.Tables("TimeFormat")) Is Nothing) Then
                MyBase.Tables.Add(New TimeFormatDataTable(ds.Tables("TimeFormat")))
            End If
            If (Not (ds.Tables("TimeFormatShort")) Is Nothing) Then
                MyBase.Tables.Add(New TimeFormatShortDataTable(ds.Tables("TimeFormatShort")))
            End If
            If (Not (ds.Tables("CsvDateTimeFormat")) Is Nothing) Then
                MyBase.Tables.Add(New CsvDateTimeFormatDataTable(ds.Tables("CsvDateTimeFormat")))
            End If
            If (Not (ds.Tables("DateTimeFormat")) Is Nothing) Then
                MyBase.Tables.Add(New DatetimeFormatDataTable(ds.Tables("DateTimeFormat")))
            End If
            If (Not (ds.Tables("DateTimeFormatShort")) Is Nothing) Then
                MyBase.Tables.Add(New DateTimeFormatShortDataTable(ds.Tables("DateTimeFormatShort")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableOBIS = CType(MyBase.Tables("OBIS"),OBISDataTable)
        If (initTable = true) Then
            If (Not (Me.tableOBIS) Is Nothing) Then
                Me.tableOBIS.InitVars
            End If
        End If
        Me.tableAddressSize = CType(MyBase.Tables("AddressSize"),AddressSizeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAddressSize) Is Nothing) Then
                Me.tableAddressSize.InitVars
            End If
        End If
        Me.tableReferencingType = CType(MyBase.Tables("ReferencingType"),ReferencingTypeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableReferencingType) Is Nothing) Then
                Me.tableReferencingType.InitVars
            End If
        End If
        Me.tableClassID = CType(MyBase.Tables("ClassID"),ClassIDDataTable)
        If (initTable = true) Then
            If (Not (Me.tableClassID) Is Nothing) Then
                Me.tableClassID.InitVars
            End If
        End If
        Me.tableManagedClassID = CType(MyBase.Tables("ManagedClassID"),ManagedClassIDDataTable)
        If (initTable = true) Then
            If (Not (Me.tableManagedClassID) Is Nothing) Then
                Me.tableManagedClassID.InitVars
            End If
        End If
        Me.tableDlmsDataType = CType(MyBase.Tables("DlmsDataType"),DlmsDataTypeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDlmsDataType) Is Nothing) Then
                Me.tableDlmsDataType.InitVars
            End If
        End If
        Me.tableVarDataType = CType(MyBase.Tables("VarDataType"),VarDataTypeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableVarDataType) Is Nothing) Then
                Me.tableVarDataType.InitVars
            End If
        End If
        Me.tableAuthenticationType = CType(MyBase.Tables("AuthenticationType"),AuthenticationTypeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAuthenticationType) Is Nothing) Then
                Me.tableAuthenticationType.InitVars
            End If
        End If
        Me.tableAttributesValue = CType(MyBase.Tables("AttributesValue"),AttributesValueDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAttributesValue) Is Nothing) Then
                Me.tableAttributesValue.InitVars
            End If
        End If
        Me.tableUnitValue = CType(MyBase.Tables("UnitValue"),UnitValueDataTable)
        If (initTable = true) Then
            If (Not (Me.tableUnitValue) Is Nothing) Then
                Me.tableUnitValue.InitVars
            End If
        End If
        Me.tableBaudrate = CType(MyBase.Tables("Baudrate"),BaudrateDataTable)
        If (initTable = true) Then
            If (Not (Me.tableBaudrate) Is Nothing) Then
                Me.tableBaudrate.InitVars
            End If
        End If
        Me.tableStatusValues = CType(MyBase.Tables("StatusValues"),StatusValuesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableStatusValues) Is Nothing) Then
                Me.tableStatusValues.InitVars
            End If
        End If
        Me.tableDateFormat = CType(MyBase.Tables("DateFormat"),DateFormatDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDateFormat) Is Nothing) Then
                Me.tableDateFormat.InitVars
            End If
        End If
        Me.tableTimeFormat = CType(MyBase.Tables("TimeFormat"),TimeFormatDataTable)
        If (initTable = true) Then
            If (Not (Me.tableTimeFormat) Is Nothing) Then
                Me.tableTimeFormat.InitVars
            End If
        End If
        Me.tableTimeFormatShort = CType(MyBase.Tables("TimeFormatShort"),TimeFormatShortDataTable)
        If (initTable = true) Then
            If (Not (Me.tableTimeFormatShort) Is Nothing) Then
                Me.tableTimeFormatShort.InitVars
            End If
        End If
        Me.tableCsvDateTimeFormat = CType(MyBase.Tables("CsvDateTimeFormat"),CsvDateTimeFormatDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCsvDateTimeFormat) Is Nothing) Then
                Me.tableCsvDateTimeFormat.InitVars
            End If
        End If
        Me.tableDatetimeFormat = CType(MyBase.Tables("DateTimeFormat"),DatetimeFormatDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDatetimeFormat) Is Nothing) Then
                Me.tableDatetimeFormat.InitVars
            End If
        End If
        Me.tableDateTimeFormatShort = CType(MyBase.Tables("DateTimeFormatShort"),DateTimeFormatShortDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDateTimeFormatShort) Is Nothing) Then
                Me.tableDateTimeFormatShort.InitVars
            End If
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "ConstDS"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/ConstDS.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableOBIS = New OBISDataTable()
        MyBase.Tables.Add(Me.tableOBIS)
        Me.tableAddressSize = New AddressSizeDataTable()
        MyBase.Tables.Add(Me.tableAddressSize)
        Me.tableReferencingType = New ReferencingTypeDataTable()
        MyBase.Tables.Add(Me.tableReferencingType)
        Me.tableClassID = New ClassIDDataTable()
        MyBase.Tables.Add(Me.tableClassID)
        Me.tableManagedClassID = New ManagedClassIDDataTable()
        MyBase.Tables.Add(Me.tableManagedClassID)
        Me.tableDlmsDataType = New DlmsDataTypeDataTable()
        MyBase.Tables.Add(Me.tableDlmsDataType)
        Me.tableVarDataType = New VarDataTypeDataTable()
        MyBase.Tables.Add(Me.tableVarDataType)
        Me.tableAuthenticationType = New AuthenticationTypeDataTable()
        MyBase.Tables.Add(Me.tableAuthenticationType)
        Me.tableAttributesValue = New AttributesValueDataTable()
        MyBase.Tables.Add(Me.tableAttributesValue)
        Me.tableUnitValue = New UnitValueDataTable()
        MyBase.Tables.Add(Me.tableUnitValue)
        Me.tableBaudrate = New BaudrateDataTable()
        MyBase.Tables.Add(Me.tableBaudrate)
        Me.tableStatusValues = New StatusValuesDataTable()
        MyBase.Tables.Add(Me.tableStatusValues)
        Me.tableDateFormat = New DateFormatDataTable()
        MyBase.Tables.Add(Me.tableDateFormat)
        Me.tableTimeFormat = New TimeFormatDataTable()
        MyBase.Tables.Add(Me.tableTimeFormat)
        Me.tableTimeFormatShort = New TimeFormatShortDataTable()
        MyBase.Tables.Add(Me.tableTimeFormatShort)
        Me.tableCsvDateTimeFormat = New CsvDateTimeFormatDataTable()
        MyBase.Tables.Add(Me.tableCsvDateTimeFormat)
        Me.tableDatetimeFormat = New DatetimeFormatDataTable()
        MyBase.Tables.Add(Me.tableDatetimeFormat)
        Me.tableDateTimeFormatShort = New DateTimeFormatShortDataTable()
        MyBase.Tables.Add(Me.tableDateTimeFormatShort)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
    Private Function ShouldSerializeOBIS() As Boolean
        Return false
    End Function
    
End Class
End Namespace
