''' <summary>
''' Base for types that are exchanged as JSON, and only derived classes can create it. toJson
''' serializes the whole object with Newtonsoft. fromJson reads a flat JSON object as a map of
''' strings and writes each entry to the writable public property whose name matches, ignoring case,
''' after converting the text to the property's type. It returns Me, so the call can follow a
''' constructor directly.
''' </summary>
Public MustInherit Class SharedTypeMaster
    Protected Sub New()
    End Sub
    ''' <summary>
    ''' Json string in map wandeln und daraus das Object ermitteln
    ''' </summary>
    ''' <param name="json"></param>
    ''' <returns></returns>
    Public Function fromJson(json As String) As SharedTypeMaster
        ' Numbers and booleans in the JSON arrive as their text, and JSON null arrives as Nothing.
        ' A JSON literal null gives no map at all, and the loop over Keys then throws.
        Dim map = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(json)


        ' Every key is compared with every property, ignoring case, so the key "name" sets Name.
        ' Properties whose names differ only in case are all set.
        Dim propertyList = Me.GetType.GetProperties
        For Each key In map.Keys
            For Each p In propertyList
                If p.Name.ToLower = key.ToLower Then
                    If p.CanWrite Then
                        Dim t As Type = p.PropertyType
                        ' Nothing is passed for any property type. Through reflection, a
                        ' non-nullable value type then gets its default, so an Integer becomes 0.
                        If map(key) Is Nothing Then
                            p.SetValue(Me, Nothing)
                        ElseIf t Is GetType(String) Then
                            p.SetValue(Me, map(key))
                        ElseIf t Is GetType(Integer) OrElse t.IsEnum Then
                            Dim val As Integer = 0
                            If Integer.TryParse(map(key), val) Then
                                p.SetValue(Me, val)
                            End If
                        ElseIf t Is GetType(Double) Then
                            Dim val As Double = 0
                            ' Parsing follows the invariant culture's decimal and group separators, as written by toJson.
                            If Double.TryParse(map(key), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, val) Then
                                p.SetValue(Me, val)
                            End If
                        ElseIf t Is GetType(Boolean) Then
                            ' Boolean.TryParse accepts "true" or "False" in any letter case, but
                            ' "1" fails.
                            Dim val As Boolean = 0
                            If Boolean.TryParse(map(key), val) Then
                                p.SetValue(Me, val)
                            End If
                        ElseIf t Is GetType(Short) Then
                            Dim val As Short = 0
                            If Short.TryParse(map(key), val) Then
                                p.SetValue(Me, val)
                            End If
                        ElseIf t Is GetType(Byte) Then
                            Dim val As Byte = 0
                            If Byte.TryParse(map(key), val) Then
                                p.SetValue(Me, val)
                            End If
                        ElseIf t Is GetType(DateTime) OrElse t Is GetType(DateTime?) Then
                            Dim val As DateTime = Nothing
                            If DateTime.TryParse(map(key), val) Then
                                p.SetValue(Me, val)
                            End If
                        ElseIf t Is GetType(Guid) Then
                            Dim val As Guid = Nothing
                            If Guid.TryParse(map(key), val) Then
                                p.SetValue(Me, val)
                            End If
                        ElseIf t Is GetType(Guid?) Then
                            If map(key) IsNot Nothing Then
                                Dim val As Guid = Nothing
                                If Guid.TryParse(map(key), val) Then
                                    p.SetValue(Me, val)
                                End If
                            End If
                        Else
                            ' Types not handled above, for example Long, Decimal or Integer?, are
                            ' reported through Print.Fehler, and the loop then moves on to the
                            ' next property.
                            Print.Fehler($"Datenmodel -> SharedTypes -> SharedTypeMaster -> fromMap: unbekannter Datentyp '{t}' = '{map(key)}'")
                        End If
                    End If
                End If
            Next
        Next
        Return Me
    End Function
    ''' <summary>
    ''' Only properties of the types fromJson handles can be read back into a value in a round trip.
    ''' </summary>
    Public Function toJson() As String
        Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
    End Function
End Class
