' Stand-in for the ADOX COM type library (Microsoft ADO Ext. for DDL and Security), which no
' package serves. Only what 002_Datenmodel uses: Catalog.Create (Access.CreateDatabase) hands the
' call on to the installed ADOX COM class (Windows with the Jet/ACE provider) and fails where
' none is installed; _Collection and Column are the bases that the interop declaration
' ADOX.Columns in 002_Datenmodel names.
Imports System.Reflection

Public Class Catalog
    Public Function Create(ConnectString As String) As Object
        Dim t = Type.GetTypeFromProgID("ADOX.Catalog")
        If t Is Nothing OrElse t Is GetType(Catalog) Then Throw New PlatformNotSupportedException("ADOX.Catalog (Jet/ACE) ist auf diesem System nicht installiert")
        Dim c = Activator.CreateInstance(t)
        Dim r = t.InvokeMember("Create", BindingFlags.InvokeMethod, Nothing, c, {ConnectString})
        ' The new file stays locked while the catalog's connection is open.
        Dim conn = t.InvokeMember("ActiveConnection", BindingFlags.GetProperty, Nothing, c, Nothing)
        conn.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, Nothing, conn, Nothing)
        Return r
    End Function
End Class

Public Interface _Collection
End Interface

Public Interface Column
End Interface
