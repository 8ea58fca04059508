' Provides shared helpers: looking up localized resource strings by property, turning an owner of
' mixed type (WinForms window, WPF window, IntPtr or Integer handle) into a WinForms window
' wrapper or a raw handle, and saving and restoring a window's placement. The Window class writes
' a form's or WPF window's position, size and state as the string "left;top;width;height;state"
' and reads it back, so the output of GetPositionAndSize has the fields SetPositionAndSize parses.
' On restore, a position lying off every monitor's working area is pulled back onto one.
Imports System.Globalization
Imports System.Linq.Expressions
Imports System.Windows.Forms
Imports System.Windows
Imports System.Windows.Interop
Imports SOLROTIA.FrameWork.Common.My.Resources

Module Util
    ''' <summary>
    ''' The member name from a lambda such as () =&gt; Language.SomeKey is used as the resource key,
    ''' which is then loaded for the given culture. With args, the resource text is a composite
    ''' format string, so a resource "Found {0} rows" with args 5 gives "Found 5 rows". The lambda
    ''' body must be a member access and the key must exist in the resources.
    ''' </summary>
    Public Function GetResLang(Of T)(ByVal propertyExp As Expression(Of Func(Of T)),
                                     ByVal cultureInfo As CultureInfo,
                                     ByVal ParamArray args() As Object) As String

        Dim strOut As String

        Dim propName = TryCast(propertyExp.Body, MemberExpression).Member.Name
        ' Without arguments the text is returned as it is, so braces in it are not read as format
        ' placeholders.
        If (args.Length > 0) Then
            strOut = String.Format(Language.ResourceManager.GetObject(propName, cultureInfo).ToString(), args)
        Else
            strOut = Language.ResourceManager.GetObject(propName, cultureInfo).ToString
        End If

        Return strOut
    End Function

    ''' <summary>
    ''' Accepts a WinForms IWin32Window, a WPF Window, an IntPtr or an Integer handle and yields a
    ''' WinForms IWin32Window; any other type, including Nothing, gives Nothing.
    ''' </summary>
    Public Function GetWindowFromOwner(ByVal owner As Object) As System.Windows.Forms.IWin32Window
        Dim window As System.Windows.Forms.IWin32Window = Nothing

        If TypeOf owner Is System.Windows.Forms.IWin32Window Then
            window = DirectCast(owner, System.Windows.Forms.IWin32Window)

        ElseIf TypeOf owner Is System.Windows.Window Then
            ' WindowInteropHelper gives the WPF window's native handle, which is IntPtr.Zero if
            ' its native window has not been created yet.
            Dim helper As WindowInteropHelper = New WindowInteropHelper(DirectCast(owner, System.Windows.Window))
            window = GetFormFromHandle(helper.Handle)

        ElseIf TypeOf owner Is IntPtr Then
            window = GetFormFromHandle(DirectCast(owner, System.IntPtr))

        ElseIf TypeOf owner Is Integer Then
            ' An Integer owner is taken as a raw handle value and widened to a pointer-sized
            ' IntPtr.
            window = GetFormFromHandle(New IntPtr(CInt(owner)))

        End If

        Return window
    End Function

    ''' <summary>
    ''' Wraps an existing native handle in a NativeWindow, which implements IWin32Window, without
    ''' creating a new window; if AssignHandle throws, Nothing is returned, the same result as for
    ''' an unsupported owner.
    ''' </summary>
    Private Function GetFormFromHandle(ByVal handle As IntPtr) As System.Windows.Forms.IWin32Window
        Try
            Dim nw As New System.Windows.Forms.NativeWindow()
            nw.AssignHandle(handle)
            Return nw
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same type dispatch as GetWindowFromOwner, but returns the raw handle with no wrapper;
    ''' unsupported types and Nothing give IntPtr.Zero.
    ''' </summary>
    Public Function GetHandleFromOwner(ByVal owner As Object) As IntPtr
        Dim hWnd As IntPtr = IntPtr.Zero
        If TypeOf owner Is System.Windows.Forms.IWin32Window Then
            hWnd = TryCast(owner, System.Windows.Forms.IWin32Window).Handle
        ElseIf TypeOf owner Is System.Windows.Window Then
            hWnd = (New WindowInteropHelper(DirectCast(owner, System.Windows.Window))).Handle
        ElseIf TypeOf owner Is IntPtr Then
            hWnd = DirectCast(owner, IntPtr)
        ElseIf TypeOf owner Is Integer Then
            hWnd = New IntPtr(CInt(owner))

        End If
        Return hWnd
    End Function

End Module

''' <summary>
''' Public entry points take either framework's window as Object and dispatch on its type to
''' WinForms or WPF logic that share one string format.
''' </summary>
Public Class Window

    ''' <summary>
    ''' Numbers stored in the fifth field of the placement string, mapped by hand to and from
    ''' FormWindowState and WPF WindowState so the same string can be applied to either kind of
    ''' window.
    ''' </summary>
    Private Enum WinStateEnum
        Normal = 0
        Minimized = 1
        Maximized = 2
    End Enum

    ''' <summary>
    ''' Returns False when the string has fewer than five fields; throws for any object that is
    ''' neither a Form nor a WPF Window, including Nothing.
    ''' </summary>
    Public Shared Function SetPositionAndSize(window As Object, config As String) As Boolean
        Select Case True
            Case TypeOf window Is Forms.Form
                Return SetPositionAndSizeForm(TryCast(window, Forms.Form), config)
            Case TypeOf window Is Windows.Window
                Return SetPositionAndSizeWpf(TryCast(window, Windows.Window), config)
            Case Else
                Throw New Exception("Unknown window type")
        End Select
    End Function

    Public Shared Function GetPositionAndSize(window As Object) As String
        Select Case True
            Case TypeOf window Is Forms.Form
                Return GetPositionAndSizeForm(TryCast(window, Forms.Form))
            Case TypeOf window Is Windows.Window
                Return GetPositionAndSizeWpf(TryCast(window, Windows.Window))
            Case Else
                Throw New Exception("Unknown window type")
        End Select
    End Function


    Private Shared Function SetPositionAndSizeForm(frm As Forms.Form, config As String) As Boolean
        ' Split on ";" with extra fields ignored; "100;50;800;600;2" gives left 100, top 50, size
        ' 800 by 600, maximized.
        Dim param() As String = Split(config, ";")
        If param.Count >= 5 Then
            'parse the string
            Dim l As Integer = Val(param(0))
            Dim t As Integer = Val(param(1))
            Dim w As Integer = Val(param(2))
            Dim h As Integer = Val(param(3))
            Dim s As FormWindowState = FormWindowState.Normal
            Dim vp As Integer = Val(param(4))
            ' Any state value other than 1 or 2 restores as Normal.
            Select Case vp
                Case WinStateEnum.Minimized
                    s = FormWindowState.Minimized
                Case WinStateEnum.Maximized
                    s = FormWindowState.Maximized
            End Select

            'check if the position is within monitor screen area
            Dim ls As List(Of Screen) = Screen.AllScreens.ToList()
            ' If the left edge is left of every working area, it moves to the smallest
            ' working-area Left and the list is narrowed to the screens starting there, so the top
            ' check below uses only those; screens at Left 0 and 1920 with a stored left of -500
            ' give l = 0.
            If ls.Where(Function(scr) l >= scr.WorkingArea.Left).Count = 0 Then
                l = ls.Select(Function(scr) scr.WorkingArea.Left).Min()
                ls = ls.Where(Function(scr) scr.WorkingArea.Left = l).ToList
            ElseIf ls.Where(Function(scr) l <= scr.WorkingArea.Left + scr.WorkingArea.Width - 40).Count = 0 Then
                l = ls.Select(Function(scr) scr.WorkingArea.Left).Max
                ls = ls.Where(Function(scr) scr.WorkingArea.Left = l).ToList
            End If
            ' The top edge is checked the same way, against the screens left by the horizontal
            ' check, with the same 40-pixel margin at the bottom.
            If ls.Where(Function(scr) t >= scr.WorkingArea.Top).Count = 0 Then
                t = ls.Select(Function(scr) scr.WorkingArea.Top).Min()
            ElseIf ls.Where(Function(scr) t <= scr.WorkingArea.Top + scr.WorkingArea.Height - 40).Count = 0 Then
                t = ls.Select(Function(scr) scr.WorkingArea.Top).Max
            End If
            ' State is set to Normal before moving so the bounds apply to the normal window, and
            ' the stored state is applied only afterwards.
            frm.SuspendLayout()
            frm.WindowState = FormWindowState.Normal
            frm.Left = l
            frm.Top = t
            frm.Width = w
            frm.Height = h
            frm.WindowState = s
            frm.ResumeLayout()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' For a maximized or minimized form the RestoreBounds are written, keeping the normal size the
    ''' form returns to; a form maximized from 100,50 at 800 by 600 gives "100;50;800;600;2".
    ''' </summary>
    Private Shared Function GetPositionAndSizeForm(frm As Forms.Form) As String
        Dim ws As WinStateEnum
        Select Case frm.WindowState
            Case FormWindowState.Maximized
                ws = WinStateEnum.Maximized
            Case FormWindowState.Minimized
                ws = WinStateEnum.Minimized
            Case FormWindowState.Normal
                ws = WinStateEnum.Normal
        End Select
        If ws = WinStateEnum.Normal Then
            Return String.Format("{0};{1};{2};{3};{4}",
                                            frm.Left.ToString,
                                            frm.Top.ToString,
                                            frm.Width.ToString,
                                            frm.Height.ToString,
                                            CInt(ws).ToString)
        Else
            Return String.Format("{0};{1};{2};{3};{4}",
                                frm.RestoreBounds.Left.ToString,
                                frm.RestoreBounds.Top.ToString,
                                frm.RestoreBounds.Width.ToString,
                                frm.RestoreBounds.Height.ToString,
                                CInt(ws).ToString)

        End If

    End Function

    ''' <summary>
    ''' Each coordinate is parsed as an invariant-culture Double, and a field that fails to parse
    ''' keeps the window's current value (its RestoreBounds when not Normal), so a partly unreadable
    ''' string changes only the readable fields.
    ''' </summary>
    Private Shared Function SetPositionAndSizeWpf(win As Windows.Window, config As String) As Boolean
        Dim param() As String = Split(config, ";")
        If param.Count >= 5 Then
            'parse the string
            Dim ls As Double
            If Double.TryParse(param(0), NumberStyles.Float, CultureInfo.InvariantCulture, ls) Then
                'OK
            Else
                If win.WindowState = Windows.WindowState.Normal Then
                    ls = win.Left
                Else
                    ls = win.RestoreBounds.Left
                End If
            End If

            Dim ts As Double
            If Double.TryParse(param(1), NumberStyles.Float, CultureInfo.InvariantCulture, ts) Then
                'OK
            Else
                If win.WindowState = Windows.WindowState.Normal Then
                    ts = win.Top
                Else
                    ts = win.RestoreBounds.Top
                End If
            End If

            Dim ws As Double
            If Double.TryParse(param(2), NumberStyles.Float, CultureInfo.InvariantCulture, ws) Then
                'OK
            Else
                If win.WindowState = Windows.WindowState.Normal Then
                    ws = win.Width
                Else
                    ws = win.RestoreBounds.Width
                End If
            End If

            Dim hs As Double
            If Double.TryParse(param(3), NumberStyles.Float, CultureInfo.InvariantCulture, hs) Then
                'OK
            Else
                If win.WindowState = Windows.WindowState.Normal Then
                    hs = win.Height
                Else
                    hs = win.RestoreBounds.Height
                End If
            End If

            Dim s As Windows.WindowState = Windows.WindowState.Normal
            ' The state field still uses Val, read as in the WinForms path; unknown values mean
            ' Normal.
            Dim vp As Integer = Val(param(4))
            Select Case vp
                Case WinStateEnum.Minimized
                    s = Windows.WindowState.Minimized
                Case WinStateEnum.Maximized
                    s = Windows.WindowState.Maximized
            End Select

            ' WPF positions are device-independent units (1/96 inch) and working areas are pixels,
            ' so the position is checked in pixels and turned back afterwards.
            Dim dpiScale As Double
            ' Only the horizontal DPI is read and it scales both Left and Top; at 144 DPI the
            ' scale is 1.5, so a stored left of 1000 units is checked as 1500 pixels.
            Using g = Drawing.Graphics.FromHwnd(IntPtr.Zero)
                dpiScale = g.DpiX / 96
            End Using
            ls *= dpiScale
            ts *= dpiScale

            'check if the position is within monitor screen area
            Dim screens As List(Of Screen) = Screen.AllScreens.ToList()
            ' Same clamping as the WinForms path, on Double values, with the working-area integers
            ' widened to Double.
            If screens.Where(Function(scr) ls >= scr.WorkingArea.Left).Count = 0 Then
                ls = screens.Select(Function(scr) scr.WorkingArea.Left).Min()
                screens = screens.Where(Function(scr) scr.WorkingArea.Left = ls).ToList
            ElseIf screens.Where(Function(scr) ls <= scr.WorkingArea.Left + scr.WorkingArea.Width - 40).Count = 0 Then
                ls = screens.Select(Function(scr) scr.WorkingArea.Left).Max
                screens = screens.Where(Function(scr) scr.WorkingArea.Left = ls).ToList
            End If
            If screens.Where(Function(scr) ts >= scr.WorkingArea.Top).Count = 0 Then
                ts = screens.Select(Function(scr) scr.WorkingArea.Top).Min()
            ElseIf screens.Where(Function(scr) ts <= scr.WorkingArea.Top + scr.WorkingArea.Height - 40).Count = 0 Then
                ts = screens.Select(Function(scr) scr.WorkingArea.Top).Max
            End If
            ' Dividing turns the possibly clamped pixels back into device-independent units; a
            ' clamped 1920 pixels at scale 1.5 becomes 1280.
            ls /= dpiScale
            ts /= dpiScale

            ' DisableProcessing holds off dispatcher processing until the Using block ends, so the
            ' bounds and state changes are applied together.
            Using p = win.Dispatcher.DisableProcessing()
                ' If any value is infinite, as with a Rect.Empty RestoreBounds taken as a
                ' fallback, the bounds stay unchanged and only the state below is applied.
                If Not Double.IsInfinity(ls) AndAlso
                    Not Double.IsInfinity(ts) AndAlso
                    Not Double.IsInfinity(ws) AndAlso
                    Not Double.IsInfinity(hs) Then
                    win.WindowState = Windows.WindowState.Normal
                    win.Left = ls
                    win.Top = ts
                    win.Width = ws
                    win.Height = hs
                End If

                ' The state is assigned only when it differs from the current one.
                If win.WindowState <> s Then
                    win.WindowState = s
                End If
            End Using

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The RestoreBounds are written only when the window is not Normal and all four of them are
    ''' finite; otherwise the current Left, Top, Width and Height are used.
    ''' </summary>
    Private Shared Function GetPositionAndSizeWpf(win As Windows.Window) As String
        Dim ws As WinStateEnum
        Select Case win.WindowState
            Case Windows.WindowState.Maximized
                ws = WinStateEnum.Maximized
            Case Windows.WindowState.Minimized
                ws = WinStateEnum.Minimized
            Case Windows.WindowState.Normal
                ws = WinStateEnum.Normal
        End Select
        Dim ls As Double = win.Left
        Dim ts As Double = win.Top
        Dim ws2 As Double = win.Width
        Dim hs As Double = win.Height
        If ws <> WinStateEnum.Normal Then
            If Not Double.IsInfinity(win.RestoreBounds.Left) Then
                If Not Double.IsInfinity(win.RestoreBounds.Top) Then
                    If Not Double.IsInfinity(win.RestoreBounds.Width) Then
                        If Not Double.IsInfinity(win.RestoreBounds.Height) Then
                            ls = win.RestoreBounds.Left
                            ts = win.RestoreBounds.Top
                            ws2 = win.RestoreBounds.Width
                            hs = win.RestoreBounds.Height
                        End If
                    End If
                End If
            End If
        End If

        ' Invariant-culture numbers let SetPositionAndSizeWpf parse the string back under any
        ' locale, as in "100.5;50;800;600;0".
        Return String.Format("{0};{1};{2};{3};{4}",
                                        ls.ToString(CultureInfo.InvariantCulture),
                                        ts.ToString(CultureInfo.InvariantCulture),
                                        ws2.ToString(CultureInfo.InvariantCulture),
                                        hs.ToString(CultureInfo.InvariantCulture),
                                        CInt(ws))

    End Function


End Class
