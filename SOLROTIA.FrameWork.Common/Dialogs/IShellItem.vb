Imports System.Runtime.InteropServices

Namespace Dialogs
''' <summary> Exposes methods that retrieve information about a Shell item. </summary>
<ComImportAttribute(), _
 InterfaceType(ComInterfaceType.InterfaceIsIUnknown), _
 Guid("43826D1E-E718-42EE-BC55-A1E261C37BFE")> _
Friend Interface IShellItem
    ''' <summary>Gets the handler specified by the passed handler ID GUID.</summary>
    ''' <param name="pbc">Pointer to an IBindCtx interface</param>
    ''' <param name="bhid">The handler ID GUID.</param>
    ''' <param name="riid">The GUID of the handler to be retrieved If successful returns an instance of the handler object.</param>
    ''' <param name="ppv">When this method returns, contains a pointer to the instance of the required handler object.</param>
    Sub BindToHandler( _
        <[In](), MarshalAs(UnmanagedType.Interface)> ByVal pbc As IntPtr, _
        <[In]()> ByRef bhid As Guid, _
        <[In]()> ByRef riid As Guid, _
        <Out()> ByRef ppv As IntPtr)

    ''' <summary>Gets the parent of the Shell item.</summary>
    ''' <param name="ppsi">When this method returns, contains a pointer to the parent Shell item's IShellItem interface.</param>
    Sub GetParent( _
        <Out(), MarshalAs(UnmanagedType.Interface)> ByRef ppsi As IShellItem)

    ''' <summary>Gets the display name of the Shell item.</summary>
    ''' <param name="sigdnName">A value from the SIGDN enumeration that specifies the form of the returned name</param>
    ''' <param name="ppszName">When this method returns, contains a pointer to a null-terminated Unicode string with the display name.</param>
    Sub GetDisplayName( _
        <[In]()> ByVal sigdnName As SIGDN, _
        <Out(), MarshalAs(UnmanagedType.LPWStr)> ByRef ppszName As String)

    ''' <summary>Gets the value of the specified attribute for the Shell item.</summary>
    ''' <param name="sfgaoMask">A bitwise OR of flags from the SFGAO enumeration that specifies the attributes to retrieve.</param>
    ''' <param name="psfgaoAttribs">When this method returns, contains a bitwise OR of flags from the SFGAO enumeration that includes the specified attributes.</param>
    Sub GetAttributes( _
        <[In]()> ByVal sfgaoMask As UInteger, _
        <Out()> ByRef psfgaoAttribs As UInteger)

    ''' <summary>Compares this Shell item with another and gets the result.</summary>
    ''' <param name="psi">The Shell items IShellItem interface with which to compare.</param>
    ''' <param name="hint">Comparison hint</param>
    ''' <param name="piOrder">When this method returns, contains an integer indicates the result</param>
    Sub Compare( _
        <[In](), MarshalAs(UnmanagedType.Interface)> ByVal psi As IShellItem, _
        <[In]()> ByVal hint As UInteger, _
        <Out()> ByRef piOrder As Int32)

    ''' <summary> Specifies the display name to retrieve with IShellItem::GetDisplayName. </summary>
    Enum SIGDN As Integer
        ''' <summary>
        ''' SIGDN is a 32-bit value, so the enum is an Integer. The hex literals have no type suffix and
        ''' Visual Basic reads each one as a 32-bit Integer, so &amp;H80018001 keeps its bits as written.
        ''' </summary>
        SIGDN_NORMALDISPLAY = &H0
        SIGDN_PARENTRELATIVEPARSING = &H80018001
        SIGDN_DESKTOPABSOLUTEPARSING = &H80028000
        SIGDN_PARENTRELATIVEEDITING = &H80031001
        SIGDN_DESKTOPABSOLUTEEDITING = &H8004C000
        SIGDN_FILESYSPATH = &H80058000
        SIGDN_URL = &H80068000
        SIGDN_PARENTRELATIVEFORADDRESSBAR = &H8007C001
        SIGDN_PARENTRELATIVE = &H80080001
    End Enum

End Interface
End Namespace
