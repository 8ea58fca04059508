' Stand-in, not Solid Edge's Revision Manager: the members of RevisionManager that FilesReader
' calls, under the API's documented names. It reads a stand-in document (CadStandIn.CadFile,
' format in CadFile.vb):
'   [References]   one linked path per line   Document.LinkedDocuments(seLinkTypeAll), each one's _FullName
' Solid Edge keeps a link's full path, so a document holds rooted paths here; a path that is not
' rooted is taken relative to the folder of the file that was opened.
Imports CadStandIn

Namespace RevisionManager

    Public Enum LinkTypeConstants
        seLinkTypeAll = 0
    End Enum

    Public Class Application
        ''' <summary>Opens a document; a missing or unreadable file throws.</summary>
        Public Function Open(Filename As String) As Document
            Return New Document(CadFile.Load(Filename))
        End Function
    End Class

    Public Class Document
        Private ReadOnly _path As String
        Private _file As CadFile

        Friend Sub New(file As CadFile)
            _file = file
            _path = file.FullName
        End Sub

        ''' <summary>A linked document, read only when its own links are asked for.</summary>
        Friend Sub New(path As String)
            _path = path
        End Sub

        Public ReadOnly Property _FullName As String
            Get
                Return _path
            End Get
        End Property

        Public ReadOnly Property LinkedDocuments(LinkType As LinkTypeConstants) As LinkedDocuments
            Get
                If _file Is Nothing Then _file = CadFile.Load(_path)
                Dim links As New List(Of Document)
                Dim references = _file.Section("References")
                If references IsNot Nothing Then
                    For Each entry In references.Entries
                        links.Add(New Document(_file.ResolvePath(entry.Key)))
                    Next
                End If
                Return New LinkedDocuments(links)
            End Get
        End Property
    End Class

    Public Class LinkedDocuments
        Private ReadOnly _links As List(Of Document)

        Friend Sub New(links As List(Of Document))
            _links = links
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _links.Count
            End Get
        End Property

        ''' <summary>Indexed from 1, as the API's collections are.</summary>
        Public ReadOnly Property Item(Index As Integer) As Document
            Get
                Return _links(Index - 1)
            End Get
        End Property
    End Class

End Namespace
