' Stand-in, not the SOLIDWORKS Document Manager API: document, configurations, components, cut-list
' items and tables of a stand-in document (CadStandIn.CadFile), called members only. It reads:
'   [CustomProperties]              name=value[|type[|linked to]]  the file's custom properties
'   [Configuration:NAME]            one per configuration, in order; bom=TRUE|FALSE|Promote
'                                   (ShowChildComponentsInBOM2, missing: NotDefined)
'   [ConfigurationProperties:NAME]  name=value[|type[|linked to]]  custom properties of NAME
'   [Component:NAME]                one per component instance in configuration NAME: file=,
'                                   configuration=, suppressed=, virtual= (1/0), excluded= (1/0,
'                                   missing: NotDefined)
'   [ExternalReference]             one per external reference: file=, virtual=, modified= (UTC
'                                   yyyy-MM-dd HH:mm:ss, the time stamp)
'   [CutListItem:NAME]              one per cut-list item of configuration NAME: name=, quantity=;
'                                   every other key is a custom property value[|type[|linked to]]
'   [RevisionTable:NAME]            row=cell|cell|...  one per row, the first row holds the titles
'   [Preview]                       png=  the preview image, PNG bytes in Base64
' type is a SwDmCustomInfoType name without "swDmCustomInfo" (Text, Number, Date, YesOrNo, Equation).
' GetAllExternalReferences4 looks for a reference missing at its stored path by its name in the
' document's folder (SwDmSearchRootAssemblyFolder), then in each search path, when the filters hold
' SwDmSearchExternalReference; found, the found path comes back NotBroken, else the stored path
' Broken. Virtual references are not searched (status Unknown).
Namespace SolidWorks.Interop.swdocumentmgr

    Public Class SwDMDocument
        Private ReadOnly _doc As CadStandIn.CadFile

        Friend Sub New(doc As CadStandIn.CadFile)
            _doc = doc
        End Sub

        Public Function GetVersion() As Integer
            Return CInt(Val(_doc.DocumentValue("version")))
        End Function

        ''' <summary>
        ''' In this stub CloseDoc does nothing, so the object still answers calls afterwards. The
        ''' Document Manager closes the document and releases its file.
        ''' </summary>
        Public Sub CloseDoc()
        End Sub

        Public ReadOnly Property ConfigurationManager As SwDMConfigurationMgr
            Get
                Return New SwDMConfigurationMgr(_doc)
            End Get
        End Property

        Public Function GetCustomPropertyNames() As Object
            Return PropertyNames(_doc.Section("CustomProperties"))
        End Function

        Public Function GetCustomProperty(FieldName As String, ByRef type As SwDmCustomInfoType) As String
            Return PropertyValue(_doc.Section("CustomProperties"), FieldName, type, "")
        End Function

        Public Function GetAllExternalReferences4(pSrcOption As SwDMSearchOption, ByRef brokenRefVar As Object, ByRef IsVirtual As Object, ByRef TimeStamp As Object) As Object
            Dim refs = _doc.SectionsOf("ExternalReference")
            Dim names(refs.Count - 1) As String, broken(refs.Count - 1) As Integer
            Dim virtuals(refs.Count - 1) As Boolean, stamps(refs.Count - 1) As Integer
            For i = 0 To refs.Count - 1
                virtuals(i) = Flag(refs(i).Item("virtual"))
                Dim modified As Date
                If Date.TryParse(refs(i).Item("modified"), Globalization.CultureInfo.InvariantCulture,
                                 Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal, modified) Then
                    stamps(i) = CInt((modified - New Date(1970, 1, 1)).TotalSeconds)
                End If
                If virtuals(i) Then
                    names(i) = refs(i).Item("file")
                    broken(i) = SwDmReferenceStatus.swDmReferenceStatusUnknown
                Else
                    names(i) = _doc.ResolvePath(refs(i).Item("file"))
                    Dim found = Search(names(i), pSrcOption)
                    broken(i) = If(found Is Nothing, SwDmReferenceStatus.swDmReferenceStatusBroken, SwDmReferenceStatus.swDmReferenceStatusNotBroken)
                    If found IsNot Nothing Then names(i) = found
                End If
            Next
            brokenRefVar = broken
            IsVirtual = virtuals
            TimeStamp = stamps
            Return names
        End Function

        Private Function Search(path As String, options As SwDMSearchOption) As String
            If IO.File.Exists(path) Then Return path
            If options Is Nothing OrElse (options.SearchFilters And SwDmSearchFilters.SwDmSearchExternalReference) = 0 Then Return Nothing
            Dim folders As New List(Of String)
            If (options.SearchFilters And SwDmSearchFilters.SwDmSearchRootAssemblyFolder) <> 0 Then folders.Add(IO.Path.GetDirectoryName(_doc.FullName))
            folders.AddRange(options.Paths)
            ' A stored path may use either separator.
            Dim name = path.Substring(path.LastIndexOfAny({"\"c, "/"c}) + 1)
            For Each folder In folders
                Dim candidate = IO.Path.Combine(folder, name)
                If IO.File.Exists(candidate) Then Return IO.Path.GetFullPath(candidate)
            Next
            Return Nothing
        End Function

        Public Function GetTableNames(TableType As SwDmTableType) As Object
            ' This stub lists only revision tables: a BOM or any other table type gives Nothing.
            ' The Document Manager also names a document's BOM tables.
            If TableType <> SwDmTableType.swDmTableTypeRevision Then Return Nothing
            Dim names = _doc.SectionsOf("RevisionTable").Select(Function(s) s.Argument).ToArray()
            Return If(names.Length = 0, Nothing, names)
        End Function

        Public Function GetTable(NameIn As String) As SwDMTable
            Dim table = _doc.Section("RevisionTable", NameIn)
            Return If(table Is Nothing, Nothing, New SwDMTable(table))
        End Function

        Public Function GetPreviewPNGBitmapBytes(ByRef result As SwDmPreviewError) As Object
            Dim preview = _doc.Section("Preview")
            Dim png = If(preview Is Nothing, Nothing, preview.Item("png"))
            If String.IsNullOrEmpty(png) Then
                result = SwDmPreviewError.swDmPreviewErrorNoPreview
                Return Nothing
            End If
            Try
                Dim bytes = Convert.FromBase64String(png)
                result = SwDmPreviewError.swDmPreviewErrorNone
                Return bytes
            Catch ex As FormatException
                result = SwDmPreviewError.swDmPreviewErrorMakeBmpFail
                Return Nothing
            End Try
        End Function
    End Class

    Public Class SwDMConfigurationMgr
        Private ReadOnly _doc As CadStandIn.CadFile

        Friend Sub New(doc As CadStandIn.CadFile)
            _doc = doc
        End Sub

        Public Function GetConfigurationNames() As Object
            Dim names = _doc.SectionsOf("Configuration").Select(Function(s) s.Argument).ToArray()
            Return If(names.Length = 0, Nothing, names)
        End Function

        Public Function GetConfigurationByName(ConfigurationName As String) As SwDMConfiguration
            Dim configuration = _doc.Section("Configuration", ConfigurationName)
            Return If(configuration Is Nothing, Nothing, New SwDMConfiguration(_doc, configuration))
        End Function
    End Class

    Public Class SwDMConfiguration
        Private ReadOnly _doc As CadStandIn.CadFile
        Private ReadOnly _configuration As CadStandIn.CadSection

        Friend Sub New(doc As CadStandIn.CadFile, configuration As CadStandIn.CadSection)
            _doc = doc
            _configuration = configuration
        End Sub

        Public ReadOnly Property ShowChildComponentsInBOM2 As Integer
            Get
                Dim bom As swDmShowChildComponentsInBOMResult
                If Not [Enum].TryParse("swDmShowChildComponentsInBOM_" & _configuration.Item("bom"), True, bom) Then
                    bom = swDmShowChildComponentsInBOMResult.swDmShowChildComponentsInBOM_NotDefined
                End If
                Return bom
            End Get
        End Property

        Public Function GetCustomPropertyNames() As Object
            Return PropertyNames(_doc.Section("ConfigurationProperties", _configuration.Argument))
        End Function

        Public Function GetCustomProperty(FieldName As String, ByRef type As SwDmCustomInfoType) As String
            Return PropertyValue(_doc.Section("ConfigurationProperties", _configuration.Argument), FieldName, type, "")
        End Function

        Public Function GetComponents() As Object
            Dim components = OfThisConfiguration("Component").Select(Function(s) New SwDMComponent(_doc, s)).ToArray()
            Return If(components.Length = 0, Nothing, components)
        End Function

        Public Function GetCutListItems() As Object
            Dim items = OfThisConfiguration("CutListItem").Select(Function(s) CType(New CutListItem(s), ISwDMCutListItem2)).ToArray()
            Return If(items.Length = 0, Nothing, items)
        End Function

        Private Function OfThisConfiguration(kind As String) As IEnumerable(Of CadStandIn.CadSection)
            Return _doc.SectionsOf(kind).Where(Function(s) String.Equals(s.Argument, _configuration.Argument, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class SwDMComponent
        Private ReadOnly _doc As CadStandIn.CadFile
        Private ReadOnly _component As CadStandIn.CadSection

        Friend Sub New(doc As CadStandIn.CadFile, component As CadStandIn.CadSection)
            _doc = doc
            _component = component
        End Sub

        Public ReadOnly Property PathName As String
            Get
                Return If(IsVirtual, _component.Item("file"), _doc.ResolvePath(_component.Item("file")))
            End Get
        End Property

        Public ReadOnly Property ConfigurationName As String
            Get
                Return If(_component.Item("configuration"), "")
            End Get
        End Property

        Public ReadOnly Property IsVirtual As Boolean
            Get
                Return Flag(_component.Item("virtual"))
            End Get
        End Property

        Public Function IsSuppressed() As Boolean
            Return Flag(_component.Item("suppressed"))
        End Function

        Public ReadOnly Property ExcludeFromBOM As Integer
            Get
                If _component.Item("excluded") Is Nothing Then Return swDmExcludeFromBOMResult.swDmExcludeFromBOM_NotDefined
                Return If(Flag(_component.Item("excluded")), swDmExcludeFromBOMResult.swDmExcludeFromBOM_TRUE, swDmExcludeFromBOMResult.swDmExcludeFromBOM_FALSE)
            End Get
        End Property
    End Class

    Public Interface ISwDMCutListItem2
        ReadOnly Property Name As String
        ReadOnly Property Quantity As Integer
        Function GetCustomPropertyNames() As Object
        Function GetCustomPropertyValue2(FieldName As String, ByRef type As SwDmCustomInfoType, ByRef linkedTo As String) As String
    End Interface

    Friend Class CutListItem
        Implements ISwDMCutListItem2
        Private Shared ReadOnly ItemKeys As String() = {"name", "quantity"}
        Private ReadOnly _item As CadStandIn.CadSection

        Friend Sub New(item As CadStandIn.CadSection)
            _item = item
        End Sub

        Public ReadOnly Property Name As String Implements ISwDMCutListItem2.Name
            Get
                Return If(_item.Item("name"), "")
            End Get
        End Property

        Public ReadOnly Property Quantity As Integer Implements ISwDMCutListItem2.Quantity
            Get
                Return CInt(Val(_item.Item("quantity")))
            End Get
        End Property

        Public Function GetCustomPropertyNames() As Object Implements ISwDMCutListItem2.GetCustomPropertyNames
            Return PropertyNames(_item, ItemKeys)
        End Function

        Public Function GetCustomPropertyValue2(FieldName As String, ByRef type As SwDmCustomInfoType, ByRef linkedTo As String) As String Implements ISwDMCutListItem2.GetCustomPropertyValue2
            Return PropertyValue(_item, FieldName, type, linkedTo)
        End Function
    End Class

    Public Class SwDMTable
        Private ReadOnly _rows As List(Of String())

        Friend Sub New(table As CadStandIn.CadSection)
            _rows = table.Entries.Where(Function(e) e.Key.Equals("row", StringComparison.OrdinalIgnoreCase)).Select(Function(e) e.Value.Split("|"c)).ToList()
        End Sub

        Public Function GetColumnCount() As Integer
            Return If(_rows.Count = 0, 0, _rows.Max(Function(r) r.Length))
        End Function

        Public Function GetCellText(RowIndex As Integer, ColumnIndex As Integer, ByRef CellTextOut As String) As SwDmTableError
            CellTextOut = ""
            If RowIndex < 0 OrElse RowIndex >= _rows.Count OrElse ColumnIndex < 0 OrElse ColumnIndex >= GetColumnCount() Then Return SwDmTableError.SwDmTableErrorFailed
            If ColumnIndex < _rows(RowIndex).Length Then CellTextOut = _rows(RowIndex)(ColumnIndex).Trim()
            Return SwDmTableError.SwDmTableErrorNone
        End Function
    End Class

    Friend Module StandInValues
        Function Flag(text As String) As Boolean
            Return text IsNot Nothing AndAlso {"1", "true", "yes"}.Contains(text.Trim().ToLowerInvariant())
        End Function

        ''' <summary>The entry keys of a section (less the given ones); Nothing when there are none, as the API returns.</summary>
        Function PropertyNames(section As CadStandIn.CadSection, Optional notProperties As String() = Nothing) As Object
            If section Is Nothing Then Return Nothing
            Dim names = section.Entries.Select(Function(e) e.Key).Where(Function(k) notProperties Is Nothing OrElse Not notProperties.Contains(k.ToLowerInvariant())).ToArray()
            Return If(names.Length = 0, Nothing, names)
        End Function

        ''' <summary>Splits value|type|linked to; a missing type is Text.</summary>
        Function PropertyValue(section As CadStandIn.CadSection, name As String, ByRef type As SwDmCustomInfoType, ByRef linkedTo As String) As String
            Dim raw = If(section Is Nothing, Nothing, section.Item(name))
            type = SwDmCustomInfoType.swDmCustomInfoUnknown
            linkedTo = ""
            If raw Is Nothing Then Return ""
            Dim parts = raw.Split(New Char() {"|"c}, 3)
            If parts.Length < 2 Then
                type = SwDmCustomInfoType.swDmCustomInfoText
            Else
                [Enum].TryParse("swDmCustomInfo" & parts(1).Trim(), True, type)
            End If
            If parts.Length > 2 Then linkedTo = parts(2).Trim()
            Return parts(0)
        End Function
    End Module

End Namespace
