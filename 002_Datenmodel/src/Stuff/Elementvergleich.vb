Namespace Stuff
Public Class Elementvergleich
    ''' <summary>
    ''' Returns True at the first compared property whose values differ between A and B, after
    ''' writing the property name and values to debug output, and False when all compared properties
    ''' are equal; properties are taken from A's runtime type and read from B as well.
    ''' </summary>
    Public Shared Function vergleichen(ByVal A As DatenElemetMaster, ByVal B As DatenElemetMaster) As Boolean

        ' While True, Farbe is excluded from the comparison.
        Dim maskFarbe = True

        Dim props As System.Reflection.PropertyInfo() = A.GetType().GetProperties()
        For Each propertie In props
            ' The Then branch is empty, so only writable properties outside the excluded names
            ' reach the Else branch; parent is always skipped.
            If Not (propertie.CanWrite AndAlso propertie.Name <> "Item" _
                AndAlso propertie.Name <> "Error" _
                AndAlso (Not maskFarbe OrElse Not propertie.Name = "Farbe") _
                AndAlso propertie.Name <> "Tabelle" _
                AndAlso propertie.Name <> "Datenmodel" _
                AndAlso propertie.Name <> "Datenstand" _
                AndAlso propertie.Name <> "Version") _
                OrElse
                propertie.Name = "parent" _
            Then
            Else
                ' Generic type names carry a backtick and arity, e.g. List`1, so collection
                ' properties are matched by prefix and never compared.
                If propertie.PropertyType.Name.StartsWith("List`") OrElse
                    propertie.PropertyType.Name.StartsWith("ObservableCollection`") Then
                    Continue For
                End If
                If propertie.PropertyType.Name.StartsWith("ObservableDictionary`") Then
                    Continue For
                End If


                Dim neu = propertie.GetValue(A)
                Dim alt = propertie.GetValue(B)
                ' Late-bound VB equality compares by value, not by reference.
                If Not neu = alt Then
                    Debug.Write(propertie.Name & ": ")
                    If TypeOf (neu) Is String Then
                        Try
                            ' A changed string with alt Nothing prints only the property name, yet
                            ' still counts as a difference.
                            If Not alt Is Nothing Then
                                Debug.WriteLine($"{neu} (Zeichenzahl: {neu.ToString.Length}) - {alt} (Zeichenzahl: {alt.ToString.Length})")
                            End If
                        Catch ex As Exception

                        End Try

                    Else
                        If Not neu Is Nothing AndAlso Not alt Is Nothing Then
                            Debug.WriteLine($"{neu} <-> {alt}")
                        ElseIf Not neu Is Nothing Then
                            Debug.WriteLine($"Neues: {neu.ToString}")
                        ElseIf Not alt Is Nothing Then
                            Debug.WriteLine($"DBwert: {alt.ToString}")
                        End If
                    End If
                    ' Stops at the first difference; later properties are not checked or printed.
                    Return True
                End If
            End If
        Next
        Return False
    End Function
End Class
End Namespace
