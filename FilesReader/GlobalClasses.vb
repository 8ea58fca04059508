' Holds a reference record with its equality comparer, plus three CAD file readers.
' SEFileProperties reads Solid Edge property sets and saves a thumbnail, SolidEdgeRevisionManager
' lists a Solid Edge document's links, and InvApprenticeServer reads Inventor properties,
' references, saved version and factory flags. To use a reader, set Filename and call Load before
' the methods that read the opened document, because those methods use the objects Load stores in
' private fields. Most methods catch failures, put the exception text in ErrorMessage and return
' False, Nothing or an empty list. ReferencedComponentComparer lets callers merge reference
' records that name the same file and configuration with the same suppression and BOM state.
Imports System.Drawing
Imports System.IO

''' ------------------------------------------------------------------------------------------------
''' <summary>
'''     Data structure for the Reference objects.
''' </summary>
''' ------------------------------------------------------------------------------------------------
Public Class ReferencedComponent
    ''' <summary>
    ''' Copies all eight arguments into their properties without checking them, so Nothing file or
    ''' configuration names are kept as given, and ReferencedComponentComparer.GetHashCode later
    ''' fails on them.
    ''' </summary>
    Public Sub New(ByVal [file] As String, ByVal conf As String, ByVal isVirtual As Boolean,
                   ByVal isBroken As SolidWorks.Interop.swdocumentmgr.SwDmReferenceStatus, ByVal timestamp As Object,
                   ByVal quantity As Integer, ByVal IsSuppressed As Boolean,
                   ByVal IsExcludedFromBom As SolidWorks.Interop.swdocumentmgr.swDmExcludeFromBOMResult)
        Me.File = [file]
        Me.Conf = conf
        Me.IsVirtual = isVirtual
        Me.IsBroken = isBroken
        Me.Timestamp = timestamp
        Me.Quantity = quantity
        Me.IsSuppressed = IsSuppressed
        Me.IsExcludedFromBom = IsExcludedFromBom
    End Sub ' New

    Private _File As String
    Public Property File() As String
        Get
            Return _File
        End Get
        Set(ByVal value As String)
            _File = value
        End Set
    End Property ' File

    Private _Conf As String
    Public Property Conf() As String
        Get
            Return _Conf
        End Get
        Set(ByVal value As String)
            _Conf = value
        End Set
    End Property ' Conf

    Private _IsVirtual As Boolean
    Public Property IsVirtual() As Boolean
        Get
            Return _IsVirtual
        End Get
        Set(ByVal value As Boolean)
            _IsVirtual = value
        End Set
    End Property ' IsVirtual

    ''' <summary>
    ''' Despite its name this holds the SwDmReferenceStatus enum value rather than a Boolean, so
    ''' callers must test it against that enum's members.
    ''' </summary>
    Private _IsBroken As SolidWorks.Interop.swdocumentmgr.SwDmReferenceStatus
    Public Property IsBroken() As SolidWorks.Interop.swdocumentmgr.SwDmReferenceStatus
        Get
            Return _IsBroken
        End Get
        Set(ByVal value As SolidWorks.Interop.swdocumentmgr.SwDmReferenceStatus)
            _IsBroken = value
        End Set
    End Property ' IsBroken

    ''' <summary>
    ''' Stored as the untyped object passed in; no conversion or validation happens here.
    ''' </summary>
    Private _Timestamp As Object
    Public Property Timestamp() As Object
        Get
            Return _Timestamp
        End Get
        Set(ByVal value As Object)
            _Timestamp = value
        End Set
    End Property ' Timestamp

    Private _Quantity As Integer
    Public Property Quantity() As Integer
        Get
            Return _Quantity
        End Get
        Set(ByVal value As Integer)
            _Quantity = value
        End Set
    End Property ' Quantity

    Private _IsSuppressed As Boolean
    Public Property IsSuppressed() As Boolean
        Get
            Return _IsSuppressed
        End Get
        Set(ByVal value As Boolean)
            _IsSuppressed = value
        End Set
    End Property ' IsSuppressed

    Private _IsExcludedFromBom As SolidWorks.Interop.swdocumentmgr.swDmExcludeFromBOMResult
    Public Property IsExcludedFromBom() As SolidWorks.Interop.swdocumentmgr.swDmExcludeFromBOMResult
        Get
            Return _IsExcludedFromBom
        End Get
        Set(ByVal value As SolidWorks.Interop.swdocumentmgr.swDmExcludeFromBOMResult)
            _IsExcludedFromBom = value
        End Set
    End Property ' IsExcludedFromBom

End Class ' ReferencedComponent

''' ------------------------------------------------------------------------------------------------
''' <summary>
'''     Class for use as the IEqualityComparer on reference objects.
''' </summary>
''' ------------------------------------------------------------------------------------------------
Public Class ReferencedComponentComparer
    Implements System.Collections.Generic.IEqualityComparer(Of ReferencedComponent)

#Region " IEqualityComparer<ReferencedComponent> Members "
    ''' <summary>
    ''' Builds one string from the four fields that Equals compares, lower-casing the two names so
    ''' that case-insensitive equal records hash alike. For example, File "A.SLDPRT" with Conf
    ''' "Default" and File "a.sldprt" with Conf "DEFAULT" both hash "a.sldprtdefault" followed by
    ''' the same suppression and BOM text.
    ''' </summary>
    Public Overloads Function GetHashCode(ByVal obj As ReferencedComponent) As Integer Implements System.Collections.Generic.IEqualityComparer(Of ReferencedComponent).GetHashCode
        ' File and Conf must not be Nothing here, because ToLower is called on them directly and
        ' would throw a NullReferenceException.
        Dim strOverallString As String = obj.File.ToLower() & obj.Conf.ToLower() & obj.IsSuppressed.ToString() & _
            obj.IsExcludedFromBom.ToString()
        Return strOverallString.GetHashCode()
    End Function ' GetHashCode

    ''' <summary>
    ''' Two records are equal when the file and configuration names match ignoring case and the
    ''' suppression and BOM-exclusion values are identical. IsVirtual, IsBroken, Timestamp and
    ''' Quantity are ignored, so records that differ only in quantity count as duplicates.
    ''' </summary>
    Public Overloads Function Equals(ByVal x As ReferencedComponent, ByVal y As ReferencedComponent) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of ReferencedComponent).Equals
        ' The True argument makes the comparison case-insensitive, and a result of 0 means the
        ' strings match. Unlike GetHashCode, this comparison accepts Nothing values.
        Dim fileDifferent As Integer = [String].Compare(x.File, y.File, True)
        Dim confDifferent As Integer = [String].Compare(x.Conf, y.Conf, True)

        Return (fileDifferent = 0 AndAlso confDifferent = 0 AndAlso x.IsSuppressed = y.IsSuppressed AndAlso _
            x.IsExcludedFromBom = y.IsExcludedFromBom)
    End Function ' Equals

#End Region
End Class ' ReferencedComponentComparer

''' ------------------------------------------------------------------------------------------------
''' <summary>
'''     Class to reader SolidEdge properties.
''' </summary>
''' ------------------------------------------------------------------------------------------------
Public Class SEFileProperties

    Private _docFilename As String
    Public Property Filename() As String
        Get
            Return _docFilename
        End Get
        Set(ByVal value As String)
            _docFilename = value
        End Set
    End Property ' Filename

    Private _referenceHashtable As New Hashtable
    Private _propertiesHashtable As New Hashtable

    Private _errorMessage As String
    Public Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            _errorMessage = value
        End Set
    End Property

    ' Solid Edge property sets.
    Private _objPropertySets As SolidEdgeFileProperties.PropertySets = Nothing
    Private _objProperties As SolidEdgeFileProperties.Properties = Nothing

    Private Shared ReadOnly IID_ISHELLFOLDER As New Guid("000214E6-0000-0000-C000-000000000046")
    Private Shared ReadOnly IID_IEXTRACTIMAGE As New Guid("BB2E617C-0920-11d1-9A0B-00C04FC2D6C1")
    Public Structure stProperty
        Public Name As String
        Public Configuration As String
        Public Value As String
        'must be supported for all
        Public EXPERIENCECompatible As Integer
        Public EXPERIENCEResultString As String
    End Structure

    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Load the appropriate SolidEdge automation interface.
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------
    Public Function Load() As Boolean

        Try
            ' Initialize error message.
            _errorMessage = ""

            ' The PropertySets object is assigned before Open runs, so it stays set even when Open
            ' throws, and close then has an object to call.
            _objPropertySets = New SolidEdgeFileProperties.PropertySets
            _objPropertySets.Open(Filename, True)

            ' SUCCESS
            Return True

        Catch ex As Exception

            ' Without a Return in this branch the function yields its default value, False.
            _errorMessage = ex.ToString

            ' FAIL
        End Try

    End Function ' Load

    ''' <summary>
    ''' Must follow Load. If Load was never called, the field is Nothing and this line throws.
    ''' </summary>
    Public Sub close()
        Me._objPropertySets.Close()
    End Sub


    ''' <summary>
    ''' Reads the SummaryInformation, Custom and ProjectInformation sets, and also
    ''' MechanicalModeling for part and sheet-metal extensions. Each property becomes one stProperty
    ''' whose Configuration field names the set it came from. If a set cannot be fetched, the outer
    ''' Catch returns an empty list and any properties already collected are discarded.
    ''' </summary>
    Public Function GetAllProperties() As List(Of stProperty)
        Dim ResultList As New List(Of stProperty)
        Try
            ' The same _objProperties field is reused for each set in turn, so after this method
            ' runs it points at the last set read.
            Me._objProperties = CType(_objPropertySets.Item("SummaryInformation"), SolidEdgeFileProperties.Properties)
            Dim checkResult As String
            Dim oneprop As stProperty

            ' These property collections are indexed from 0, so the loop stops at Count - 1. A
            ' count of 0 gives a range from 0 to -1, and the loop body does not run.
            Dim SummaryCount As Integer = Me._objProperties.Count - 1
            For i As Integer = 0 To SummaryCount
                oneprop = New stProperty
                checkResult = ""
                ' The name is read outside the inner Try, so an error at this point reaches the
                ' outer Catch and the whole result becomes an empty list.
                oneprop.Name = Me._objProperties.Item(i).name
                Try
                    ' If the value cannot be converted with CStr, the inner Catch skips only this
                    ' property and the loop continues.
                    oneprop.Value = CStr(Me._objProperties.Item(i).Value)
                    oneprop.Configuration = "Solid Edge SummaryInformation"
                    ' checkResult is reset to "" before every property so that text stored for an
                    ' earlier property is not reused for this one.
                    oneprop.EXPERIENCECompatible = EXPERIENCE.ConfigurationCheck(Me._objProperties.Item(i).name, checkResult)
                    oneprop.EXPERIENCEResultString = checkResult
                    ResultList.Add(oneprop)
                Catch

                End Try
            Next i


            Me._objProperties = CType(_objPropertySets.Item("Custom"), SolidEdgeFileProperties.Properties)
            Dim customCount As Integer = Me._objProperties.Count - 1
            For i As Integer = 0 To customCount
                ' The property named "Organizer" is left out of the custom results. Any other
                ' custom property goes through the same conversion and check as the summary
                ' properties.
                If Me._objProperties.Item(i).name <> "Organizer" Then
                    oneprop = New stProperty
                    checkResult = ""
                    Try
                        oneprop.Name = Me._objProperties.Item(i).name
                        oneprop.Value = CStr(Me._objProperties.Item(i).Value)
                        oneprop.Configuration = "Solid Edge Custom Properties"
                        oneprop.EXPERIENCECompatible = EXPERIENCE.ConfigurationCheck(Me._objProperties.Item(i).name, checkResult)
                        oneprop.EXPERIENCEResultString = checkResult
                        ResultList.Add(oneprop)
                    Catch
                    End Try
                End If
            Next i



            Me._objProperties = CType(_objPropertySets.Item("ProjectInformation"), SolidEdgeFileProperties.Properties)
            Dim projectCount As Integer = Me._objProperties.Count - 1
            For i As Integer = 0 To projectCount
                checkResult = ""
                oneprop = New stProperty
                oneprop.Name = Me._objProperties.Item(i).name
                Try
                    oneprop.Value = CStr(Me._objProperties.Item(i).Value)
                    oneprop.Configuration = "ProjectInformation"
                    oneprop.EXPERIENCECompatible = EXPERIENCE.ConfigurationCheck(Me._objProperties.Item(i).name, checkResult)
                    oneprop.EXPERIENCEResultString = checkResult
                    ResultList.Add(oneprop)
                Catch

                End Try
            Next i


            ' The extension is upper-cased before the comparison, so "part.par" and "PART.PAR"
            ' both qualify. Any other extension skips the MechanicalModeling set entirely.
            If System.IO.Path.GetExtension(Filename).ToUpper = ".PAR" Or System.IO.Path.GetExtension(Filename).ToUpper = ".PSM" Then
                Me._objProperties = CType(_objPropertySets.Item("MechanicalModeling"), SolidEdgeFileProperties.Properties)
                Dim mechancount As Integer = Me._objProperties.Count - 1
                For i As Integer = 0 To mechancount
                    checkResult = ""
                    oneprop = New stProperty
                    oneprop.Name = Me._objProperties.Item(i).name
                    Try
                        oneprop.Value = CStr(Me._objProperties.Item(i).Value)
                        oneprop.Configuration = "MechanicalModeling"
                        oneprop.EXPERIENCECompatible = EXPERIENCE.ConfigurationCheck(Me._objProperties.Item(i).name, checkResult)
                        oneprop.EXPERIENCEResultString = checkResult
                        ResultList.Add(oneprop)
                    Catch

                    End Try
                Next i
            End If


            Return ResultList

        Catch ex As Exception

            _errorMessage = ex.ToString
            ' Returns a new empty list rather than the partial ResultList, so callers see either
            ' every readable property or nothing.
            Return New List(Of stProperty)

            ' FAIL
        End Try
    End Function


    ''' <summary>Frees the bitmap handle that the thumbnail extractor hands out.</summary>
    Private Declare Function DeleteObject Lib "gdi32.dll" (hObject As IntPtr) As Boolean

    ''' <summary>
    ''' Gets a thumbnail bitmap handle for Filename, saves it as a PNG to a fixed path, then frees
    ''' the handle and the COM extractor. Load is not needed for this method. It returns True on
    ''' success; on an exception it stores the message and returns the default False.
    ''' </summary>
    Public Function GetPreview() As Boolean
        Try
            Dim thumbExtractor As New SeThumbnailLib.SeThumbnailExtractor
            Dim Thumbnail As Image
            Dim thumbhbit As Integer
            thumbExtractor.GetThumbnail(Filename, thumbhbit)
            ' The integer handle is wrapped in an IntPtr. FromHbitmap builds a separate GDI+ image
            ' from it, so the handle itself must still be freed afterwards.
            Thumbnail = Image.FromHbitmap(New IntPtr(thumbhbit))
            Thumbnail.Save("c:\temp\test.png", Imaging.ImageFormat.Png)
            Thumbnail.Dispose()
            ' Frees the GDI bitmap handle only after the image copy has been saved and disposed.
            DeleteObject(New IntPtr(thumbhbit))
            Thumbnail = Nothing
            If (Not (thumbExtractor) Is Nothing) Then
                ' Releases the COM extractor right away rather than waiting for garbage
                ' collection.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(thumbExtractor)
                thumbExtractor = Nothing
            End If
            Return True
        Catch ex As Exception

            _errorMessage = ex.ToString
            ' FAIL
        End Try

    End Function

End Class ' SEFileProperties

''' ------------------------------------------------------------------------------------------------
''' <summary>
'''    Class to read SolidEdge revision data using the proprietary Revision Manager API.
''' </summary>
''' ------------------------------------------------------------------------------------------------
Public Class SolidEdgeRevisionManager

    Private _docFilename As String
    Public Property Filename() As String
        Get
            Return _docFilename
        End Get
        Set(ByVal value As String)
            _docFilename = value
        End Set
    End Property ' Filename

    ''' <summary>
    ''' Filled by SEGetRefs and handed out by GetXRefstoHashtable. Each entry maps a unique key to a
    ''' tab-prefixed linked file name.
    ''' </summary>
    Private _referenceHashtable As New Hashtable


    Private _errorMessage As String
    Public Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            _errorMessage = value
        End Set
    End Property

    ' Declare Revision Manager application and document.
    Private _application As RevisionManager.Application = Nothing
    Private _document As RevisionManager.Document = Nothing

    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Load the document through the Revision Manager API.
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------
    Public Function Load() As Boolean

        ' Each call creates a new Revision Manager Application and opens _docFilename with it. If
        ' that fails, the exception text is stored and the function returns its default False.
        Try
            ' Initialize error message.
            _errorMessage = ""

            ' Get Revision Manager
            _application = New RevisionManager.Application

            ' Open the document.
            _document = _application.Open(_docFilename)

            ' SUCCESS
            Return True

        Catch ex As Exception

            _errorMessage = ex.ToString

            ' FAIL
        End Try

    End Function ' Load

    ''' <summary>
    ''' Returns the instance's own _referenceHashtable, not a copy, so the next call clears a table
    ''' the caller may still hold. It returns Nothing when SEGetRefs fails.
    ''' </summary>
    Public Function GetXRefstoHashtable(ByVal arrFiles() As ArrayList, ByVal mainFolder As String) As Hashtable
        Try
            ' Clear current list
            _referenceHashtable.Clear()

            ' If SEGetRefs fails partway, the entries it already added stay in the table, but the
            ' caller receives Nothing.
            If (SEGetRefs(arrFiles, mainFolder)) Then
                Return _referenceHashtable
            Else
                Return Nothing
            End If

        Catch ex As Exception
            _errorMessage = ex.ToString
            Return Nothing
        End Try

    End Function ' GetXRefstoHashtable

    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Get list of references from a Part/Assembly/Draft document.
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------
    Private Function SEGetRefs(ByVal arrFiles() As ArrayList, ByVal mainFolder As String) As Boolean


        Dim lnkdocs As RevisionManager.LinkedDocuments = Nothing
        Dim linkdoc As RevisionManager.Document = Nothing


        Try

            'only one part or assembly

            'get all links (link has only paths and names)
            lnkdocs = _document.LinkedDocuments(RevisionManager.LinkTypeConstants.seLinkTypeAll)

            ' The LinkedDocuments collection is indexed from 1 here, so the loop runs from 1 to
            ' Count and does not run when there are no links.
            For i As Integer = 1 To lnkdocs.Count

                'name of part/assembly containing the link
                linkdoc = lnkdocs.Item(i)

                ' A new GUID starts every key, so repeated links from the same document never
                ' collide in Hashtable.Add, which throws on a duplicate key. For example, key
                ' "<guid>|C:\asm\top.asm" maps to a tab followed by "C:\parts\p1.par".
                _referenceHashtable.Add(Guid.NewGuid.ToString & "|" & _docFilename, vbTab & linkdoc._FullName)

            Next i

            ' SUCCESS
            Return True


        Catch ex As Exception

            _errorMessage = ex.ToString

            ' FAIL
        End Try

    End Function ' SEGetRefs

End Class ' SolidEdgeRevisionManager

''' <summary>
''' Opens an Inventor document through one Apprentice server component per instance, which is
''' created in New. It reads three property sets, lists referenced files and checks whether each one
''' exists on disk or under the given search paths, and reports the saved version and factory flags.
''' Load must succeed before any method that uses _InvApprenticeDocument.
''' </summary>
Public Class InvApprenticeServer
    Private _docFilename As String
    Public Property Filename() As String
        Get
            Return _docFilename
        End Get
        Set(ByVal value As String)
            _docFilename = value
        End Set
    End Property ' Filename


    Public Structure stProperty
        Public Name As String
        Public Configuration As String
        Public Value As String
    End Structure
    Private _referenceHashtable As New Hashtable
    Private _propertiesHashtable As New Hashtable

    Private _errorMessage As String
    Public Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            _errorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Created once in New and reused by every Load on this instance.
    ''' </summary>
    Private _InvApprenticeApplication As InventorApprentice.ApprenticeServerComponent
    Private _InvApprenticeDocument As InventorApprentice.ApprenticeServerDocument


    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Load the appropriate Inventor API.
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------------
    Public Function Load() As Boolean

        ' Opening stores the new document in _InvApprenticeDocument. On failure that field keeps
        ' its earlier value, the message is stored, and the function returns its default False.
        Try
            ' Initialize error message.
            _errorMessage = ""
            ' Open the document.
            _InvApprenticeDocument = Me._InvApprenticeApplication.Open(_docFilename)
            ' SUCCESS
            Return True
        Catch ex As Exception
            _errorMessage = ex.ToString
            ' FAIL
        End Try
    End Function ' Load

    ''' <summary>
    ''' There is no Try here, so calling this before a successful Load throws on the Nothing
    ''' document.
    ''' </summary>
    Public Sub close()
        Me._InvApprenticeDocument.Close()
    End Sub

    ''' <summary>
    ''' Works the same way as the Solid Edge reader but over the Summary, User Defined and Design
    ''' Tracking sets, without the configuration check. The set lookups are outside the per-property
    ''' Try blocks, so a missing set returns an empty list.
    ''' </summary>
    Public Function GetAllProperties() As List(Of stProperty)
        Dim ResultList As New List(Of stProperty)
        Try
            Dim summary As InventorApprentice.PropertySet = Me._InvApprenticeDocument.PropertySets.Item("Inventor Summary Information")


            ' Inventor property sets are indexed from 1, so the loop runs from 1 through Count.
            Dim SummaryCount As Integer = summary.Count
            For i As Integer = 1 To SummaryCount
                Dim oneprop As stProperty
                oneprop = New stProperty
                ' The name is read before the inner Try, so an error here abandons the whole
                ' result. In the two later loops the name is read inside the Try, so only that
                ' property is skipped.
                oneprop.Name = summary.Item(i).Name
                Try
                    oneprop.Value = CStr(summary.Item(i).Value)
                    oneprop.Configuration = "Inventor Summary Information"
                    ResultList.Add(oneprop)
                Catch

                End Try
            Next i


            Dim userDefinedSet As InventorApprentice.PropertySet = Me._InvApprenticeDocument.PropertySets.Item("Inventor User Defined Properties")
            Dim userDefinedCount As Integer = userDefinedSet.Count
            For i As Integer = 1 To userDefinedCount
                Dim oneprop As stProperty
                oneprop = New stProperty
                Try
                    oneprop.Name = userDefinedSet.Item(i).Name
                    oneprop.Value = CStr(userDefinedSet.Item(i).Value)
                    oneprop.Configuration = "Inventor User Defined Properties"
                    ResultList.Add(oneprop)
                Catch
                End Try
            Next i


            Dim ProjectSummary As InventorApprentice.PropertySet = Me._InvApprenticeDocument.PropertySets.Item("Design Tracking Properties")
            Dim projectCount As Integer = ProjectSummary.Count
            For i As Integer = 1 To projectCount
                Dim oneprop As stProperty
                oneprop = New stProperty
                Try
                    oneprop.Name = ProjectSummary.Item(i).Name
                    oneprop.Value = CStr(ProjectSummary.Item(i).Value)
                    oneprop.Configuration = "Design Tracking Properties"
                    ResultList.Add(oneprop)
                Catch

                End Try
            Next i

            Return ResultList

        Catch ex As Exception

            _errorMessage = ex.ToString
            Return New List(Of stProperty)
            ' FAIL
        End Try
    End Function

    ''' <summary>
    ''' Like the Solid Edge version, this clears the shared _referenceHashtable and returns that
    ''' same object, or Nothing when InvGetRefs fails.
    ''' </summary>
    Public Function GetXRefstoHashtable(ByVal arrFiles() As ArrayList, ByVal mainFolder As String, ByVal SearchPathsINV() As String) As Hashtable
        Try
            ' Clear current list
            _referenceHashtable.Clear()
            If (InvGetRefs(arrFiles, mainFolder, SearchPathsINV)) Then
                Return _referenceHashtable
            Else
                Return Nothing
            End If
        Catch ex As Exception
            _errorMessage = ex.ToString
            Return Nothing
        End Try

    End Function ' GetXRefstoHashtable

    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Get list of references from a Part/Assembly/Draft document.
    ''' </summary>
    Private Function InvGetRefs(ByVal arrFiles() As ArrayList, ByVal mainFolder As String, ByVal SearchPathsINV() As String) As Boolean
        ' Reset to False for each reference so that a search-path hit does not carry over to the
        ' next file.
        Dim foundInSearchPath As Boolean
        Dim SearchPathFileName As String = Nothing
        Try
            ' With no document loaded nothing is added, and the function still returns True, so
            ' the caller gets an empty table rather than Nothing.
            If _InvApprenticeDocument Is Nothing Then

            Else
                'only one part or assembly
                Dim doc As InventorApprentice.DocumentDescriptor
                Dim DocName As String = _InvApprenticeDocument.FullFileName
                ' Each descriptor gives the stored full path of one file this document refers to.
                For Each doc In _InvApprenticeDocument.ReferencedDocumentDescriptors
                    Dim ref As String = doc.FullDocumentName
                    Dim exist As Boolean = File.Exists(ref)
                    foundInSearchPath = False
                    ' The search paths are tried only for references whose stored path is missing
                    ' on disk. They are tried in array order and the first hit wins.
                    If exist = False AndAlso SearchPathsINV IsNot Nothing Then
                        For i As Integer = 0 To SearchPathsINV.Length - 1
                            Dim Onepath As String = SearchPathsINV(i)
                            Dim OnefileName As String = Path.GetFileName(ref)
                            ' Only the file name of the reference is kept and joined to the search
                            ' folder with a backslash. For example, "C:\old\bolt.ipt" tried
                            ' against "D:\lib" becomes "D:\lib\bolt.ipt".
                            SearchPathFileName = Onepath & "\" & OnefileName
                            If File.Exists(SearchPathFileName) = True Then
                                foundInSearchPath = True
                                Exit For
                            End If
                        Next
                    End If
                    ' The value is the path, a tab, "True" or "False" for existence, a tab, and
                    ' then the search-path match followed by a tab only when one was found. For
                    ' example, a miss resolved in a library folder gives
                    ' "C:\old\bolt.ipt<TAB>False<TAB>D:\lib\bolt.ipt<TAB>".
                    _referenceHashtable.Add(Guid.NewGuid.ToString & "|" & DocName, ref & vbTab & exist & vbTab & IIf(foundInSearchPath, SearchPathFileName & vbTab, ""))
                Next doc
            End If

            Return True


        Catch ex As Exception

            _errorMessage = ex.ToString
            ' FAIL
        End Try

    End Function ' InvGetRefs

    Private Function FindFile(ByVal arrFiles() As String, ByVal fileName As String) As String
        Dim intLower As Integer = arrFiles.GetLowerBound(0)
        Dim intUpper As Integer = arrFiles.GetUpperBound(0)

        ' If array not procesed, return nothing
        If intUpper = -1 Then
            Return ""
        End If

        Dim intHalf As Integer = CInt((intUpper + intLower) / 2)
        While (True)
            ' Compare two strings.
            Dim str As String = CStr(arrFiles(intHalf)(0))
            Select Case [String].Compare(fileName, str, True)
                Case 0
                    ' If a match is made.
                    Return arrFiles(intHalf)(1)
                Case Is < 0
                    ' item < item at intHalf
                    intUpper = intHalf
                Case Is > 0
                    ' item > item at intHalf
                    intLower = intHalf
            End Select

            ' Resplit.
            Dim intRewHalf As Integer = CInt((intUpper + intLower) / 2)

            If intHalf = intRewHalf Then
                ' Specifically handle condition where the 
                ' range difference = 1 -- next pass will yield 0.
                If (intUpper - intLower) = 1 Then
                    intLower = intUpper
                    intRewHalf = intLower
                Else
                    ' File not found.
                    Return ""
                End If
            End If
            intHalf = intRewHalf
        End While
    End Function ' FindFile


    ''' ------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Get the document "Major Version".
    ''' </summary>
    Public Function GetDocumentVersion() As String
        ' DisplayVersion is converted to an Integer and then back to text. Any failure, including
        ' having no loaded document, returns the fallback message instead.
        Dim docsVersion As String = Nothing
        Try
            ' Default to major version.
            Dim docVersion As Integer = Me._InvApprenticeDocument.SoftwareVersionSaved.DisplayVersion
            docsVersion = docVersion

        Catch ex As Exception

            docsVersion = "Inventor ???, internal Version not found"
        End Try
        Return docsVersion

    End Function ' GetDocumentVersion

    ''' <summary>
    ''' Returns True for a part that is an iPart factory or an assembly that is an iAssembly
    ''' factory. Any other document returns the default False. There is no Try, so an unloaded
    ''' document makes this throw.
    ''' </summary>
    Public Function IsIFactory() As Boolean
        If Me._InvApprenticeDocument.DocumentType = InventorApprentice.DocumentTypeEnum.kPartDocumentObject Then
            Dim compDef As InventorApprentice.ComponentDefinition = Me._InvApprenticeDocument.ComponentDefinition
            ' The flag is read through CObj with late binding, so the member is resolved at run
            ' time on the component definition object.
            If CBool(CObj(compDef).IsiPartFactory) Then
                Return True
            End If
        End If

        If Me._InvApprenticeDocument.DocumentType = InventorApprentice.DocumentTypeEnum.kAssemblyDocumentObject Then
            Dim compDef As InventorApprentice.ComponentDefinition = Me._InvApprenticeDocument.ComponentDefinition
            If CBool(CObj(compDef).IsiAssemblyFactory) Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' The Apprentice component must exist before Load is called, so it is created here when the
    ''' instance is constructed.
    ''' </summary>
    Public Sub New()
        _InvApprenticeApplication = New InventorApprentice.ApprenticeServerComponent

    End Sub
End Class ' InvApprenticeServer
