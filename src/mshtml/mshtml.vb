' Declares two MSHTML COM interfaces for interop: a div element's align and noWrap properties, and
' a document's Script object. Each member is reached through its DispId, so those numbers must
' match the COM type.
Imports System.Runtime.InteropServices
Imports WF = System.Windows.Forms


Namespace mshtml
    
    <ComImport(), Guid("3050F200-98B5-11CF-BB82-00AA00BDCE0B"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface IHTMLDivElement

        <DispId(-2147418040)> _
        Property align() As <MarshalAs(UnmanagedType.BStr)> String

        <DispId(-2147413107)> _
        Property noWrap() As Boolean
    End Interface

    <Guid("626FC520-A41E-11CF-A731-00A0C9082637"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable), ComImport()> _
    Public Interface IHTMLDocument

        <DispId(1001)> _
        ReadOnly Property Script() As <MarshalAs(UnmanagedType.IDispatch)> Object

    End Interface

End Namespace
