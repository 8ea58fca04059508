' Reads one CAD file and writes its properties, references, versions and related data as
' semicolon-separated records to output files, one file per kind of data. The extension picks a
' Solid Edge, Inventor or SOLIDWORKS reader object, and the form's checkboxes pick which steps
' run. Each reader is loaded first and then queried. After each query, a non-empty ErrorMessage is
' recorded through AddError and cleared, so the next step only sees its own messages. Fields are
' wrapped in double quotes, with embedded quotes doubled, and every path that does not return
' explicitly reaches the shared exit and returns False.
Imports System.Collections.Generic
Imports SolidWorks.Interop.swdocumentmgr
Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports System.IO

Partial Public Class ApplicationForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns True only after a completed Inventor or SOLIDWORKS pass. A failed load, an unhandled
	''' exception, a skipped or unknown file, or any Solid Edge file gives False. arrFiles and
	''' mainFolder are only passed on to the reference lookups.
	''' </summary>
	Public Function AnalyseFile(ByVal Filename As String, ByVal arrFiles As System.Collections.ArrayList(), ByVal mainFolder As String) As Boolean
		Dim FoundReferences As Hashtable = Nothing
		Dim Drawingstable As Hashtable = Nothing
		Dim AllProperties As Hashtable = Nothing
		Dim stProperties As New List(Of SWDocumentManager.stProperty)

		Dim InvProperties As New List(Of InvApprenticeServer.stProperty)

		Dim AllpropertiesSEFP As New List(Of SEFileProperties.stProperty)

		' Set only for files named exactly "_SLDPRT", "_SLDASM" or "_SLDDRW", and deleted for
		' those names once the SOLIDWORKS pass ends.
		Dim tempfilename As String = Nothing

		Try
			' Read once per file and passed as the last argument of every log call below.
			_ShowInfo = chkShowLog.Checked
			' The name keeps its extension and is upper-cased, so every comparison below ignores
			' case; for example "part.sldprt" becomes "PART.SLDPRT".
			Dim filebasename As String = Path.GetFileName(Filename).ToUpper
			Dim filext As String = Path.GetExtension(Filename).ToUpper
			' Such names produce no output records and return False.
			If filebasename.StartsWith("~") Then GoTo cont
			' A file named exactly "_SLDPRT" has no extension, so these lines give it one and send
			' it into the SOLIDWORKS branch.
			If filebasename = "_SLDPRT" Then filext = ".SLDPRT"
			If filebasename = "_SLDASM" Then filext = ".SLDASM"
			If filebasename = "_SLDDRW" Then filext = ".SLDDRW"

			_SWPropertiesFilter = TXTSWPropertiesFilter.Text
			' A lone ";" later means that every SOLIDWORKS property is written.
			If _SWPropertiesFilter.Length = 0 Then _SWPropertiesFilter = ";"

			Select Case filext.ToUpper
				Case ".PAR", ".PSM", ".ASM", ".DFT"

					If chkSolidEdge.Checked Then
						Dim tempfolder As String = Path.GetTempPath
						' A GUID without hyphens has 32 hex characters, and Substring(6) keeps the
						' last 26 of them as a per-call prefix for the copy's name.
						Dim SEguid As String = System.Guid.NewGuid.ToString.Replace("-", "").Substring(6)
						' Every underscore becomes "temp.", so "_A.PAR" becomes "temp.A.PAR" after
						' the prefix, and a name without underscores is kept as is.
						Dim SEFilename As String = tempfolder & SEguid & Replace(filebasename, "_", "temp.")

						'check solidedgeproperties
						Dim SEFPProps As SEFileProperties = New SEFileProperties()
						With SEFPProps
							.ErrorMessage = ""
							Try
								If chkWithPropertiesSolidEdge.Checked Then

									.Filename = Filename
									' A failed load is turned into an exception so that the Catch
									' below writes the error record and returns before any
									' references are read.
									If Not .Load() Then Throw New Exception(.ErrorMessage)
									AllpropertiesSEFP = .GetAllProperties()
									For Each stproperty In AllpropertiesSEFP
										' This is a case-sensitive substring test on the filter
										' text. An empty filter lets every property through.
										If _SEPropertiesFilter.IndexOf(stproperty.Name) >= 0 Or _SEPropertiesFilter.Length = 0 Then

											' Fields: file, name, configuration, value,
											' compatibility flag, and result text, with a trailing
											' ";".
											FileHandler.WriteASCIIFileUTF8(_propertiesFilenameSolidedge, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & Replace(stproperty.Name, Chr(34), Chr(34) & Chr(34)) & Chr(34) & ";" & Chr(34) & stproperty.Configuration & Chr(34) & ";" & Chr(34) & Replace(stproperty.Value, Chr(34), Chr(34) & Chr(34)) & Chr(34) & ";" & Chr(34) & stproperty.EXPERIENCECompatible & Chr(34) & ";" & Chr(34) & stproperty.EXPERIENCEResultString & Chr(34) & ";")
											log(vbTab & stproperty.Name & "@" & stproperty.Configuration & "=" & stproperty.Value, False, _ShowInfo)
										End If
									Next
									' DoEvents processes pending window messages, so the form
									' repaints and reacts while files are handled one after
									' another.
									Application.DoEvents
									Application.DoEvents
									Application.DoEvents
								End If
							Catch ex As Exception
								log("Error:" & ex.Message, False, _ShowInfo)
								FileHandler.WriteASCIIFileUTF8(_errorFilename, True, Filename & ";" & ex.Message)

								Return False
							End Try
						End With
						SEFPProps = Nothing

						'Get References
						If chkWithReferencesSolidEdge.Checked Then
							Dim SERevMgr As SolidEdgeRevisionManager = New SolidEdgeRevisionManager()
							With SERevMgr

								.ErrorMessage = ""
								' References come from a copy at the temp path built above,
								' not from Filename.
								FileHandler.FileCopy(Filename, SEFilename)
								.Filename = SEFilename
								.Load()
								FoundReferences = .GetXRefstoHashtable(arrFiles, mainFolder)
								' The copy is deleted straight after the lookup, before its error
								' message is examined.
								FileHandler.FileDelete(SEFilename)

								If .ErrorMessage.Length <> 0 Then
									AddError(Filename, .ErrorMessage)
									.ErrorMessage = vbNullString
								End If

								Application.DoEvents
								Application.DoEvents
								If FoundReferences.Count > 0 Then
									For Each refE As DictionaryEntry In FoundReferences
										Log(vbTab & "-->" & refE.Value, False, _ShowInfo)

										' Tabs are removed, so each reference value becomes a
										' single quoted field.
										FileHandler.WriteASCIIFileUTF8(_referencesFilenameSolidedge, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & refE.Value.ToString.Replace(vbTab, "") & Chr(34))
									Next
								End If

							End With
							SERevMgr = Nothing
						End If
					End If

					' Exit Function leaves with the function's default value, False, whether or
					' not the Solid Edge steps ran.
					Exit Function

				Case ".IPT", ".IAM", ".IDW"
					If chkInventor.Checked Then
						Dim InvApprentice As InvApprenticeServer = New InvApprenticeServer()
						With InvApprentice

							.ErrorMessage = ""
							Dim tempfolder As String = Path.GetTempPath
							' Load reads the original file. This temp-path name is only used by
							' the delete after close.
							Dim InvFilename As String = tempfolder & Replace(filebasename, "_", "temp.")
							.Filename = Filename

							If .Load() Then
								' Load can succeed and still leave a message. It is recorded and
								' cleared so that later checks report only new messages.
								If .ErrorMessage.Length <> 0 Then
									AddError(Filename, .ErrorMessage)
									.ErrorMessage = vbNullString
								End If
								' Only parts and assemblies are checked; .IDW drawings skip this
								' record.
								If chkIsIFactory.Checked And (filext.ToUpper = ".IPT" Or filext.ToUpper = ".IAM")

									Dim isIFac As Boolean = .IsIFactory()
									Log("IsIFactory=" & isIFac, False, _ShowInfo)
									FileHandler.WriteASCIIFileUTF8(_iFactoryFilenameInventor, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & isIFac & Chr(34))
								End If
								If chkWithDocVersionInventor.Checked Then
									Dim version As String
									version = .GetDocumentVersion()
									If .ErrorMessage.Length <> 0 Then
										AddError(Filename, .ErrorMessage)
										.ErrorMessage = vbNullString
									End If

									Application.DoEvents
									Application.DoEvents
									Application.DoEvents
									Log("Version=" & version, False, _ShowInfo)
									FileHandler.WriteASCIIFileUTF8(_versionFilenameInventor, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & version & Chr(34))
								End If
								Application.DoEvents
								Application.DoEvents
								Application.DoEvents
								If chkWithReferencesInventor.Checked Then

									Dim Foldersarray As String()
									' With the upgrade pool option on, the lookup gets the folders
									' typed in the text box, split on ";". Otherwise it gets
									' Nothing.
									If chkINVforUpgradePool.Checked Then Foldersarray = txtINVPoolfolder.Text.Split(";") Else Foldersarray = Nothing

									'Get References for Inventor
									FoundReferences = .GetXRefstoHashtable(arrFiles, mainFolder, Foldersarray)

									If .ErrorMessage.Length <> 0 Then
										AddError(Filename, .ErrorMessage)
										.ErrorMessage = vbNullString
									End If

									Application.DoEvents
									Application.DoEvents
									If FoundReferences.Count > 0 Then

										For Each refE As DictionaryEntry In FoundReferences
											Log(vbTab & "-->" & refE.Value, False, _ShowInfo)
											' Each tab becomes a quote-semicolon-quote sequence,
											' so every tab-separated part becomes its own column;
											' "a<TAB>b" is written as "file";"a";"b".
											FileHandler.WriteASCIIFileUTF8(_referencesFilenameInventor, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & refE.Value.ToString.Replace(vbTab, Chr(34) & ";" & Chr(34)) & Chr(34))
										Next
									End If
								End If

								If chkWithDocPropertiesInventor.Checked Then
									InvProperties = .GetAllProperties()
									For Each stProperty In InvProperties
										' A filter of 0 or 1 characters writes every property.
										' Otherwise the same substring test as the Solid Edge filter
										' applies.
										If _InvPropertiesFilter.IndexOf(stProperty.Name) >= 0 Or _InvPropertiesFilter.Length < 2 Then

											FileHandler.WriteASCIIFileUTF8(_propertiesFilenameInventor, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & Replace(stProperty.Name, Chr(34), Chr(34) & Chr(34)) & Chr(34) & ";" & Chr(34) & stProperty.Configuration & Chr(34) & ";" & Chr(34) & Replace(stProperty.Value, Chr(34), Chr(34) & Chr(34)) & Chr(34))
											log(vbTab & stProperty.Name & "@" & stProperty.Configuration & "=" & stProperty.Value, False, _ShowInfo)
										End If
									Next
									If .ErrorMessage.Length <> 0 Then
										AddError(Filename, .ErrorMessage)
										.ErrorMessage = vbNullString
									End If
								End If

								' The document is closed before the temp-path delete and the
								' return.
								.close()
								Application.DoEvents
								Application.DoEvents
								Application.DoEvents
								FileHandler.FileDelete(InvFilename)
							Else
								log("Error:" & .ErrorMessage, False, _ShowInfo)
								FileHandler.WriteASCIIFileUTF8(_errorFilename, True, Filename & ";" & .ErrorMessage)

								Return False

							End If
						End With
						InvApprentice = Nothing
						' Reached after every enabled Inventor step has run; failures inside those
						' steps only add error records.
						Return True
					End If
					' With Inventor unchecked, control falls to the shared exit and returns False.
					Exit Select

				Case ".SLDPRT", ".SLDASM", ".SLDDRW"

					'SOLIDWORKS

					If chkSOLIDWORKS.Checked Then

						Dim SWDMDocument As SWDocumentManager = New SWDocumentManager()

						Dim SWPropertiesFilterArray As String()
						' Despite its name, this array is only passed as the folder list of the
						' reference lookups, and it is reassigned before each one.
						SWPropertiesFilterArray = _SWPropertiesFilter.Split(";")

						With SWDMDocument

							.ErrorMessage = ""
							If filebasename = "_SLDPRT" Or filebasename = "_SLDASM" Or filebasename = "_SLDDRW" Then
								Dim tempfolder As String = Path.GetTempPath

								tempfilename = tempfolder & Replace(filebasename, "_", "temp.")
								.Filename = Filename
							End If

							.Filename = Filename
							' Set before Load, which follows.
							.ForUpgrade = chkSWForUpgradePool.Checked

							If .Load() Then

								If .ErrorMessage.Length <> 0 Then
									AddError(.Filename, .ErrorMessage)
									.ErrorMessage = vbNullString
								End If

								'Version
								If chkWithDocVersion.Checked Then

									Dim strVersion As String
									' Any exception while reading the version is swallowed, with
									' no error record.
									Try

										strVersion = .swDocMgrGetDocumentVersion()
										If .ErrorMessage.Length <> 0 Then
											AddError(Filename, .ErrorMessage)
											.ErrorMessage = vbNullString
										End If

										Application.DoEvents()
										Log(vbTab & "Version=" & strVersion, False, _ShowInfo)
										FileHandler.WriteASCIIFileUTF8(_versionFilename, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & strVersion & Chr(34))
									Catch

									End Try
								End If

								'Revisiontable
								If filebasename.ToUpper.EndsWith("SLDDRW") Then
									' EndsWith matches both ".SLDDRW" files and the bare "_SLDDRW"
									' name.
									If chkSWDrawingsRevisionTable.Checked Then

										Try
											Drawingstable = .GetDrawingsRevisionTable()

											If Drawingstable.Count > 0
												For Each Drw As DictionaryEntry In Drawingstable

													Log(vbTab & "RevisionTable:" & Drw.Value, False, _ShowInfo)
													' The table text is written after the quoted file
													' name without quotes of its own, and its tabs are
													' removed.
													FileHandler.WriteASCIIFileUTF8(_revisiontableFilename, True, Chr(34) & Filename & Chr(34) & ";" & Drw.Value.ToString.Replace(vbTab, ""))
												Next
											End If
										Catch

										End Try
									End If
								End If

								'Cutlist
								If filebasename.ToUpper.EndsWith("SLDPRT") Then
									If chkWithDocCutListItems.Checked Then

										Try
											Dim Cutlistitems As String = String.Empty
											Dim TempCutlistitems As Hashtable = .GetAllCutlistItems()

											If TempCutlistitems.Count > 0

												For Each cutlist As DictionaryEntry In TempCutlistitems
													Cutlistitems = String.Empty
													' The first "|" segment of the key is dropped and
													' the rest is written as columns; key "A|B|C"
													' becomes "B|C|" and then "B;C;".
													Dim CutlistPartInfo() As String = cutlist.Key.split("|")

													For i As Integer = 1 To CutlistPartInfo.Length - 1

														Cutlistitems += CutlistPartInfo(i) & "|"

													Next

													Log(vbTab & "CutListItems:" & Cutlistitems, False, _ShowInfo)
													FileHandler.WriteASCIIFileUTF8(_CutlistFilename, True, Chr(34) & Filename & Chr(34) & ";" & Cutlistitems.Replace("|", ";"))
												Next
											End If
										Catch
										End Try
									End If
								End If
								'References
								If chkWithReferences.Checked Then

									Try

										' The same folder choice as in the Inventor branch, here
										' taken from the SOLIDWORKS pool text box.
										If chkSWForUpgradePool.Checked Then
											SWPropertiesFilterArray = txtSWPoolfolder.Text.Split(";")
										Else
											SWPropertiesFilterArray = Nothing
										End If

										'Get References for Solidworks
										FoundReferences = .GetXRefstoHashtable(arrFiles, mainFolder, SWPropertiesFilterArray)

										If .ErrorMessage.Length <> 0 Then
											AddError(Filename, .ErrorMessage)
											.ErrorMessage = vbNullString
										End If

										Application.DoEvents
										Application.DoEvents
										If FoundReferences.Count > 0 Then

											For Each refE As DictionaryEntry In FoundReferences
												' After tabs and quotes are removed, the first ";"
												' field is treated as a path. For example,
												' "C:\x.sldprt;cfg" gives "C:\x.sldprt", which is
												' then checked on disk when this line runs.
												Dim CheckifExists As String = refE.Value.replace(vbTab, "").Replace(Chr(34), "").Split(";")(0)
												Dim _CheckifExists As Boolean = System.IO.File.Exists(CheckifExists)

												' The last column is "1" when that path exists and
												' "0" when it does not.
												FileHandler.WriteASCIIFileUTF8(_referencesFilename, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & refE.Value.ToString.Replace(vbTab, "") & Chr(34) & ";" & Chr(34) & IIf(_CheckifExists, "1", "0") & Chr(34))
												Log(vbTab & "-->" & refE.Value, False, _ShowInfo)

											Next
										End If
									Catch ex As Exception
										' A failure here is recorded, and the remaining SOLIDWORKS
										' steps still run.
										AddError(Filename, ex.Message)
									End Try

								End If

								If chkWithReferencesAndConfigurations.Checked Then

									Try
										If chkSWForUpgradePool.Checked Then
											SWPropertiesFilterArray = txtSWPoolfolder.Text.Split(";")
										Else
											SWPropertiesFilterArray = Nothing
										End If

										'Get References with Configurations for Solidworks
										FoundReferences = .GetXRefsWithConftoHashtable(mainFolder, SWPropertiesFilterArray)

										If .ErrorMessage.Length <> 0 Then
											AddError(Filename, .ErrorMessage)
											.ErrorMessage = vbNullString
										End If

										Application.DoEvents
										Application.DoEvents
										If FoundReferences.Count > 0 Then

											For Each refE As DictionaryEntry In FoundReferences

												' Here the path is the second field. A value without
												' ";" throws, and the Catch records the error and ends
												' the loop for this file.
												Dim CheckifExists As String = refE.Value.replace(vbTab, "").replace(Chr(34), "").split(";")(1)
												Dim _CheckifExists As Boolean = System.IO.File.Exists(CheckifExists)
												FileHandler.WriteASCIIFileUTF8(_referencesWithConfFilename, True, Chr(34) & Filename & Chr(34) & ";" & Chr(34) & refE.Value.ToString.Replace(vbTab, "") & Chr(34) & ";" & Chr(34) & IIf(_CheckifExists, "1", "0") & Chr(34))

												Log(vbTab & "-->" & refE.Value, False, _ShowInfo)

											Next
										End If
									Catch ex As Exception
										AddError(Filename, ex.Message)
									End Try
								End If

								'DocProperties
								If chkWithDocProperties.Checked Then

									Try
										stProperties = .GetAllProperties()

										If .ErrorMessage.Length <> 0 Then
											AddError(Filename, .ErrorMessage)
											.ErrorMessage = vbNullString
										End If

										' Each name is matched as a whole entry, ";NAME;", without
										' regard to case, e.g. filter "Title" becomes "Title;".
										If Not _SWPropertiesFilter.EndsWith(";") Then _SWPropertiesFilter &= ";"

										For Each stProperty In stProperties
											' A filter still equal to ";" is the blank filter set
											' at the start, and lets every property through.
											If (";" & _SWPropertiesFilter.ToUpper).Contains(";" & stProperty.Name.ToUpper & ";") Or _SWPropertiesFilter = ";" Or _SWPropertiesFilter.Length = 0 Then
												Dim testresult As String = ""
												' Quotes are doubled before both the record and the
												' EXPERIENCE check, so the check receives the
												' escaped text.
												Dim strTempProperty1 As String = stProperty.Name.Replace(Chr(34), Chr(34) & Chr(34))
												Dim strTempProperty2 As String = stProperty.Configuration.Replace(Chr(34), Chr(34) & Chr(34))
												Dim strTempProperty3 As String = stProperty.Value.Replace(Chr(34), Chr(34) & Chr(34))
												Dim sb As New Text.StringBuilder()

												sb.Append(Chr(34) & Filename & Chr(34) & ";")
												sb.Append(Chr(34) & strTempProperty1 & Chr(34) & ";")
												sb.Append(Chr(34) & strTempProperty2 & Chr(34) & ";")
												sb.Append(Chr(34) & strTempProperty3 & Chr(34) & ";")
												' This append runs before the next one, so
												' testresult is read only after FilePropertyCheck
												' has been given it.
												sb.Append(Chr(34) & EXPERIENCE.FilePropertyCheck(strTempProperty1, strTempProperty3, testresult) & Chr(34) & ";")
												sb.Append(Chr(34) & testresult & Chr(34))

												FileHandler.WriteASCIIFileUTF8(_propertiesFilename, True, sb.ToString())
												log(vbTab & strTempProperty1 & "@" & strTempProperty2 & "=" & strTempProperty3, False, _ShowInfo)
											End If
										Next
									Catch ex As Exception
										AddError(Filename, ex.Message)
									End Try
								End If

								If chkGetAllConfigurationnames.Checked Then
									Try
										Dim result As String = ""
										' Each entry's key and value are written as separate
										' quoted columns, followed by the check and its result
										' text.
										AllProperties = .GetAllConfigurationNames()
										If .ErrorMessage.Length <> 0 Then
											AddError(Filename, .ErrorMessage)
											.ErrorMessage = vbNullString
										End If
										For Each Conf As DictionaryEntry In AllProperties
											Dim strConftemp1 As String = Conf.Key.ToString.Replace(Chr(34), Chr(34) & Chr(34))
											Dim strConftemp2 As String = Conf.Value.ToString.Replace(Chr(34), Chr(34) & Chr(34))

											Dim sb As New Text.StringBuilder()

											sb.Append(Chr(34) & Filename & Chr(34) & ";")
											sb.Append(Chr(34) & strConftemp1 & Chr(34) & ";")
											sb.Append(Chr(34) & strConftemp2 & Chr(34) & ";")
											sb.Append(Chr(34) & EXPERIENCE.ConfigurationCheck(strConftemp1, result) & Chr(34) & ";")
											sb.Append(Chr(34) & result & Chr(34))

											FileHandler.WriteASCIIFileUTF8(_configurationsFilename, True, sb.ToString())

											' The log shows the unescaped key and value.
											Log(vbTab & Filename & "@" & Conf.Key.ToString & "|" & Conf.Value.ToString, False, _ShowInfo)

										Next
									Catch
									End Try
								End If

								If chkExtractBitmap.Checked Then
									'Extract Bitmaps
									Try
										' A False result is recorded with the reader's message.
										' Exceptions from the preview step are swallowed.
										If .GetPreview() = False Then
											AddError(Filename, .ErrorMessage)
											.ErrorMessage = vbNullString
										End If
									Catch
									End Try
								End If

								' Closed only after a successful load; a failed load returns
								' through the Else branch without closing.
								.close()
								Application.DoEvents()

								SWDMDocument = Nothing

							Else
								log("ERROR:" & .ErrorMessage, False, _ShowInfo)
								FileHandler.WriteASCIIFileUTF8(_errorFilename, True, Filename & ";" & .ErrorMessage)

								Return False
							End If
						End With
						' The delete runs only for the bare "_SLD..." names that set tempfilename,
						' and after the reader is released.
						If filebasename = "_SLDPRT" Or filebasename = "_SLDASM" Or filebasename = "_SLDDRW" Then FileHandler.FileDelete(tempfilename)
						Return True
					End If
					Exit Select
				Case Else
			End Select
		Catch ex As Exception

			' ex.ToString includes the stack trace in both the log and the error file. The start
			' button is re-enabled so the user can run again.
			log("ERROR:" & ex.ToString, False, _ShowInfo)
			FileHandler.WriteASCIIFileUTF8(_errorFilename, True, Filename & ";" & ex.ToString)
			btoStart.Enabled = True
		End Try
' The shared exit for skipped names, unchecked branches, unknown extensions and caught exceptions.
cont:
		Return False
	End Function
End Class
