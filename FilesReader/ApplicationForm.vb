' Declares the fields for this part of ApplicationForm: a file count, a start time, output file
' names grouped by Inventor and Solidedge, a folder name, its file system entries, per-source
' property filters and several controls. Option Strict On rejects implicit narrowing and late
' binding here.
Option Strict On

Imports System.ComponentModel
Imports IO = System.IO
Imports SOLROTIA.FrameWork.Common
Imports SolidWorks.Interop.swdocumentmgr
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ApplicationForm
    Inherits System.Windows.Forms.Form

    Private _countAllfiles As Long
    Private _StartTime As Date
    Private _referencesFilename As String
    Private _referencesWithConfFilename As String
    Private _propertiesFilename As String
    Private _configurationsFilename As String
    Private _revisiontableFilename As String

    ''' <summary>
    ''' Name of File for Bom Exports.
    ''' </summary>
    Private _CutlistFilename As String

    Private _allDocumentFiles As String
    ''' <summary>
    ''' Shared, so one error file name serves every ApplicationForm instance.
    ''' </summary>
    Private Shared _errorFilename As String
    Private _versionFilename As String
    Private _logCircularReferences As String

    Private _referencesFilenameInventor As String
    Private _propertiesFilenameInventor As String
    Private _versionFilenameInventor As String
    Private _iFactoryFilenameInventor As String

    Private _referencesFilenameSolidedge As String
    Private _propertiesFilenameSolidedge As String
    Private _versionFilenameSolidedge As String
    Private _ShowInfo As Boolean

    Private _folderName As String
    ''' <summary>
    ''' FileSystemInfo is the base of both FileInfo and DirectoryInfo, so the list can hold files
    ''' and folders.
    ''' </summary>
    Private _fileObjects As List(Of IO.FileSystemInfo)
    Private _InvPropertiesFilter As String
    Private _SWPropertiesFilter As String
    Private _SEPropertiesFilter As String

    Private Const CNewDatabase As String = "<New database>"

    Private components As IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new control rebinds
    ''' those handlers.
    ''' </summary>
    Friend WithEvents lblVersion As TextBox
    Friend WithEvents ctrlProgress As ProgressBar
    Friend WithEvents lblProgress As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents chkIsIFactory As CheckBox
    Friend WithEvents txtiFactoryCSVFileInventor As TextBox
    Friend WithEvents btoViewiFactoryInventor As Button

End Class
