''' <summary>
''' Allgemein Funktionen um Klassen zu erweitern.
''' </summary>
Public Class Tools
	''' <summary>
	''' A Nothing collection gives an empty list and Nothing items are skipped. Each other item goes
	''' through CType, which throws if the item cannot be converted to T.
	''' </summary>
	Public Shared Function CastObjectCollectionTo(Of T)(objectCollection As IEnumerable) As List(Of T)
		Dim retData As New List(Of T)()
		If objectCollection Is Nothing Then Return retData
		For Each item In objectCollection
			If item IsNot Nothing Then
				retData.Add(CType(item, T))
			End If
		Next
		Return retData
	End Function

	''' <summary>
	''' Returns an empty string unless dpskey matches the expected access key exactly. Otherwise the
	''' version number picks which licence string is returned.
	''' </summary>
	Public Shared Function GetDokumentManagerKey(getLatestSupportedFileVersion As Integer, dpskey As String) As String
		If (Not dpskey.Equals("<DOCUMENT_MANAGER_ACCESS_KEY>")) Then
			Return ""
		Else
			' Only the first matching Case runs, so a bound shared by two ranges goes to the lower
			' one. For example, 10000 matches 9001 To 10000, 16000 matches 15000 To 16000, and
			' only 16001 or above reaches Is > 16000.
			Select Case getLatestSupportedFileVersion
				Case 7001 To 8000
					' The format is the licensee name, a colon, then comma-separated module
					' entries, each being a module name, a hyphen and its key.
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				' This range lists four module entries instead of the six used by the neighbouring
				' ranges.
				Case 8001 To 9000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				Case 9001 To 10000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				Case 10000 To 11000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				Case 11000 To 12000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				Case 12000 To 13000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				Case 13000 To 14000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				Case 14000 To 15000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				Case 15000 To 16000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",,swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",,swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",,swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",,swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",,swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY> "

				Case Is > 16000
					Return "<LICENSEE_NAME>:swdocmgr_general-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_previews-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_dimxpert-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_geometry-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_xml-<DOCUMENT_MANAGER_KEY>" +
							",swdocmgr_tessellation-<DOCUMENT_MANAGER_KEY>"
				' Reached for versions of 7000 or below, including zero and negative values.
				Case Else
					Return "<DEFAULT_DOCUMENT_MANAGER_KEY>"

			End Select
		End If
	End Function

End Class
