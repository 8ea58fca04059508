Imports System.Runtime.InteropServices

Namespace Dialogs
''' <summary> Exposes methods that retrieve information about a set of Shell items. </summary>
<ComImportAttribute(), _
 InterfaceType(ComInterfaceType.InterfaceIsIUnknown), _
 Guid("B63EA76D-1F85-456F-A19C-48159EFA858B")> _
Friend Interface IShellItemArray
    ''' <summary>Gets an instance of the handler specified by the passed handler ID GUID.</summary>
    ''' <param name="pbc">A pointer to an IBindCtx interface. Optional. Can be NULL.</param>
    ''' <param name="rbhid">The handler ID GUID.</param>
    ''' <param name="riid">The Interface ID (IID) to be retrieved.</param>
    ''' <param name="ppvOut">When this method returns, contains a pointer to the specified interface (specified by riid).</param>
    Sub BindToHandler( _
        <[In](), MarshalAs(UnmanagedType.Interface)> _
            ByVal pbc As IntPtr, _
        <[In]()> ByRef rbhid As Guid, _
        <[In]()> ByRef riid As Guid, _
        <Out()> ByRef ppvOut As IntPtr)

    ''' <summary>Gets the property store object associated with the Shell items in the current IShellItemArray object.</summary>
    ''' <param name="Flags">Property store flags, which are members of the GETPROPERTYSTOREFLAGS enumeration.</param>
    ''' <param name="riid">The GUID of the property store being requested. If the Shell items in this array represent urls or can be converted to URLs, the IPropertyStore interface should be requested.</param>
    ''' <param name="ppv">When this method returns, contains the requested property store interface.</param>
    Sub GetPropertyStore( _
        <[In]()> ByVal Flags As Int32, _
        <[In]()> ByRef riid As Guid, _
        <Out()> ByRef ppv As IntPtr)

    ''' <summary>Gets the description of the Shell items in the current IShellItemArray.</summary>
    ''' <param name="keyType">Pointer to a REFPROPERTYKEY that defines the type of property description to retrieve.</param>
    ''' <param name="riid">A REFIID for the description required. Use IPropertyDescriptionList, to make the capabilities of the description object less generic.</param>
    ''' <param name="ppv">When this method returns, contains the pointer to description object requested by riid. Otherwise, a NULL pointer.</param>
    Sub GetPropertyDescriptionList( _
        <[In]()> ByRef keyType As PROPERTYKEY, _
        <[In]()> ByRef riid As Guid, _
        <Out()> ByRef ppv As IntPtr)

    ''' <summary>Gets the attributes of the shell items contained in this array.</summary>
    ''' <param name="dwAttribFlags">Members of the SIATTRIBFLAGS enumeration that specify the relationship of items in the array to evaluate. The default (SIATTRIBFLAGS_AND) is that all of the items must have all of the attributes requested.</param>
    ''' <param name="sfgaoMask">Combination of SFGAO flags that specify the attributes to retrieve..</param>
    ''' <param name="psfgaoAttribs">When this method returns, contains a combination of one or more of the SFGAO flags that are the results.</param>
    Sub GetAttributes( _
        <[In]()> ByVal dwAttribFlags As SIATTRIBFLAGS, _
        <[In]()> ByVal sfgaoMask As UInteger, _
        <Out()> ByRef psfgaoAttribs As UInteger)

    ''' <summary>Gets the number items contained in this Shell item array.</summary>
    ''' <param name="pdwNumItems">When this method returns, contains the count of items in the array.</param>
    Sub GetCount( _
        <Out()> ByRef pdwNumItems As UInteger)

    ''' <summary>Gets the item at the specified index in the Shell item array.</summary>
    ''' <param name="dwIndex">Index of the item to retrieve.</param>
    ''' <param name="ppsi">When this method returns, contains a pointer to the IShellItem interface of the item in the array at the specified location.</param>
    Sub GetItemAt( _
        <[In]()> ByVal dwIndex As UInteger, _
        <Out(), MarshalAs(UnmanagedType.Interface)> ByRef ppsi As IShellItem)

    ''' <summary>Gets an enumerator that enumerates the items in the array</summary>
    ''' <param name="ppenumShellItems">When this method returns, contains a pointer to an IEnumShellItems interface. This interface enumerates the items in the array.</param>
    Sub EnumItems( _
        <Out(), MarshalAs(UnmanagedType.Interface)> ByRef ppenumShellItems As IntPtr)

#Region "ENUMERATIONS AND STRUCTURES"
    ''' <summary>Combines values that describe relationships among items in an array of items.</summary>
    Enum SIATTRIBFLAGS
        ''' <summary>Return the intersection of the attributes: all of the items must have all of the attributes requested.</summary>
        SIATTRIBFLAGS_AND = &H1
        ''' <summary>Return the union of the attributes. This action may return attributes that are not common to all items.</summary>
        SIATTRIBFLAGS_OR = &H2
        ''' <summary>Retrieve the attributes directly from the Shell data source.</summary>
        SIATTRIBFLAGS_APPCOMPAT = &H3
    End Enum

    ''' <summary>A PROPERTYKEY is a pair of a GUID and a numerical ID. There are two kinds of property IDs: standard and derived. For standard PROPERTYKEYs, the formatid portion of the PROPERTYKEY indicates a category of metadata that has the same context and meaning no matter how it is used or applied to an object, such as title or description, creation date, or size of a file. For derived PROPERTYKEYs, the formatid portion of the PROPERTYKEY is equal to PSGUID_PROPERTIESTOREWRITTEN. This idicates that context and meaning of the metadata may vary depending upon how it is applied to some other object -- a file type, photo subject, or musical genre are examples.</summary>
    <StructLayout(LayoutKind.Sequential, pack:=4)> _
    Structure PROPERTYKEY
        '''<summary>type GUID</summary>
        Friend fmtid As Guid
        '''<summary>type DWORD</summary>
        Friend pid As UInteger
    End Structure
#End Region
End Interface
End Namespace
