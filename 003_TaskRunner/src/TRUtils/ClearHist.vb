Imports System.Runtime.InteropServices

Namespace TRUtils.ClearHist

    ''' <summary>
    ''' Internet Explorer's URL history (COM, Windows only).
    ''' </summary>
    <ComImport(), Guid("3C374A40-BAE4-11CF-BF7D-00AA006946EE")> _
    Public Class UrlHistoryClass
    End Class

    ''' <summary>
    ''' Members are declared in the COM vtable order of this IUnknown-based interface, inherited
    ''' IUrlHistoryStg methods first, so reordering or removing one would make later calls land on
    ''' the wrong slot.
    ''' </summary>
    <ComImport(), Guid("AFA0DC11-C313-11D0-831A-00C04FD5AE38"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IUrlHistoryStg2
        ''' <summary>
        ''' The LPWStr strings reach the COM side as null-terminated UTF-16 pointers.
        ''' </summary>
        Sub AddUrl(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pocsTitle As String, ByVal dwFlags As Integer)
        Sub DeleteUrl(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, ByVal dwFlags As Integer)
        Sub QueryUrl(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, ByVal dwFlags As Integer, ByVal lpSTATURL As IntPtr)
        ''' <summary>
        ''' riid and ppvOut are passed by reference so the COM method can write the requested
        ''' interface pointer into ppvOut.
        ''' </summary>
        Sub BindToObject(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, ByRef riid As Guid, ByRef ppvOut As IntPtr)
        Function EnumUrls() As Object
        Sub AddUrlAndNotify(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pocsTitle As String, ByVal dwFlags As Integer, ByVal fWriteHistory As Integer, ByVal poctNotify As Object, ByVal punkISFolder As Object)
        Sub ClearHistory()
    End Interface

End Namespace
