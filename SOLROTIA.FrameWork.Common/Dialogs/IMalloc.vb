Namespace Dialogs
''' <summary>
''' Allocates, frees, or modifies memory blocks.
''' </summary>
''' <remarks>
''' This interface has two purposes: to allow the caller to 
''' control task memory allocation; and to facilitate sharing of 
''' memory between the caller and the called object. Two methods 
''' are provided in the Compound Document and Object Linking and Embedding
''' (OLE) objects to obtain the IMalloc interface of an allocator.
''' </remarks>
<System.Runtime.InteropServices.Guid("00000002-0000-0000-C000-000000000046"), _
 System.Runtime.InteropServices.InterfaceType((System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown))> _
Interface IMalloc
    '''<summary>Allocates a block of memory.</summary>
    ''' <param name="cb">Size, in bytes, of the allocation</param>
    ''' <returns>Returns a pointer to the allocated memory.</returns>
    ''' <remarks>
    ''' If the function succeeds, it returns a pointer to the allocated 
    ''' memory. If the function fails, it returns a NULL pointer.
    ''' </remarks>
    <System.Runtime.InteropServices.PreserveSig()> _
    Function Alloc( _
         <System.Runtime.InteropServices.In()> ByVal cb As UInt32) As IntPtr

    ''' <summary>Changes the size of a previously allocated memory block.</summary>
    ''' <param name="pv">Pointer to the first byte of the memory block.</param>
    ''' <param name="cb">Size of the memory block after reallocation.</param>
    ''' <returns>Returns a void pointer to the reallocated (and possibly moved) memory block.</returns>
    ''' <remarks>
    ''' <para>
    ''' The function returns a void pointer to the reallocated (and possibly moved) 
    ''' memory block. The return value is NULL if the size is zero and the buffer 
    ''' argument is not NULL, or if reallocation is not possible or fails for any 
    ''' other reason. In the latter case, the original buffer is not freed.
    ''' </para>
    ''' <para>
    ''' When reallocation fails and IMalloc::Realloc returns NULL, calling programs 
    ''' must continue to free the original block. If another reallocation routine 
    ''' is used, an equivalent action must be performed; EMS, for example, must 
    ''' call LIM_FREE to free the memory with which it was previously associated.
    ''' </para>
    ''' <para>
    ''' When IMalloc::Realloc returns a nonnull value, it frees the original block. 
    ''' If another reallocation routine is used, an equivalent action must be performed; 
    ''' for example, EMS will free the memory with LIM_FREE when it returns the pointer 
    ''' to the newly allocated block.
    ''' </para>
    ''' </remarks>
    <System.Runtime.InteropServices.PreserveSig()> _
    Function Realloc( _
         <System.Runtime.InteropServices.In()> ByVal pv As IntPtr, _
         <System.Runtime.InteropServices.In()> ByVal cb As UInt32) As IntPtr

    ''' <summary>Frees a previously allocated block of memory.</summary>
    ''' <param name="pv">Pointer to the memory block to be freed.</param>
    <System.Runtime.InteropServices.PreserveSig()> _
    Sub Free( _
        <System.Runtime.InteropServices.In()> ByVal pv As IntPtr)

    ''' <summary>This method returns the size (in bytes) of a memory block previously allocated with Alloc or Realloc.</summary>
    ''' <param name="pv">Pointer to the first byte of the memory.</param>
    ''' <returns>Returns the size of the allocated memory, or zero if a failure occurred.</returns>
    <System.Runtime.InteropServices.PreserveSig()> _
    Function GetSize( _
         <System.Runtime.InteropServices.In()> ByVal pv As IntPtr) As UInt32

    ''' <summary>Determines whether this allocator was used to allocate the specified block of memory.</summary>
    ''' <param name="pv">Pointer to the memory block.</param>
    ''' <returns>Nonzero if the allocator allocated the block; zero if it did not.</returns>
    <System.Runtime.InteropServices.PreserveSig()> _
    Function DidAlloc( _
         <System.Runtime.InteropServices.In()> ByVal pv As IntPtr) As Int16

    ''' <summary>This method minimizes the heap as much as possible by releasing unused memory to the operating system, coalescing adjacent free blocks and committing free pages.</summary>
    <System.Runtime.InteropServices.PreserveSig()> _
    Sub HeapMinimize()
End Interface
End Namespace
