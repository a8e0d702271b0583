' Parses and serialises the bodies of get requests and responses, block-transfer results, method
' descriptors and length-prefixed lists for the Cosem driver. Each type has three parts: a
' constructor that reads its fields from a List(Of Byte) shared with its parent, a Bytes property
' that writes the fields back in the same order, and a ToString for indented text dumps. Lists
' carry a variable-length unsigned count followed by their elements. Choice types carry a leading
' tag byte that selects which field follows. Nesting runs GetResponseNormal → GetDataResult,
' GetResponseWithList → ListOfGetDataResult, and GetResponseWithDataBlock → DataBlockG →
' DataBlockGResult, and every constructor must read its fields in wire order because all of them
' parse from one list.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports Landador.Driver.CosemIC
Imports Landador.Extensions

Namespace Driver.Cosem
''' <summary>
''' Counted sequence of Data values. On the wire it is a variable-length unsigned count followed by
''' that many element encodings placed back to back. The other ListOf classes below use the same
''' layout and differ only in element type.
''' </summary>
Class ListOfData
    ''' <summary>
    ''' Elements hands out this same list, so callers add or remove entries in place, and the next
    ''' read of Bytes or ToString uses the new count.
    ''' </summary>
    Protected mElements As List(Of Data)
    Public Sub New()
        mElements = New List(Of Data)()
    End Sub
    ''' <summary>
    ''' Reads the count prefix first and then builds that many elements, passing the same list to
    ''' each one so each element starts where the previous parse stopped. A count of zero yields an
    ''' empty list and reads nothing past the prefix.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim lenght As Integer = Misc.DecodeVarLengthUnsignedInteger(bytes)
        mElements.Clear()
        For i As Integer = 0 To lenght - 1
            mElements.Add(New Data(bytes))
        Next i
    End Sub
    Public ReadOnly Property Elements() As List(Of Data)
        Get
            Return mElements
        End Get
    End Property
    ''' <summary>
    ''' Builds a new byte list on every read: the count prefix from mElements.Count, then each
    ''' element's Bytes in list order, which mirrors the parsing constructor. For three elements the
    ''' output is the encoded count 3 followed by the three element encodings.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            With lst
                .AddRange(Landador.Driver.Cosem.Misc.EncodeVarLengthUnsignedInteger(mElements.Count))
                For i As Integer = 0 To mElements.Count - 1
                    .AddRange(mElements(i).Bytes)
                Next i
            End With
            Return lst
        End Get
    End Property
    ''' <summary>
    ''' Prints a header with the element count, then a one-based numbered label and an indented
    ''' block for each element.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine("ListOfData: " & mElements.Count & Landador.Risorse.TestiApp.Elements)
        Dim i As Integer
        ' Every element except the last is written with AppendLine. The last one is handled after
        ' the loop with Append, so the text has no trailing line break. When the loop ends, i
        ' holds Count - 1. For 3 elements the body runs for i = 0 and 1 and exits with i = 2. For
        ' 1 element the body never runs and i stays 0, so the label reads Element 1.
        For i = 0 To mElements.Count - 2
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        Next i
        ' Keeps an empty list from indexing mElements(0); with zero elements only the header line
        ' is returned.
        If mElements.Count > 0 Then
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.Append(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        End If
        Return strVal.ToString()
    End Function
End Class
''' <summary>
''' Count-prefixed list of DataAccessResult values, encoded, parsed and printed exactly like
''' ListOfData.
''' </summary>
Class ListOfDataAccessResult
    Protected mElements As List(Of DataAccessResult)
    Public Sub New()
        mElements = New List(Of DataAccessResult)()
    End Sub
    ''' <summary>
    ''' The count is read before any element, matching the order Bytes writes. Each element is then
    ''' parsed in turn from the shared list.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim lenght As Integer = Landador.Driver.Cosem.Misc.DecodeVarLengthUnsignedInteger(bytes)
        mElements.Clear()
        For i As Integer = 0 To lenght - 1
            mElements.Add(New DataAccessResult(bytes))
        Next i
    End Sub
    Public ReadOnly Property Elements() As List(Of DataAccessResult)
        Get
            Return mElements
        End Get
    End Property
    ''' <summary>
    ''' Count prefix first, then each element's encoding in list order.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            With lst
                .AddRange(Landador.Driver.Cosem.Misc.EncodeVarLengthUnsignedInteger(mElements.Count))
                For i As Integer = 0 To mElements.Count - 1
                    .AddRange(mElements(i).Bytes)
                Next i
            End With
            Return lst
        End Get
    End Property
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine("ListOfDataAccessResult: " & mElements.Count & Landador.Risorse.TestiApp.Elements)
        Dim i As Integer
        ' Same last-element handling as ListOfData: i is Count - 1 after the loop, and the final
        ' element is appended without a trailing line break.
        For i = 0 To mElements.Count - 2
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        Next i
        If mElements.Count > 0 Then
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.Append(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        End If
        Return strVal.ToString()
    End Function
End Class
''' <summary>
''' Count-prefixed list of GetDataResult choices. GetResponseWithList uses it as its result.
''' </summary>
Class ListOfGetDataResult
    Protected mElements As List(Of GetDataResult)
    Public Sub New()
        mElements = New List(Of GetDataResult)()
    End Sub
    ''' <summary>
    ''' Each GetDataResult reads its own tag byte and then the branch that tag selects. Entries of
    ''' different kinds can therefore follow one another in the same buffer, each one
    ''' self-describing.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim lenght As Integer = Misc.DecodeVarLengthUnsignedInteger(bytes)
        mElements.Clear()
        For i As Integer = 0 To lenght - 1
            mElements.Add(New GetDataResult(bytes))
        Next i
    End Sub
    Public ReadOnly Property Elements() As List(Of GetDataResult)
        Get
            Return mElements
        End Get
    End Property
    ''' <summary>
    ''' The count is taken from mElements.Count at the moment of the read, so entries added through
    ''' Elements are included.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            With lst
                .AddRange(Landador.Driver.Cosem.Misc.EncodeVarLengthUnsignedInteger(mElements.Count))
                For i As Integer = 0 To mElements.Count - 1
                    .AddRange(mElements(i).Bytes)
                Next i
            End With
            Return lst
        End Get
    End Property
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine("ListOfGetDataResult: " & mElements.Count & Landador.Risorse.TestiApp.Elements)
        Dim i As Integer
        ' Every entry but the last ends with a line break; the last is added after the loop, using
        ' the i the loop leaves behind.
        For i = 0 To mElements.Count - 2
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        Next i
        If mElements.Count > 0 Then
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.Append(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        End If
        Return strVal.ToString()
    End Function
End Class
''' <summary>
''' One block of a block transfer, carried inside GetResponseWithDataBlock. It holds a last-block
''' flag, a block number and a DataBlockGResult that contains either raw data or an access result.
''' </summary>
Class DataBlockG
    Inherits SubPDU
    Private mBlockNumber As TypeUnsigned32
    Private mLastBlock As TypeBoolean
    Private mResult As DataBlockGResult
    Public Property BlockNumber() As TypeUnsigned32
        Get
            Return mBlockNumber
        End Get
        Set(ByVal value As TypeUnsigned32)
            mBlockNumber = value

        End Set
    End Property
    Public Property LastBlock() As TypeBoolean
        Get
            Return mLastBlock
        End Get
        Set(ByVal value As TypeBoolean)
            mLastBlock = value

        End Set
    End Property
    Public Property Result() As DataBlockGResult
        Get
            Return mResult
        End Get
        Set(ByVal value As DataBlockGResult)
            mResult = value

        End Set
    End Property
    Public Sub New()
        MyBase.New(SubPduType.DataBlockG)
    End Sub
    ''' <summary>
    ''' Reads in wire order: LastBlock, then BlockNumber, then Result. All three parse from the same
    ''' list, so reordering these lines would read each field from the wrong bytes.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mLastBlock = New TypeBoolean(bytes)
        mBlockNumber = New TypeUnsigned32(bytes)
        mResult = New DataBlockGResult(bytes)
    End Sub
    ''' <summary>
    ''' Writes in the same order the constructor reads. The parameterless constructor leaves all
    ''' three fields Nothing, so each must be set before Bytes is read.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            With lst
                .AddRange(mLastBlock.Bytes)
                .AddRange(mBlockNumber.Bytes)
                .AddRange(mResult.Bytes)

            End With
            Return lst
        End Get
    End Property
    ''' <summary>
    ''' Display order differs from wire order: BlockNumber is printed before LastBlock.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.BlockNumber, mBlockNumber))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString("LastBlock", mLastBlock))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString("Result", mResult))

        Return strVal.ToString()
    End Function

    ''' <summary>
    ''' No single value is returned for this type; its content is reached only through the typed
    ''' properties.
    ''' </summary>
    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function

End Class
''' <summary>
''' Choice type whose leading tag byte selects whether the payload is an OctetString of raw block
''' data or a DataAccessResult.
''' </summary>
Class DataBlockGResult
    Inherits SubPDU
    ''' <summary>
    ''' Tag values as they appear on the wire: RowData is 0, and DataAccessResult takes the next
    ''' value, 1.
    ''' </summary>
    Enum DataBlockGResultType As Byte
        RowData = 0
        DataAccessResult
    End Enum
    ''' <summary>
    ''' Parsing fills only the field that matches mType; the other field stays Nothing.
    ''' </summary>
    Private mType As DataBlockGResultType
    Private mRowData As OctetString
    Private mDataAccessResult As DataAccessResult


    Public Property Type() As DataBlockGResultType
        Get
            Return mType
        End Get
        Set(ByVal value As DataBlockGResultType)
            mType = value

        End Set
    End Property
    Public Property DataAccessResult() As DataAccessResult
        Get
            Return mDataAccessResult
        End Get
        Set(ByVal value As DataAccessResult)
            mDataAccessResult = value

        End Set
    End Property
    Public Property RowData() As OctetString
        Get
            Return mRowData
        End Get
        Set(ByVal value As OctetString)
            mRowData = value

        End Set
    End Property
    Public Sub New()
        MyBase.New(SubPduType.DataBlockGResult)
    End Sub
    ''' <summary>
    ''' Takes the tag from the front of the list and removes it before validating it. On an unknown
    ''' tag the byte is already gone from the caller's list when PduException is thrown. Example: a
    ''' buffer starting with 1 sets Type to DataAccessResult and parses the remaining bytes as a
    ''' DataAccessResult; a buffer starting with 7 throws. An empty list fails at bytes(0).
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim m As Byte = bytes(0)
        bytes.RemoveAt(0)
        ' Enum.IsDefined accepts the raw Byte here because the enum's underlying type is also
        ' Byte. A value of another integral type would make IsDefined throw instead of returning
        ' False.
        If [Enum].IsDefined(GetType(DataBlockGResultType), m) Then
            mType = CType(m, DataBlockGResultType)
            Select Case mType
                Case DataBlockGResultType.RowData
                    mRowData = New Landador.Driver.Cosem.OctetString(bytes)
                    Exit Select
                Case DataBlockGResultType.DataAccessResult
                    mDataAccessResult = New DataAccessResult(bytes)
                    Exit Select
            End Select
        Else
            Throw New PduException("DataBlockGResult: Illegal value - found " & m.ToString())
        End If
    End Sub
    ''' <summary>
    ''' Writes the tag byte from Type and then only the payload field for that tag. Setting Type
    ''' without setting the matching property leaves this branch reading a field that is Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            lst.Add(CByte(mType))
            Select Case mType
                Case DataBlockGResultType.RowData
                    lst.AddRange(mRowData.Bytes)
                    Exit Select
                Case DataBlockGResultType.DataAccessResult
                    lst.AddRange(mDataAccessResult.Bytes)
                    Exit Select
            End Select
            Return lst
        End Get
    End Property
    ''' <summary>
    ''' Raw data is printed bare, while an access result is wrapped in a labelled member line.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        Select Case mType
            Case DataBlockGResultType.RowData
                strVal.Append(mRowData.ToString())
                Exit Select
            Case DataBlockGResultType.DataAccessResult
                strVal.Append(Landador.Driver.Cosem.Misc.MemberToString("DataAccessResult", mDataAccessResult.ToString()))

                Exit Select
        End Select
        Return strVal.ToString()
    End Function

    ''' <summary>
    ''' Returns Nothing; the tag and payload are read through Type, RowData and DataAccessResult.
    ''' </summary>
    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
''' <summary>
''' Choice between a Data value (tag 0) and a DataAccessResult (tag 1). It has the same tag layout
''' and validation as DataBlockGResult, but its error message comes from the localised resource
''' text.
''' </summary>
Class GetDataResult
    Inherits SubPDU
    Enum GetDataResultType As Byte
        Data = 0
        DataAccessResult
    End Enum
    Private mType As GetDataResultType
    Private mData As Data
    Private mDataAccessResult As DataAccessResult


    Public Sub New()
        MyBase.New(SubPduType.GetDataResult)
    End Sub
    ''' <summary>
    ''' Removes the tag byte, validates it against the enum, then parses only the selected branch
    ''' from the rest of the list. Example: a leading 0 parses a Data, and an undefined tag throws
    ''' PduException after the byte has been removed.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim m As Byte = bytes(0)
        bytes.RemoveAt(0)
        If [Enum].IsDefined(GetType(GetDataResultType), m) Then
            mType = CType(m, GetDataResultType)
            Select Case mType
                Case GetDataResultType.Data
                    mData = New Data(bytes)
                    Exit Select
                Case GetDataResultType.DataAccessResult
                    mDataAccessResult = New DataAccessResult(bytes)
                    Exit Select
            End Select
        Else
            Throw New PduException(Me, Landador.Risorse.TestiApp.IllegalValueFound.FormatWith(m.ToString()))
        End If
    End Sub
    Public Property Type() As GetDataResultType
        Get
            Return mType
        End Get
        Set(ByVal value As GetDataResultType)
            mType = value

        End Set
    End Property
    Public Property DataAccessResult() As DataAccessResult
        Get
            Return mDataAccessResult
        End Get
        Set(ByVal value As DataAccessResult)
            mDataAccessResult = value

        End Set
    End Property
    Public Property Data() As Data
        Get
            Return mData
        End Get
        Set(ByVal value As Data)
            mData = value

        End Set
    End Property
    ''' <summary>
    ''' The tag comes first, then the payload selected by Type. Only the property matching Type is
    ''' written, so that property must be set.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            lst.Add(CByte(mType))
            Select Case mType
                Case GetDataResultType.Data
                    lst.AddRange(mData.Bytes)
                    Exit Select
                Case GetDataResultType.DataAccessResult
                    lst.AddRange(mDataAccessResult.Bytes)
                    Exit Select
            End Select
            Return lst
        End Get
    End Property
    ''' <summary>
    ''' Each branch writes a heading line through AddTrattino and then the indented member. Unlike
    ''' DataBlockGResult, both branches end with a line break.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        Select Case mType
            Case GetDataResultType.Data
                strVal.AppendLine(Landador.Driver.Cosem.Misc.AddTrattino("Data:"))
                strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(Landador.Driver.Cosem.Misc.MemberToString(mData)))
                Exit Select
            Case GetDataResultType.DataAccessResult
                strVal.AppendLine(Landador.Driver.Cosem.Misc.AddTrattino("DataAccessResult:"))
                strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(Landador.Driver.Cosem.Misc.MemberToString(mDataAccessResult)))

                Exit Select
        End Select

        Return strVal.ToString()
    End Function

    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
''' <summary>
''' Request body carrying an invoke-id/priority value and a block number of the same TypeUnsigned32
''' kind as DataBlockG's block number. It is parsed and written in that order.
''' </summary>
Class GetRequestNext
    Inherits SubPDU
    Private mInvokeIdAndPriority As InvokeIdAndPriority
    Private mBlockNumber As TypeUnsigned32
    Public Property InvokeIdAndPriority() As InvokeIdAndPriority
        Get
            Return mInvokeIdAndPriority
        End Get
        Set(ByVal value As InvokeIdAndPriority)
            mInvokeIdAndPriority = value

        End Set
    End Property
    Public Property BlockNumber() As TypeUnsigned32
        Get
            Return mBlockNumber
        End Get
        Set(ByVal value As TypeUnsigned32)
            mBlockNumber = value

        End Set
    End Property
    Public Sub New()
        MyBase.New(SubPduType.GetRequestNext)
    End Sub
    ''' <summary>
    ''' Invoke id first, then block number; this is the same order Bytes writes.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mInvokeIdAndPriority = New Landador.Driver.Cosem.InvokeIdAndPriority(bytes)
        mBlockNumber = New TypeUnsigned32(bytes)
    End Sub
    ''' <summary>
    ''' Both fields must be set; a new instance built with the parameterless constructor has
    ''' neither.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            lst.AddRange(mInvokeIdAndPriority.Bytes)
            lst.AddRange(mBlockNumber.Bytes)
            Return lst
        End Get
    End Property
    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.BlockNumber, mBlockNumber))
        Return strVal.ToString()

    End Function

End Class
''' <summary>
''' Request body made of an invoke id followed by a count-prefixed list of attribute descriptors
''' with selection.
''' </summary>
Class GetRequestWithList
    Inherits SubPDU
    Private mInvokeIdAndPriority As InvokeIdAndPriority
    Private mAttributeDescriptorList As ListOfAttributeDescriptorWithSelection
    Public Property InvokeIdAndPriority() As InvokeIdAndPriority
        Get
            Return mInvokeIdAndPriority
        End Get
        Set(ByVal value As InvokeIdAndPriority)
            mInvokeIdAndPriority = value

        End Set
    End Property
    Public Property AttributeDescriptorList() As ListOfAttributeDescriptorWithSelection
        Get
            Return mAttributeDescriptorList
        End Get
        Set(ByVal value As ListOfAttributeDescriptorWithSelection)
            mAttributeDescriptorList = value

        End Set
    End Property
    Public Sub New()
        MyBase.New(SubPduType.GetRequestWithList)
    End Sub
    ''' <summary>
    ''' The list reads its own count prefix from the shared list right after the invoke id.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mInvokeIdAndPriority = New Landador.Driver.Cosem.InvokeIdAndPriority(bytes)
        mAttributeDescriptorList = New ListOfAttributeDescriptorWithSelection(bytes)
    End Sub
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            lst.AddRange(mInvokeIdAndPriority.Bytes)
            lst.AddRange(mAttributeDescriptorList.Bytes)
            Return lst
        End Get
    End Property
    ''' <summary>
    ''' The list's ToString supplies its own element count and numbered entries.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString("AttributeDescriptorList", mAttributeDescriptorList))

        Return strVal.ToString()
    End Function

    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
''' <summary>
''' Response body holding a single result: the invoke id, then a GetDataResult whose tag byte says
''' whether data or an access result follows.
''' </summary>
Class GetResponseNormal
    Inherits SubPDU
    Private mInvokeIdAndPriority As InvokeIdAndPriority
    Private mResult As GetDataResult
    Public Property InvokeIdAndPriority() As InvokeIdAndPriority
        Get
            Return mInvokeIdAndPriority
        End Get
        Set(ByVal value As InvokeIdAndPriority)
            mInvokeIdAndPriority = value

        End Set
    End Property
    Public Property Result() As GetDataResult
        Get
            Return mResult
        End Get
        Set(ByVal value As GetDataResult)
            mResult = value

        End Set
    End Property
    Public Sub New()
        MyBase.New(SubPduType.GetResponseNormal)
    End Sub
    ''' <summary>
    ''' Invoke id first, then the tagged result; the result constructor consumes the tag byte and
    ''' its payload.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mInvokeIdAndPriority = New Landador.Driver.Cosem.InvokeIdAndPriority(bytes)
        mResult = New GetDataResult(bytes)
    End Sub
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            lst.AddRange(mInvokeIdAndPriority.Bytes)
            lst.AddRange(mResult.Bytes)


            Return lst
        End Get
    End Property
    ''' <summary>
    ''' The result gets a heading of its own, and its text is indented beneath it rather than passed
    ''' through MemberToString.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.AddTrattino(Landador.Risorse.TestiApp.Result))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(mResult.ToString()))

        Return strVal.ToString()
    End Function

    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
''' <summary>
''' Response body holding the invoke id followed by one DataBlockG block.
''' </summary>
Class GetResponseWithDataBlock
    Inherits SubPDU
    Private mInvokeIdAndPriority As InvokeIdAndPriority
    Private mResult As DataBlockG
    Public Property InvokeIdAndPriority() As InvokeIdAndPriority
        Get
            Return mInvokeIdAndPriority
        End Get
        Set(ByVal value As InvokeIdAndPriority)
            mInvokeIdAndPriority = value

        End Set
    End Property
    Public Property Result() As DataBlockG
        Get
            Return mResult
        End Get
        Set(ByVal value As DataBlockG)
            mResult = value

        End Set
    End Property
    Public Sub New()
        MyBase.New(SubPduType.GetResponseWithDataBlock)
    End Sub

    ''' <summary>
    ''' After the invoke id, DataBlockG reads the last-block flag, the block number and the tagged
    ''' block result from the same list.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mInvokeIdAndPriority = New Landador.Driver.Cosem.InvokeIdAndPriority(bytes)
        mResult = New DataBlockG(bytes)
    End Sub
    ''' <summary>
    ''' Concatenates the invoke id bytes and the block's full encoding, which itself writes flag,
    ''' number and result in that order.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            lst.AddRange(mInvokeIdAndPriority.Bytes)
            lst.AddRange(mResult.Bytes)


            Return lst
        End Get
    End Property
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Result, mResult))

        Return strVal.ToString()
    End Function

    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
''' <summary>
''' Response body holding the invoke id followed by a count-prefixed list of GetDataResult choices.
''' </summary>
Class GetResponseWithList
    Inherits SubPDU
    Private mInvokeIdAndPriority As InvokeIdAndPriority
    Private mResult As ListOfGetDataResult
    Public Property InvokeIdAndPriority() As InvokeIdAndPriority
        Get
            Return mInvokeIdAndPriority
        End Get
        Set(ByVal value As InvokeIdAndPriority)
            mInvokeIdAndPriority = value

        End Set
    End Property
    Public Property Result() As ListOfGetDataResult
        Get
            Return mResult
        End Get
        Set(ByVal value As ListOfGetDataResult)
            mResult = value

        End Set
    End Property
    Public Sub New()
        MyBase.New(SubPduType.GetResponseWithList)
    End Sub
    ''' <summary>
    ''' The list reads its count, then each tagged result in turn, from the bytes that follow the
    ''' invoke id.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mInvokeIdAndPriority = New Landador.Driver.Cosem.InvokeIdAndPriority(bytes)
        mResult = New ListOfGetDataResult(bytes)
    End Sub
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            lst.AddRange(mInvokeIdAndPriority.Bytes)
            lst.AddRange(mResult.Bytes)


            Return lst
        End Get
    End Property
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Result, mResult))

        Return strVal.ToString()
    End Function

    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function
End Class
''' <summary>
''' Count-prefixed list of AttributeDescriptorWithSelection values. GetRequestWithList uses it as
''' its descriptor list.
''' </summary>
Class ListOfAttributeDescriptorWithSelection
    Protected mElements As List(Of AttributeDescriptorWithSelection)
    Public Sub New()
        mElements = New List(Of AttributeDescriptorWithSelection)()
    End Sub
    ''' <summary>
    ''' The count prefix is followed by exactly that many descriptors; with a count of zero nothing
    ''' further is read.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim lenght As Integer = Landador.Driver.Cosem.Misc.DecodeVarLengthUnsignedInteger(bytes)
        mElements.Clear()
        For i As Integer = 0 To lenght - 1
            mElements.Add(New AttributeDescriptorWithSelection(bytes))
        Next i
    End Sub
    Public ReadOnly Property Elements() As List(Of AttributeDescriptorWithSelection)
        Get
            Return mElements
        End Get
    End Property
    ''' <summary>
    ''' Count prefix from the current element count, then each descriptor's encoding in list order.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            With lst
                .AddRange(Landador.Driver.Cosem.Misc.EncodeVarLengthUnsignedInteger(mElements.Count))
                For i As Integer = 0 To mElements.Count - 1
                    .AddRange(mElements(i).Bytes)
                Next i
            End With
            Return lst
        End Get
    End Property
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine("ListOfAttributeDescriptorWithSelection: " & mElements.Count & Landador.Risorse.TestiApp.Elements)
        Dim i As Integer
        For i = 0 To mElements.Count - 2
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        Next i
        If mElements.Count > 0 Then
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.Append(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        End If
        Return strVal.ToString()
    End Function
End Class
''' <summary>
''' Count-prefixed list of MethodDescriptor values, with the same layout and text format as the
''' other lists here.
''' </summary>
Class ListOfMethodDescriptor
    Protected mElements As List(Of MethodDescriptor)
    Public Sub New()
        mElements = New List(Of MethodDescriptor)()
    End Sub
    ''' <summary>
    ''' Each MethodDescriptor reads class id, instance id and method id from the shared list, one
    ''' descriptor after another.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim lenght As Integer = Landador.Driver.Cosem.Misc.DecodeVarLengthUnsignedInteger(bytes)
        mElements.Clear()
        For i As Integer = 0 To lenght - 1
            mElements.Add(New MethodDescriptor(bytes))
        Next i
    End Sub
    Public ReadOnly Property Elements() As List(Of MethodDescriptor)
        Get
            Return mElements
        End Get
    End Property
    ''' <summary>
    ''' Writes the count, then each descriptor's three identifiers in list order.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            With lst
                .AddRange(Landador.Driver.Cosem.Misc.EncodeVarLengthUnsignedInteger(mElements.Count))
                For i As Integer = 0 To mElements.Count - 1
                    .AddRange(mElements(i).Bytes)
                Next i
            End With
            Return lst
        End Get
    End Property
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine("ListOfMethodDescriptor: " & mElements.Count & Landador.Risorse.TestiApp.Elements)
        Dim i As Integer
        For i = 0 To mElements.Count - 2
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        Next i
        If mElements.Count > 0 Then
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.Append(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        End If
        Return strVal.ToString()
    End Function
End Class
''' <summary>
''' Count-prefixed list of SingleActionResponse values, with the same layout and text format as the
''' other lists here.
''' </summary>
Class ListOfSingleActionResponse
    Protected mElements As List(Of SingleActionResponse)
    Public Sub New()
        mElements = New List(Of SingleActionResponse)()
    End Sub
    ''' <summary>
    ''' The count is read first, then each SingleActionResponse is parsed in sequence from the same
    ''' list.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim lenght As Integer = Landador.Driver.Cosem.Misc.DecodeVarLengthUnsignedInteger(bytes)
        mElements.Clear()
        For i As Integer = 0 To lenght - 1
            mElements.Add(New SingleActionResponse(bytes))
        Next i
    End Sub
    Public ReadOnly Property Elements() As List(Of SingleActionResponse)
        Get
            Return mElements
        End Get
    End Property
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim lst As New List(Of Byte)()
            With lst
                .AddRange(Landador.Driver.Cosem.Misc.EncodeVarLengthUnsignedInteger(mElements.Count))
                For i As Integer = 0 To mElements.Count - 1
                    .AddRange(mElements(i).Bytes)
                Next i
            End With
            Return lst
        End Get
    End Property
    ''' <summary>
    ''' Header with the count, then numbered, indented entries; the last entry carries no trailing
    ''' line break.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strVal As New System.Text.StringBuilder()
        strVal.AppendLine("ListOfSingleActionResponse: " & mElements.Count & Landador.Risorse.TestiApp.Elements)
        Dim i As Integer
        For i = 0 To mElements.Count - 2
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        Next i
        If mElements.Count > 0 Then
            strVal.AppendLine(Landador.Driver.Cosem.Misc.MemberToString(Landador.Risorse.TestiApp.Element, (i + 1)))
            strVal.Append(Landador.Driver.Cosem.Misc.Indent(mElements(i).ToString()))
        End If
        Return strVal.ToString()
    End Function
End Class
''' <summary>
''' Identifies a method by class id, instance id and method id. They are encoded in that order and
''' back to back, with no count or tag byte.
''' </summary>
Public Class MethodDescriptor
    Private mClassId As ClassId
    Private mInstanceId As Landador.Driver.Cosem.InstanceId
    Private mObjectMethodId As ObjectMethodId
    Public Property ClassId() As Landador.Driver.Cosem.ClassId
        Get
            Return mClassId
        End Get
        Set(ByVal value As Landador.Driver.Cosem.ClassId)
            mClassId = value

        End Set
    End Property
    Public Property InstanceId() As Landador.Driver.Cosem.InstanceId
        Get
            Return mInstanceId
        End Get
        Set(ByVal value As Landador.Driver.Cosem.InstanceId)
            mInstanceId = value

        End Set
    End Property
    Public Property ObjectMethodId() As ObjectMethodId
        Get
            Return mObjectMethodId
        End Get
        Set(ByVal value As ObjectMethodId)
            mObjectMethodId = value

        End Set
    End Property
    ''' <summary>
    ''' Leaves all three identifiers Nothing; set every property before reading Bytes.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Takes its parameters in the order instance, class, method, which differs from the wire
    ''' order, and wraps each argument in its Cosem type. The method id arrives as an SByte.
    ''' </summary>
    Public Sub New(ByVal instanceId As Landador.Driver.Cosem.OctetString, ByVal classId As Landador.Driver.CosemIC.ClassID, ByVal methodId As SByte)
        Me.New()
        mClassId = New Landador.Driver.Cosem.ClassId(classId)
        mInstanceId = New Landador.Driver.Cosem.InstanceId(instanceId)
        mObjectMethodId = New Landador.Driver.Cosem.ObjectMethodId(methodId)
    End Sub
    ''' <summary>
    ''' Reads in wire order: ClassId, then InstanceId, then ObjectMethodId, each from the front of
    ''' the shared list.
    ''' </summary>
    Public Sub New(bytes As List(Of Byte))
        Me.New()
        mClassId = New Landador.Driver.Cosem.ClassId(bytes)
        mInstanceId = New Landador.Driver.Cosem.InstanceId(bytes)
        mObjectMethodId = New Landador.Driver.Cosem.ObjectMethodId(bytes)
    End Sub
    ''' <summary>
    ''' Writes the three identifiers in the same order the byte constructor reads them.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim b As New List(Of Byte)()
            b.AddRange(mClassId.Bytes)
            b.AddRange(mInstanceId.Bytes)
            b.AddRange(mObjectMethodId.Bytes)
            Return b
        End Get
    End Property
    ''' <summary>
    ''' Starts with an empty line so that the indented members appear on their own lines below any
    ''' label the caller has already written.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strVal As System.Text.StringBuilder = New System.Text.StringBuilder()
        strVal.AppendLine()
        strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(Landador.Driver.Cosem.Misc.MemberToString("ClassId", mClassId)))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(Landador.Driver.Cosem.Misc.MemberToString("InstanceId", mInstanceId)))
        strVal.AppendLine(Landador.Driver.Cosem.Misc.Indent(Landador.Driver.Cosem.Misc.MemberToString("ObjectMethodId", mObjectMethodId)))
        Return strVal.ToString()
    End Function
End Class
End Namespace
