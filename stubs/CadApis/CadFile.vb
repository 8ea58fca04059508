' Stand-in, not the CAD systems' code: the document file that every CAD stand-in here reads.
'
' A stand-in document is a UTF-8 text file:
'   line 1          CAD STAND-IN DOCUMENT   (any other first line: the file can't be read)
'   # text          a comment; blank lines are skipped too
'   [Kind]          starts a section; [Kind:Argument] names a set, configuration or item
'   key=value       an entry of the section, split at the first "="; a line without "=" is a
'                   key with an empty value. Entries keep their order.
' Which sections and keys each CAD system reads is written at the top of its stand-in and in the
' README. A path that is not rooted is taken relative to the document's folder.
' SOLIDWORKS documents (SwDocumentMgr/, details there): [Document] version=; [CustomProperties] and
' [ConfigurationProperties:CONF] name=value[|type[|linked to]]; [Configuration:CONF] bom=;
' [Component:CONF] file= configuration= suppressed= excluded= virtual=, one per instance;
' [ExternalReference] file= virtual= modified=, one per reference; [CutListItem:CONF] name=
' quantity= and properties; [RevisionTable:NAME] row=cell|cell|...; [Preview] png=<Base64>.
' Inventor documents (Inventor/): [Document] Version= Factory=True; [Properties:SET] name=value, SET
' e.g. "Inventor Summary Information"; [References] one referenced path per line.
' Solid Edge documents (SolidEdge/): [Properties:SET] name=value, SET e.g. "SummaryInformation",
' "Custom"; [References] one linked full path per line; [Preview] png=<Base64>.
Namespace CadStandIn

    Public Class CadSection
        Public Property Kind As String
        Public Property Argument As String = ""
        Public ReadOnly Property Entries As New List(Of KeyValuePair(Of String, String))

        ''' <summary>The value of the first entry with this key (case-insensitive), else Nothing.</summary>
        Public Function Item(key As String) As String
            For Each entry In Entries
                If String.Equals(entry.Key, key, StringComparison.OrdinalIgnoreCase) Then Return entry.Value
            Next
            Return Nothing
        End Function
    End Class

    Public Class CadFile
        Public Const Header As String = "CAD STAND-IN DOCUMENT"

        Public ReadOnly Property FullName As String
        Public ReadOnly Property Sections As New List(Of CadSection)

        Private Sub New(fullName As String)
            Me.FullName = fullName
        End Sub

        ''' <summary>
        ''' Reads a stand-in document. A missing file throws FileNotFoundException, a file without
        ''' the header line throws InvalidDataException.
        ''' </summary>
        Public Shared Function Load(path As String) As CadFile
            Dim lines = IO.File.ReadAllLines(path, Text.Encoding.UTF8)
            If lines.Length = 0 OrElse lines(0).Trim() <> Header Then
                Throw New IO.InvalidDataException("Not a readable CAD document: " & path)
            End If
            Dim doc As New CadFile(IO.Path.GetFullPath(path))
            Dim current As CadSection = Nothing
            For Each raw In lines.Skip(1)
                Dim line = raw.Trim()
                If line.Length = 0 OrElse line.StartsWith("#") Then Continue For
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    Dim name = line.Substring(1, line.Length - 2)
                    Dim colon = name.IndexOf(":"c)
                    current = New CadSection With {.Kind = If(colon < 0, name, name.Substring(0, colon)).Trim()}
                    If colon >= 0 Then current.Argument = name.Substring(colon + 1).Trim()
                    doc.Sections.Add(current)
                ElseIf current IsNot Nothing Then
                    Dim eq = line.IndexOf("="c)
                    If eq < 0 Then
                        current.Entries.Add(New KeyValuePair(Of String, String)(line, ""))
                    Else
                        current.Entries.Add(New KeyValuePair(Of String, String)(line.Substring(0, eq).Trim(), line.Substring(eq + 1).Trim()))
                    End If
                End If
            Next
            Return doc
        End Function

        ''' <summary>All sections of one kind, in file order.</summary>
        Public Function SectionsOf(kind As String) As List(Of CadSection)
            Return Sections.Where(Function(s) String.Equals(s.Kind, kind, StringComparison.OrdinalIgnoreCase)).ToList()
        End Function

        ''' <summary>The section [kind] or [kind:argument], or Nothing.</summary>
        Public Function Section(kind As String, Optional argument As String = "") As CadSection
            Return SectionsOf(kind).FirstOrDefault(Function(s) String.Equals(s.Argument, argument, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>A value of the [Document] section, or Nothing.</summary>
        Public Function DocumentValue(key As String) As String
            Dim doc = Section("Document")
            Return If(doc Is Nothing, Nothing, doc.Item(key))
        End Function

        ''' <summary>A referenced path as the document holds it, rooted at the document's folder when relative.</summary>
        Public Function ResolvePath(path As String) As String
            If IO.Path.IsPathRooted(path) Then Return path
            Return IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(FullName), path))
        End Function
    End Class

End Namespace
