' Declares the ADOX Columns collection for COM interop, identified by its GUID. Its default Item
' takes the index or the name as a VARIANT.
Option Strict Off
Option Explicit On
Imports Datenmodel
Imports System.Runtime.InteropServices

Namespace Global.ADOX
<ComImport(), Guid("0000061D-0000-0010-8000-00AA006D2EA4")> Public Interface Columns
    Inherits _Collection
    <DispId(0)> Default ReadOnly Property Item(<[In](), MarshalAs(UnmanagedType.Struct)> ByVal Index As Object) As Column
End Interface


End Namespace
