' Stand-in, not Autodesk Inventor's Apprentice Server: the members of InventorApprentice that
' FilesReader calls, under the API's documented names. It reads a stand-in document
' (CadStandIn.CadFile, format in CadFile.vb) for every value:
'   [Document]                Version=<release as shown to users, e.g. 2023>  SoftwareVersionSaved.DisplayVersion
'                             Factory=True                                    IsiPartFactory / IsiAssemblyFactory
'   [Properties:<set name>]   name=value, one line per property               PropertySets.Item("<set name>"),
'                             e.g. "Inventor Summary Information", "Inventor User Defined Properties",
'                             "Design Tracking Properties"; a set the document lacks can't be found
'   [References]              one referenced path per line, relative to the   ReferencedDocumentDescriptors
'                             document's folder when not rooted
' DocumentType follows the extension: .ipt part, .iam assembly, .idw and .dwg drawing.
Imports CadStandIn

Namespace InventorApprentice

    Public Enum DocumentTypeEnum
        kUnknownDocumentObject = 12289
        kPartDocumentObject = 12290
        kAssemblyDocumentObject = 12291
        kDrawingDocumentObject = 12292
    End Enum

    Public Class ApprenticeServerComponent
        ''' <summary>Opens a document; a missing or unreadable file throws.</summary>
        Public Function Open(FullFileName As String) As ApprenticeServerDocument
            Return New ApprenticeServerDocument(CadFile.Load(FullFileName))
        End Function
    End Class

    Public Class ApprenticeServerDocument
        Private ReadOnly _file As CadFile

        Friend Sub New(file As CadFile)
            _file = file
        End Sub

        Public ReadOnly Property FullFileName As String
            Get
                Return _file.FullName
            End Get
        End Property

        Public ReadOnly Property PropertySets As PropertySets
            Get
                Return New PropertySets(_file)
            End Get
        End Property

        Public ReadOnly Property ReferencedDocumentDescriptors As DocumentDescriptorsEnumerator
            Get
                Dim references = _file.Section("References")
                Dim list As New List(Of DocumentDescriptor)
                If references IsNot Nothing Then
                    For Each entry In references.Entries
                        list.Add(New DocumentDescriptor With {.FullDocumentName = _file.ResolvePath(entry.Key)})
                    Next
                End If
                Return New DocumentDescriptorsEnumerator(list)
            End Get
        End Property

        Public ReadOnly Property SoftwareVersionSaved As SoftwareVersion
            Get
                Dim version = _file.DocumentValue("Version")
                If version Is Nothing Then Throw New IO.InvalidDataException("The document holds no version: " & _file.FullName)
                Return New SoftwareVersion With {.DisplayVersion = version}
            End Get
        End Property

        Public ReadOnly Property DocumentType As DocumentTypeEnum
            Get
                Select Case IO.Path.GetExtension(_file.FullName).ToLowerInvariant()
                    Case ".ipt" : Return DocumentTypeEnum.kPartDocumentObject
                    Case ".iam" : Return DocumentTypeEnum.kAssemblyDocumentObject
                    Case ".idw", ".dwg" : Return DocumentTypeEnum.kDrawingDocumentObject
                    Case Else : Return DocumentTypeEnum.kUnknownDocumentObject
                End Select
            End Get
        End Property

        ''' <summary>A part's or assembly's definition; a drawing has none (Nothing).</summary>
        Public ReadOnly Property ComponentDefinition As ComponentDefinition
            Get
                Dim factory As Boolean
                Boolean.TryParse(_file.DocumentValue("Factory"), factory)
                Select Case DocumentType
                    Case DocumentTypeEnum.kPartDocumentObject : Return New PartComponentDefinition With {.IsiPartFactory = factory}
                    Case DocumentTypeEnum.kAssemblyDocumentObject : Return New AssemblyComponentDefinition With {.IsiAssemblyFactory = factory}
                    Case Else : Return Nothing
                End Select
            End Get
        End Property

        ''' <summary>The whole file was read by Open, so nothing stays open.</summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class PropertySets
        Private ReadOnly _file As CadFile

        Friend Sub New(file As CadFile)
            _file = file
        End Sub

        ''' <summary>The set [Properties:name]; a set the document lacks throws.</summary>
        Public ReadOnly Property Item(Index As String) As PropertySet
            Get
                Dim section = _file.Section("Properties", Index)
                If section Is Nothing Then Throw New ArgumentException("No property set """ & Index & """ in " & _file.FullName)
                Return New PropertySet(section)
            End Get
        End Property
    End Class

    Public Class PropertySet
        Private ReadOnly _section As CadSection

        Friend Sub New(section As CadSection)
            _section = section
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _section.Entries.Count
            End Get
        End Property

        ''' <summary>Indexed from 1, as the API's collections are.</summary>
        Public ReadOnly Property Item(Index As Integer) As [Property]
            Get
                Dim entry = _section.Entries(Index - 1)
                Return New [Property] With {.Name = entry.Key, .Value = entry.Value}
            End Get
        End Property
    End Class

    Public Class [Property]
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class DocumentDescriptorsEnumerator
        Inherits ObjectModel.ReadOnlyCollection(Of DocumentDescriptor)

        Friend Sub New(list As IList(Of DocumentDescriptor))
            MyBase.New(list)
        End Sub
    End Class

    Public Class DocumentDescriptor
        Public Property FullDocumentName As String
    End Class

    Public Class SoftwareVersion
        Public Property DisplayVersion As String
    End Class

    Public Class ComponentDefinition
    End Class

    Public Class PartComponentDefinition
        Inherits ComponentDefinition
        Public Property IsiPartFactory As Boolean
    End Class

    Public Class AssemblyComponentDefinition
        Inherits ComponentDefinition
        Public Property IsiAssemblyFactory As Boolean
    End Class

End Namespace
