' Stand-in, not the SOLIDWORKS Document Manager API: the class factory, application, search options
' and the enumerations that SWDocumentManager and GlobalClasses use, under the API's documented names
' and values. It opens stand-in documents (CadStandIn.CadFile) and reads from them:
'   [Document]      version=   file version returned by GetVersion; above LatestSupportedFileVersion
'                              GetDocument fails with swDmDocumentOpenErrorFutureVersion
' Any licence string is accepted. The other sections are read by SwDMDocument.vb.
Namespace SolidWorks.Interop.swdocumentmgr

    Public Enum SwDmDocumentType
        swDmDocumentUnknown = 0
        swDmDocumentPart = 1
        swDmDocumentAssembly = 2
        swDmDocumentDrawing = 3
    End Enum

    Public Enum SwDmDocumentOpenError
        swDmDocumentOpenErrorNone = 0
        swDmDocumentOpenErrorFail = 1
        swDmDocumentOpenErrorNonSW = 2
        swDmDocumentOpenErrorFileNotFound = 3
        swDmDocumentOpenErrorFileReadOnly = 4
        swDmDocumentOpenErrorNoLicense = 5
        swDmDocumentOpenErrorFutureVersion = 6
    End Enum

    Public Enum SwDmReferenceStatus
        swDmReferenceStatusUnknown = 0
        swDmReferenceStatusBroken = 1
        swDmReferenceStatusNotBroken = 2
    End Enum

    Public Enum swDmExcludeFromBOMResult
        swDmExcludeFromBOM_NotDefined = -1
        swDmExcludeFromBOM_FALSE = 0
        swDmExcludeFromBOM_TRUE = 1
    End Enum

    Public Enum swDmShowChildComponentsInBOMResult
        swDmShowChildComponentsInBOM_NotDefined = -1
        swDmShowChildComponentsInBOM_FALSE = 0
        swDmShowChildComponentsInBOM_TRUE = 1
        swDmShowChildComponentsInBOM_Promote = 2
    End Enum

    <Flags>
    Public Enum SwDmSearchFilters
        SwDmSearchSubfolders = 1
        SwDmSearchForPart = 2
        SwDmSearchForDrawing = 4
        SwDmSearchForAssembly = 8
        SwDmSearchExternalReference = 16
        SwDmSearchInContextReference = 32
        SwDmSearchRootAssemblyFolder = 64
    End Enum

    Public Enum SwDmCustomInfoType
        swDmCustomInfoUnknown = 0
        swDmCustomInfoNumber = 3
        swDmCustomInfoYesOrNo = 11
        swDmCustomInfoText = 30
        swDmCustomInfoDate = 64
        swDmCustomInfoEquation = 105
    End Enum

    Public Enum SwDmPreviewError
        swDmPreviewErrorNone = 0
        swDmPreviewErrorFileOpen = 1
        swDmPreviewErrorNoPreview = 2
        swDmPreviewErrorMakeBmpFail = 4
    End Enum

    Public Enum SwDmTableType
        swDmTableTypeUnsupported = 0
        swDmTableTypeRevision = 1
        swDmTableTypeBOM = 2
    End Enum

    Public Enum SwDmTableError
        SwDmTableErrorNone = 0
        SwDmTableErrorFailed = 1
        SwDmTableErrorNotSupported = 2
    End Enum

    Public Class SwDMClassFactory
        Public Function GetApplication(LicKey As String) As SwDMApplication
            Return New SwDMApplication()
        End Function
    End Class

    Public Class SwDMApplication
        ''' <summary>The newest file version this stand-in reads.</summary>
        Public Const LatestSupportedFileVersion As Integer = 30000

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' This stub always returns the fixed constant, while the Document Manager reports the
        ''' newest file version that its installed release can read.
        ''' </summary>
        Public Function GetLatestSupportedFileVersion() As Integer
            Return LatestSupportedFileVersion
        End Function

        Public Function GetSearchOptionObject() As SwDMSearchOption
            Return New SwDMSearchOption()
        End Function

        ''' <summary>allowReadOnly False opens read-write, which a read-only file refuses.</summary>
        Public Function GetDocument(FullPathName As String, docType As SwDmDocumentType, allowReadOnly As Boolean, ByRef result As SwDmDocumentOpenError) As SwDMDocument
            If Not IO.File.Exists(FullPathName) Then
                result = SwDmDocumentOpenError.swDmDocumentOpenErrorFileNotFound
                Return Nothing
            End If
            Dim doc As CadStandIn.CadFile
            Try
                doc = CadStandIn.CadFile.Load(FullPathName)
            Catch ex As IO.InvalidDataException
                result = SwDmDocumentOpenError.swDmDocumentOpenErrorNonSW
                Return Nothing
            End Try
            Dim opened As New SwDMDocument(doc)
            If opened.GetVersion() > LatestSupportedFileVersion Then
                result = SwDmDocumentOpenError.swDmDocumentOpenErrorFutureVersion
                Return Nothing
            End If
            If Not allowReadOnly AndAlso (IO.File.GetAttributes(FullPathName) And IO.FileAttributes.ReadOnly) <> 0 Then
                result = SwDmDocumentOpenError.swDmDocumentOpenErrorFileReadOnly
                Return Nothing
            End If
            result = SwDmDocumentOpenError.swDmDocumentOpenErrorNone
            Return opened
        End Function
    End Class

    Public Class SwDMSearchOption
        Friend ReadOnly Paths As New List(Of String)

        ''' <summary>A bitmask of SwDmSearchFilters.</summary>
        Public Property SearchFilters As Integer

        Public Sub AddSearchPath(newPath As String)
            Paths.Add(newPath)
        End Sub
    End Class

End Namespace
