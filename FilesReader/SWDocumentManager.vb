Imports System.IO
Imports SolidWorks.Interop.swdocumentmgr
Imports SOLROTIA.FrameWork.Common

''' ------------------------------------------------------------------------------------------------
''' <summary>
'''     Reads SOLIDWORKS documents through the SOLIDWORKS Document Manager API.
''' </summary>
''' ------------------------------------------------------------------------------------------------
Public Class SWDocumentManager

    ''' <summary>
    ''' The access key that Tools.GetDokumentManagerKey expects before it hands out the Document
    ''' Manager licence; a site puts its own here.
    ''' </summary>
    Private Const DocumentManagerAccessKey As String = "<DOCUMENT_MANAGER_ACCESS_KEY>"

    ''' <summary>Separates the fields of a value; AnalyseFile removes the tabs and keeps the quoted ";".</summary>
    Private Shared ReadOnly FieldSeparator As String = vbTab & Chr(34) & ";" & Chr(34)

    Private _docFilename As String
    Public Property Filename() As String
        Get
            Return _docFilename
        End Get
        Set(ByVal value As String)
            _docFilename = value
        End Set
    End Property ' Filename

    Private _errorMessage As String
    Public Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            _errorMessage = value
        End Set
    End Property

    Private _forUpgrade As Boolean
    ''' <summary>
    ''' Read by Load: a document for the upgrade pool is opened read-write, so a read-only file
    ''' fails to load.
    ''' </summary>
    Public Property ForUpgrade() As Boolean
        Get
            Return _forUpgrade
        End Get
        Set(ByVal value As Boolean)
            _forUpgrade = value
        End Set
    End Property

    Public Structure stProperty
        Public Name As String
        Public Configuration As String
        Public Value As String
    End Structure

    Public Structure stDocSettings
        Public Name As String
        Public Value As String
    End Structure

    Private _referenceHashtable As New Hashtable
    Private _swDmApplication As SwDMApplication
    Private _swDmDocument As SwDMDocument

    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Open the document through the Document Manager. The type comes from the end of the name, so
    ''' the bare _SLDPRT, _SLDASM and _SLDDRW names open too.
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------
    Public Function Load() As Boolean
        Try
            _errorMessage = ""
            Dim classFactory As New SwDMClassFactory
            ' The licence depends on the newest file version the installed Document Manager reads,
            ' which only an application can tell.
            _swDmApplication = classFactory.GetApplication(Tools.GetDokumentManagerKey(0, DocumentManagerAccessKey))
            _swDmApplication = classFactory.GetApplication(Tools.GetDokumentManagerKey(_swDmApplication.GetLatestSupportedFileVersion(), DocumentManagerAccessKey))

            Dim docType As SwDmDocumentType = SwDmDocumentType.swDmDocumentUnknown
            Dim name As String = _docFilename.ToUpper
            If name.EndsWith("SLDPRT") Then docType = SwDmDocumentType.swDmDocumentPart
            If name.EndsWith("SLDASM") Then docType = SwDmDocumentType.swDmDocumentAssembly
            If name.EndsWith("SLDDRW") Then docType = SwDmDocumentType.swDmDocumentDrawing

            Dim result As SwDmDocumentOpenError
            _swDmDocument = _swDmApplication.GetDocument(_docFilename, docType, Not _forUpgrade, result)
            If _swDmDocument Is Nothing Then
                _errorMessage = "Document Manager: " & result.ToString
                Return False
            End If
            Return True
        Catch ex As Exception
            _errorMessage = ex.ToString
        End Try
    End Function ' Load

    ''' <summary>
    ''' Requires a successful Load.
    ''' </summary>
    Public Sub close()
        _swDmDocument.CloseDoc()
    End Sub

    ''' <summary>
    ''' The file version the document was last saved with.
    ''' </summary>
    Public Function swDocMgrGetDocumentVersion() As String
        Try
            Return _swDmDocument.GetVersion().ToString
        Catch ex As Exception
            _errorMessage = ex.ToString
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' One entry per column title of each revision table, the value the quoted title.
    ''' </summary>
    Public Function GetDrawingsRevisionTable() As Hashtable
        Dim result As New Hashtable
        Try
            Dim tableNames As Object = _swDmDocument.GetTableNames(SwDmTableType.swDmTableTypeRevision)
            If tableNames Is Nothing Then Return result
            For Each tableName As String In tableNames
                Dim table As SwDMTable = _swDmDocument.GetTable(tableName)
                For column As Integer = 0 To table.GetColumnCount() - 1
                    Dim title As String = ""
                    If table.GetCellText(0, column, title) = SwDmTableError.SwDmTableErrorNone Then
                        result.Add(Guid.NewGuid.ToString & "|" & _docFilename, Chr(34) & title.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34))
                    End If
                Next
            Next
            Return result
        Catch ex As Exception
            _errorMessage = ex.ToString
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' One entry per custom property of each cut-list item. The key holds the fields after the GUID,
    ''' split by "|": configuration, cut list, quantity, property name, value, type, linked to.
    ''' </summary>
    Public Function GetAllCutlistItems() As Hashtable
        Dim result As New Hashtable
        Try
            For Each confName As String In ConfigurationNames()
                Dim items As Object = _swDmDocument.ConfigurationManager.GetConfigurationByName(confName).GetCutListItems()
                If items Is Nothing Then Continue For
                For Each item As ISwDMCutListItem2 In items
                    Dim propertyNames As Object = item.GetCustomPropertyNames()
                    If propertyNames Is Nothing Then Continue For
                    For Each propertyName As String In propertyNames
                        Dim type As SwDmCustomInfoType
                        Dim linkedTo As String = ""
                        Dim value As String = item.GetCustomPropertyValue2(propertyName, type, linkedTo)
                        result.Add(Guid.NewGuid.ToString & "|" & confName & "|" & item.Name & "|" & item.Quantity & "|" & propertyName & "|" & value & "|" & type.ToString & "|" & linkedTo, _docFilename)
                    Next
                Next
            Next
            Return result
        Catch ex As Exception
            _errorMessage = ex.ToString
            Return Nothing
        End Try
    End Function

    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' The document's external references, searched for in mainFolder and the given pool folders
    ''' when missing at their stored path. Value fields: child, status, type, modification date.
    ''' arrFiles is not used.
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------
    Public Function GetXRefstoHashtable(ByVal arrFiles() As ArrayList, ByVal mainFolder As String, ByVal searchFolders() As String) As Hashtable
        Try
            _referenceHashtable.Clear()
            For Each reference As ReferencedComponent In GetReferences(mainFolder, searchFolders)
                _referenceHashtable.Add(Guid.NewGuid.ToString & "|" & _docFilename, reference.File & FieldSeparator & reference.IsBroken.ToString & FieldSeparator & ReferenceType(reference.IsVirtual) & FieldSeparator & reference.Timestamp)
            Next
            Return _referenceHashtable
        Catch ex As Exception
            _errorMessage = ex.ToString
            Return Nothing
        End Try
    End Function ' GetXRefstoHashtable

    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' The components of each configuration; equal ones (ReferencedComponentComparer) are counted
    ''' into Quantity. Value fields: parent configuration, child, child configuration, status, type,
    ''' modification date, suppressed, excluded from BOM, quantity.
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------
    Public Function GetXRefsWithConftoHashtable(ByVal mainFolder As String, ByVal searchFolders() As String) As Hashtable
        Try
            _referenceHashtable.Clear()
            Dim references As New Dictionary(Of String, ReferencedComponent)(StringComparer.OrdinalIgnoreCase)
            For Each reference As ReferencedComponent In GetReferences(mainFolder, searchFolders)
                If Not references.ContainsKey(Path.GetFileName(reference.File)) Then references.Add(Path.GetFileName(reference.File), reference)
            Next
            For Each confName As String In ConfigurationNames()
                Dim components As Object = _swDmDocument.ConfigurationManager.GetConfigurationByName(confName).GetComponents()
                If components Is Nothing Then Continue For
                Dim counted As New Dictionary(Of ReferencedComponent, ReferencedComponent)(New ReferencedComponentComparer)
                For Each component As SwDMComponent In components
                    ' The reference list tells where the file was found, its status and time stamp.
                    Dim reference As ReferencedComponent = Nothing
                    If Not references.TryGetValue(Path.GetFileName(component.PathName), reference) Then
                        reference = New ReferencedComponent(component.PathName, "", component.IsVirtual, SwDmReferenceStatus.swDmReferenceStatusUnknown, "", 1, False, swDmExcludeFromBOMResult.swDmExcludeFromBOM_NotDefined)
                    End If
                    Dim instance As New ReferencedComponent(reference.File, component.ConfigurationName, component.IsVirtual, reference.IsBroken, reference.Timestamp, 1, component.IsSuppressed, CType(component.ExcludeFromBOM, swDmExcludeFromBOMResult))
                    If counted.ContainsKey(instance) Then
                        counted(instance).Quantity += 1
                    Else
                        counted.Add(instance, instance)
                    End If
                Next
                For Each child As ReferencedComponent In counted.Values
                    _referenceHashtable.Add(Guid.NewGuid.ToString & "|" & _docFilename, confName & FieldSeparator & child.File & FieldSeparator & child.Conf & FieldSeparator & child.IsBroken.ToString & FieldSeparator & ReferenceType(child.IsVirtual) & FieldSeparator & child.Timestamp & FieldSeparator & child.IsSuppressed & FieldSeparator & child.IsExcludedFromBom.ToString & FieldSeparator & child.Quantity)
                Next
            Next
            Return _referenceHashtable
        Catch ex As Exception
            _errorMessage = ex.ToString
            Return Nothing
        End Try
    End Function ' GetXRefsWithConftoHashtable

    ''' <summary>
    ''' The external references, a missing one searched for in the document's folder, mainFolder and
    ''' the search folders in that order; Timestamp holds the local modification date as text.
    ''' </summary>
    Private Function GetReferences(ByVal mainFolder As String, ByVal searchFolders() As String) As List(Of ReferencedComponent)
        Dim searchOption As SwDMSearchOption = _swDmApplication.GetSearchOptionObject()
        searchOption.SearchFilters = SwDmSearchFilters.SwDmSearchExternalReference Or SwDmSearchFilters.SwDmSearchRootAssemblyFolder Or SwDmSearchFilters.SwDmSearchInContextReference
        If Not String.IsNullOrEmpty(mainFolder) Then searchOption.AddSearchPath(mainFolder)
        If searchFolders IsNot Nothing Then
            For Each folder As String In searchFolders
                If folder.Trim.Length > 0 Then searchOption.AddSearchPath(folder.Trim)
            Next
        End If

        Dim brokenRefVar As Object = Nothing
        Dim isVirtual As Object = Nothing
        Dim timeStamp As Object = Nothing
        Dim names As Object = _swDmDocument.GetAllExternalReferences4(searchOption, brokenRefVar, isVirtual, timeStamp)
        Dim references As New List(Of ReferencedComponent)
        If names Is Nothing Then Return references
        For i As Integer = 0 To names.Length - 1
            ' time_t: seconds since 1970-01-01 UTC.
            Dim modified As String = New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(timeStamp(i)).ToLocalTime.ToString
            references.Add(New ReferencedComponent(names(i), "", isVirtual(i), CType(brokenRefVar(i), SwDmReferenceStatus), modified, 1, False, swDmExcludeFromBOMResult.swDmExcludeFromBOM_NotDefined))
        Next
        Return references
    End Function

    ''' <summary>
    ''' "virtuell (-1)" for a virtual component, which the database export leaves out, else "extern (0)".
    ''' </summary>
    Private Shared Function ReferenceType(ByVal isVirtual As Boolean) As String
        Return If(isVirtual, "virtuell", "extern") & " (" & CInt(isVirtual) & ")"
    End Function

    Private Function ConfigurationNames() As String()
        Dim names As Object = _swDmDocument.ConfigurationManager.GetConfigurationNames()
        If names Is Nothing Then Return New String() {}
        Return CType(names, String())
    End Function

    ''' <summary>
    ''' The custom properties of the file (Configuration empty) and of each configuration.
    ''' </summary>
    Public Function GetAllProperties() As List(Of stProperty)
        Dim resultList As New List(Of stProperty)
        Try
            Dim type As SwDmCustomInfoType
            Dim names As Object = _swDmDocument.GetCustomPropertyNames()
            If names IsNot Nothing Then
                For Each name As String In names
                    resultList.Add(New stProperty With {.Name = name, .Configuration = "", .Value = _swDmDocument.GetCustomProperty(name, type)})
                Next
            End If
            For Each confName As String In ConfigurationNames()
                Dim configuration As SwDMConfiguration = _swDmDocument.ConfigurationManager.GetConfigurationByName(confName)
                names = configuration.GetCustomPropertyNames()
                If names Is Nothing Then Continue For
                For Each name As String In names
                    resultList.Add(New stProperty With {.Name = name, .Configuration = confName, .Value = configuration.GetCustomProperty(name, type)})
                Next
            Next
            Return resultList
        Catch ex As Exception
            _errorMessage = ex.ToString
            Return New List(Of stProperty)
        End Try
    End Function

    ''' <summary>
    ''' Configuration name to its "show child components in BOM" option, e.g.
    ''' swDmShowChildComponentsInBOM_TRUE.
    ''' </summary>
    Public Function GetAllConfigurationNames() As Hashtable
        Dim result As New Hashtable
        Try
            For Each confName As String In ConfigurationNames()
                Dim configuration As SwDMConfiguration = _swDmDocument.ConfigurationManager.GetConfigurationByName(confName)
                result.Add(confName, CType(configuration.ShowChildComponentsInBOM2, swDmShowChildComponentsInBOMResult).ToString)
            Next
            Return result
        Catch ex As Exception
            _errorMessage = ex.ToString
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves the document's preview as Preview\name.png beside the program's CSV files.
    ''' </summary>
    Public Function GetPreview() As Boolean
        Try
            Dim result As SwDmPreviewError
            Dim png As Object = _swDmDocument.GetPreviewPNGBitmapBytes(result)
            If result <> SwDmPreviewError.swDmPreviewErrorNone Then
                _errorMessage = "Document Manager: " & result.ToString
                Return False
            End If
            Dim previewFolder As String = Path.Combine(Application.StartupPath, "Preview")
            Directory.CreateDirectory(previewFolder)
            File.WriteAllBytes(Path.Combine(previewFolder, Path.GetFileName(_docFilename) & ".png"), CType(png, Byte()))
            Return True
        Catch ex As Exception
            _errorMessage = ex.ToString
        End Try
    End Function

End Class ' SWDocumentManager
