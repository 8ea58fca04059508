' Stand-in, not WPF: Mono has no PresentationFramework, and a method that names a WPF type can't
' be compiled by Mono's JIT without it. It holds just the types that the framework's Util and
' Window name for a WPF owner. No WPF window can be made here, so those branches are never taken.
Namespace System.Windows

    Public Class Window
    End Class

    Namespace Interop

        Public Class WindowInteropHelper
            Private ReadOnly _window As Window

            Public Sub New(window As Window)
                _window = window
            End Sub

            ''' <summary>A stand-in window has no native window, so its handle is zero.</summary>
            Public ReadOnly Property Handle As IntPtr
                Get
                    Return IntPtr.Zero
                End Get
            End Property
        End Class

    End Namespace

End Namespace
