Namespace Dialogs
''' <summary>
''' Exposes a method that represents a modal window.
''' </summary>
<System.Runtime.InteropServices.ComImportAttribute(), _
 System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), _
 System.Runtime.InteropServices.GuidAttribute("b4db1657-70d7-485e-8e3e-6fcb5a5c1802")> _
 Interface IModalWindow
    ''' <summary>
    ''' Shows the window
    ''' </summary>
    ''' <param name="parent">Pointer to the owner window</param>
    ''' <returns>0 if successful, if otherwise, HRESULT of the error.</returns>
    ''' <remarks>
    ''' If the function succeeds, method returns S_OK. Otherwise, it returns 
    ''' an HRESULT error code. If the user cancels the dialog box, the return 
    ''' value is HRESULT_FROM_WIN32(ERROR_CANCELLED). If the application 
    ''' receives this error code, it should not display an error message because 
    ''' the user has intentionally canceled the operation.
    ''' </remarks>
    <System.Runtime.InteropServices.PreserveSig()> _
    Function Show( _
       <System.Runtime.InteropServices.In()> _
       ByVal parent As IntPtr) As Integer
End Interface
End Namespace
