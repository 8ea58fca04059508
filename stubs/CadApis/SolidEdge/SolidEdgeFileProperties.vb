' Stand-in, not Solid Edge's file properties library: the members of SolidEdgeFileProperties that
' FilesReader calls, under the API's documented names. It reads a stand-in document
' (CadStandIn.CadFile, format in CadFile.vb) and never writes it:
'   [Properties:<set name>]   name=value, one line per property   PropertySets.Item("<set name>"), e.g.
'                             "SummaryInformation", "Custom", "ProjectInformation", "MechanicalModeling";
'                             a set the document lacks can't be found
Imports CadStandIn

Namespace SolidEdgeFileProperties

    Public Class PropertySets
        Private _file As CadFile

        ''' <summary>Reads the document; a missing or unreadable file throws.</summary>
        Public Sub Open(Filename As String, Optional [ReadOnly] As Boolean = False)
            _file = CadFile.Load(Filename)
        End Sub

        ''' <summary>The set [Properties:name]; a set the document lacks throws.</summary>
        Public ReadOnly Property Item(Index As String) As Properties
            Get
                If _file Is Nothing Then Throw New InvalidOperationException("No document is open.")
                Dim section = _file.Section("Properties", Index)
                If section Is Nothing Then Throw New ArgumentException("No property set """ & Index & """ in " & _file.FullName)
                Return New Properties(section)
            End Get
        End Property

        Public Sub Close()
            _file = Nothing
        End Sub
    End Class

    Public Class Properties
        Private ReadOnly _section As CadSection

        Friend Sub New(section As CadSection)
            _section = section
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _section.Entries.Count
            End Get
        End Property

        ''' <summary>Indexed from 0, as this library's collections are.</summary>
        Public ReadOnly Property Item(Index As Integer) As [Property]
            Get
                Dim entry = _section.Entries(Index)
                Return New [Property] With {.Name = entry.Key, .Value = entry.Value}
            End Get
        End Property
    End Class

    Public Class [Property]
        Public Property Name As String
        Public Property Value As Object
    End Class

End Namespace
