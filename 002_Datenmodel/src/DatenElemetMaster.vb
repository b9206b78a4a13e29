Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Datenmodel.Stuff

Public Class DatenElemetMaster
    Implements IDataErrorInfo, INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public ViewModell As Object

    Public Sub OnPropertyChanged(ByVal value As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
    End Sub
    Public Sub OnPropertyChangedAll()
        parent.MapObject.Update(Id)
    End Sub

    Public ReadOnly Property Tabelle() As Datenbank.Tabelle
        Get
            Return parent?.Tabelle
        End Get
    End Property

    Private _Datenmodel As Daten
    Public Property Datenmodel() As Daten
        Get
            If parent?.Datenmodel IsNot Nothing Then
                Return parent.Datenmodel
            ElseIf _Datenmodel IsNot Nothing Then
                Return _Datenmodel
            Else
                Return Daten.Instance
            End If
        End Get
        Set(ByVal value As Daten)
            _Datenmodel = value
        End Set
    End Property

    ''' <summary>
    ''' Eindeinde ID.
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Property Id As Guid?

    ''' <summary>
    ''' Wird automatick beim neanlegen gesetzt, und wenn in die Datenbank geschrieben wird. !Werden nur von einem Server gesetzt!
    ''' </summary>
    ''' <returns></returns>
    Public Property Version As DateTime?

    Public Overridable Property geloescht As Boolean = False



    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Me Is Nothing Then Return False
        Return MyBase.Equals(obj)
    End Function

    Public Shared Operator <>(y As DatenElemetMaster, x As DatenElemetMaster) As Boolean
        Return Not (y = x)
    End Operator

    Public Shared Operator =(y As DatenElemetMaster, x As DatenElemetMaster) As Boolean
        If ((x Is Nothing OrElse Not x.Id.HasValue) AndAlso (y Is Nothing OrElse Not y.Id.HasValue)) Then
            Return True
        End If
        If Not (Not (x Is Nothing OrElse Not x.Id.HasValue) AndAlso Not (y Is Nothing OrElse Not y.Id.HasValue)) Then
            Return False
        End If

        Return y.Id.Equals(x.Id)

    End Operator

    ''' <summary>
    ''' 'das ist ein Clone von einem original, es wird entweder ea nach dem spedeichern, oder end getstand erstzt oder gesucht, der ensberechend angepasst wird. 
    ''' oder lokal angelegt wurde und auf einen Server kopiert wurde
    ''' </summary>
    Private isClone As Boolean = False
    Public Sub SetClone()
        isClone = True
    End Sub


    ''' <summary>
    ''' 'das ist eine nicht gezeigte Position
    ''' </summary>
    ''' <returns></returns>
    Public Property Anzeigen() As Boolean
        Get
            Return Not geloescht
        End Get
        Set(ByVal value As Boolean)
            geloescht = Not value
        End Set
    End Property

    ''' <summary>
    ''' Parent.
    ''' </summary>
    Public Property parent As DatenMaster

    ''' <summary>
    ''' Darf das Objekt gelöscht werden
    ''' </summary>
    Public Overridable ReadOnly Property Löschbar() As Boolean
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Return CStr(ViewModell?.ItemCheck(columnName))
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property

    Public Shared Function getNull(Of t As DatenElemetMaster)(ByVal ret As t) As t
        ret.Null = True
        Return ret
    End Function

    Public Insert As Boolean = False
    Public Null As Boolean = False


    ''' <summary>
    ''' das ist eine evtuelle Kopy dieser instanze .. es wird im Speichern po
    ''' </summary>
    ''' <returns></returns>
    Private Function getOriginal() As DatenElemetMaster
        If CBool(parent?.MapObject?.ContainsKey(Id)) Then
            Return parent.MapObject(Id)
        Else
            Return Me
        End If
    End Function

    ''' <summary>
    ''' Updatet in der Datenbank. Muss von jeder Classe überschrieben werden.
    ''' Wenn Childs true sind werden auch alle Subchilds Abgearbeitet.
    ''' </summary>
    ''' <param name="ausfuehren">Solte die Query Direkt ausgeführt werden</param>
    ''' <param name="childs">Der Ablauf Soll über alle Childs Abgearbeitet werden.</param>
    ''' <returns></returns>
    Public Overridable Function Speichern(Optional ausfuehren As Boolean = True, Optional childs As Boolean = True, Optional ByVal speichernVorgaenger As List(Of Object) = Nothing) As List(Of Datenmodel.Datenbank.Query)
        If speichernVorgaenger Is Nothing Then speichernVorgaenger = New List(Of Object)
        speichernVorgaenger.Add(Me)
        ViewModell = Nothing

        Dim ret As New List(Of Datenbank.Query)

        If isClone Then 'Das is ein Lokales Object und soll hier gespeichert werden gefunden Object soll die Daten Dierekt überschreiben.
            Dim originalKopy As DatenElemetMaster = getOriginal()

            originalKopy.CopyFrom(Me)
            Return originalKopy.Speichern(ausfuehren, childs, speichernVorgaenger)
        End If

        If childs Then
            'Alle unterklasse Speichern und QUery holen
            For Each spalte In Tabelle.spalten.Values
                If spalte.ObjectParameter IsNot Nothing Then
                    'Es ist ein Objekt mit einer Objekt Id
                    Dim value As Object = Me.GetType().GetProperty(spalte.Name).GetValue(Me, Nothing)
                    If value IsNot Nothing AndAlso Not value.Null AndAlso Not value.parent.HauptKlasse AndAlso Not speichernVorgaenger.Contains(value) Then
                        ret.AddRange(value.Speichern(False, True, speichernVorgaenger))
                    End If
                End If
            Next
            Dim zusatzQuerys As List(Of Datenbank.Query) = speichernOverride()
            If zusatzQuerys IsNot Nothing Then ret.AddRange(zusatzQuerys)
        End If

        ret.Add(speichernQuery())

        If parent.MapObject IsNot Nothing Then
            parent.MapObject.Update(Id)
            If Me.GetType().Name = "BuchungsZuordnung" Then
                CType(Me, Buchen.BuchungsZuordnung).Schlag.BuchungsZuordnungen.Update(Id.Value)
            End If
        ElseIf TypeOf Me Is Buchen.BuchungsDetailElementMaster Then
            Dim detail As Buchen.BuchungsDetailMaster = parent
            'wenn MapObject not erstellt ist und MapObjectChangeiert 
            If detail IsNot Nothing Then detail.OnMapObjectChanged(Me)
        End If


        If childs Then
            'alle fremden Bereiche Speicher

            For Each prop As System.Reflection.PropertyInfo In Me.GetType().GetProperties()
                If Not (Not prop.Name = "Item" AndAlso Not prop.Name = "Error" AndAlso Not Tabelle.spalten.ContainsKey(prop.Name)) OrElse Not prop.CanWrite Then Continue For
                Try
                    If Not (Not prop.PropertyType.Name.StartsWith("List`") AndAlso Not prop.PropertyType.Name.StartsWith("ObservableCollection`")) OrElse prop.PropertyType.Name.StartsWith("ObservableDictionary`") Then
#Disable Warning IDE0039 ' Lokale Funktion verwenden
                        Dim value As Object = prop.GetValue(Me) 'Siehe oben # Ubergebene als Objekt werden nicht weiter abgelegt
#Enable Warning IDE0039 ' Lokale Funktion verwenden
                        If value Is Nothing Then Continue For
                        'Alle muss mann childer Speichern, da diese noch nicht mit Ihrer ID gespeichert sind
                        For Each v As Object In If(prop.PropertyType.Name.StartsWith("ObservableDictionary`"), value.Values, value)
                            'Ausgeschlossen werden nur ObjektKlasse, die keinen Parent haben
                            If TypeOf v Is DatenElemetMaster AndAlso Not v.parent.HauptKlasse Then
                                If Not speichernVorgaenger.Contains(v) Then ret.AddRange(v.Speichern(False, True, speichernVorgaenger))
                            Else
                                'EumerationList ObjektList sind Static
                                Exit For
                            End If
                        Next
                    Else
                        Continue For
                    End If

                Catch ex As Exception
                    Print.Fehler("Datenmodel -> DatenElementMaster -> Speichern: Catch ausgelöst bei prop.PropertyType().Name: " & prop.PropertyType.Name & " // prop.Name: " & prop.Name & " Klasse: " & Me.GetType.ToString)
                End Try
            Next
        End If

        If Not ausfuehren Then Return ret

        parent.OnMapObjectChanged(Id)
        Task.Run(Function() Datenmodel.Query(ret, True, False))
        Return Nothing
    End Function


    ''' <summary>
    ''' Überprüft, ob ein Objekt schon einem Mapobjekt zugeorndet ist, wenn didd der Fall ist, wird das original gespeichert
    ''' </summary>
    Private Function speichernQuery() As Datenbank.Query
        If Not Id.HasValue Then CreateNewId()


        If Insert Then
            parent.addToMap(Me)
            Insert = False
            Return InsertQuery()
        Else
            If parent.MapObject Is Nothing AndAlso parent.realParent Then
                Print.Fehler("Datenmodel -> DatenElementMaster -> speichernQuery: Real Parent ohne MapObject " & parent.MyType.Name)
                Return UpdateQuery()
            ElseIf parent.MapObject Is Nothing Then
                parent.addToMap(Me)
                Return UpdateQuery()
            ElseIf parent.realParent AndAlso parent.MapObject.ContainsKey(Id) Then
                If parent.MapObject(Id).GetHashCode = GetHashCode Then
                    Return UpdateQuery()
                Else
                    isClone = True
                    Print.Fehler("Datenmodel -> DatenElementMaster -> speichernQuery: Clone! " & parent.MyType.Name)
                    parent.MapObject(Id).CopyFrom(Me)
                    Return CType(parent.MapObject(Id), DatenElemetMaster).speichernQuery()
                End If
            Else
                Print.Fehler("Datenmodel -> DatenElementMaster -> speichernQuery: Insert! " & parent.MyType.Name & " parent.MapObject.Count: " & parent.MapObject.Count)
                parent.MapObject.add(Id, Me)
                Return InsertQuery()
            End If
        End If
    End Function

    Public Sub CopyFrom(copy As DatenElemetMaster)
        isClone = getOriginal() IsNot Me

        Dim Props As System.Reflection.PropertyInfo() = Me.GetType.GetProperties()
        For Each prop In Props

            If Not prop.CanWrite OrElse prop.Name = "Item" OrElse prop.Name = "Error" OrElse (Datenmodel.IstServer AndAlso prop.Name = "Farbe") OrElse prop.Name = "Tabelle" Then Continue For

            Dim copyValue As Object = prop.GetValue(copy)
            If copyValue Is Nothing Then
                prop.SetValue(Me, Nothing)
                Continue For
            End If

            Dim value As Object = prop.GetValue(Me)
            'Wird hier nochmal gesucht, obwohl es bei gleicher ID zwei Objekte gibt
            Dim fields As System.Reflection.FieldInfo() = value?.GetType?.GetFields
            Dim found As Boolean = False
            For i As Integer? = 0 To fields?.Length - 1
                If fields(i).Name = "ViewModell" Then 'Wenn das eine Klasse von contentKontrol ist, kann es nicht ersetzt werden
                    found = True
                    If value.parent?.HauptKlasse Is Nothing AndAlso TypeOf value IsNot Betriebsmittel.BetriebsmittelElementMaster AndAlso Not value.Name = "Spritzbrühe" Then
                        Print.Fehler("Datenmodel -> DatenMaster -> CopyFrom(): v.parent.HauptKlasse Is Nothing: " & Me.GetType.ToString & " v= " & value.GetType.ToString)
                    Else
                        If value.parent?.HauptKlasse Is Nothing OrElse value.parent.HauptKlasse Then
                            prop.SetValue(Me, copyValue)
                            Exit For 'Es darf nur ein Object mit der ID verändert werden.
                        End If
                        Try
                            value.CopyFrom(copyValue)
                        Catch ex As Exception
                            Print.Fehler("Datenmodel -> DatenMaster -> CopyFrom(): Catch ausgelöst")
                            Print.Fehler(ex.ToString)
                            Continue For
                        End Try
                        Exit For
                    End If
                End If
            Next

            If Not found Then prop.SetValue(Me, copyValue)

        Next

    End Sub


    Public Function InsertQuery() As Datenbank.Query
        If Tabelle Is Nothing Then

            Return New Datenbank.Query("", Nothing, Nothing, False)
        End If
        Return New Datenbank.Query(String.Format("INSERT INTO {0} ({1}) VALUES {2}", Datenbank.Query.getTabellenname(Tabelle.DatenbankArt, Tabelle.Name), Tabelle.getSpaltenString(), getValueQueryString), Tabelle.DatenbankArt, parent, False)
    End Function

    ''' <summary>
    ''' gibt nur den Value Part des Querys zurück
    ''' </summary>
    ''' <returns></returns>
    Public Function getValueQueryString() As String
        Dim data As String = "("
        For Each spalte In Tabelle.spalten
            If spalte.Value.Name = "Version" Then
                data &= "NOW(), "
            Else
                Dim value As Object = Datenbank.Query.getValue(spalte.Value, Me)
                data &= If(value Is Nothing, "NULL, ", If(spalte.Value.type Is Datenbank.DatenArt.BOOL OrElse spalte.Value.type Is Datenbank.DatenArt.MEDIUMBLOB, value, "'" & value.ToString() & "'") & ", ")
            End If
        Next
        If data.Length < 2 Then Return ""
        data = data.Substring(0, data.Length - 2) & ")"
        Return data

    End Function


    Public Function UpdateQuery() As Datenbank.Query
        Dim istServer As Boolean = Daten.isServer
        Dim data As String = String.Format("UPDATE {0} SET ", Datenbank.Query.getTabellenname(Tabelle.DatenbankArt, Tabelle.Name))
        For Each spalte As KeyValuePair(Of String, Spalte) In Tabelle.spalten
            If spalte.Key = "Id" Then Continue For
            Dim value As Object = Datenbank.Query.getValue(spalte.Value, Me)

            If istServer AndAlso value Is Nothing AndAlso spalte.Value.ObjectParameter IsNot Nothing AndAlso spalte.Value.type Is Datenbank.DatenArt.UUID Then
                Dim v = DirectCast(Me.GetType.GetProperty(spalte.Value.Name).GetValue(Me), DatenElemetMaster)
                If v Is Nothing OrElse Not v.Null Then
                    Continue For
                End If
            End If

            data &= String.Format("{0} = ", Datenbank.Query.getSpaltenname(Tabelle.DatenbankArt, spalte.Value.Name))

            data &= If(spalte.Key = "Version", "NOW()", If(value Is Nothing, "NULL", If(spalte.Value.type Is Datenbank.DatenArt.BOOL, value, "'" & value.ToString & "'")))

            data &= ", "
        Next
        data = data.Substring(0, data.Length - 2) & String.Format(" WHERE ({0} = '", Datenbank.Query.getSpaltenname(Tabelle.DatenbankArt, Tabelle.spalten("Id").Name)) & Datenbank.Query.getValue(Tabelle.spalten("Id"), Me) & "'" & ")"

        Return New Datenbank.Query(data, Tabelle.DatenbankArt, parent, False)
    End Function

    ''' <summary>
    ''' Setzt die Eigenschaft des Objects auf Gelöscht. 
    ''' für den Löschenden Mitarbeiter. wie dde Löschdatum oder denn kommentar, können an dieser stelle noch bezverbeitet werden.
    ''' </summary>
    Public Sub Delete()
        geloescht = True
        Speichern()
    End Sub


    ''' <summary>
    ''' Setzt die Id, wenn noch nit vorhanden, f+ür neu angelgte Objects.
    ''' </summary>
    Public Sub CreateNewId()
        Insert = True
        isClone = False
        If parent.Tabelle?.Name = "mitarbeiter" Then
            Dim newNumber As Integer = parent.MaxLowKey + 1
            If newNumber < 1001 Then
                newNumber = 1001
            ElseIf newNumber >= 90000000 Then
                Dim map As Object = parent.MapObject
                newNumber = 1001
                While map.ContainsKey(GetUUIDfromValue(parent._datenArt, newNumber, Nothing))
                    newNumber += 1
                End While
            End If
            Id = GetUUIDfromValue(parent._datenArt, newNumber, Nothing)
        Else
            Id = Guid.NewGuid()
        End If
    End Sub

    ''' <summary>
    ''' Speichert Object, die noch nicht in den childs der Klasse abgearbeitet werden.
    ''' </summary>
    ''' <returns></returns>
    Protected Overridable Function speichernOverride() As List(Of Datenbank.Query)
        Return Nothing
    End Function


    ''' <summary>
    ''' Stellt bereicht wo die eventuellen Daten der Zusatztabelle des Objects Stehen
    ''' </summary>
    ''' <returns></returns>
    Protected Overridable Function speichernZusatzTabelle() As String
        Return ""
    End Function

    ''' <summary>
    ''' 'das ist ein Clone um zu sehen welchen parent ein Objekt hat.
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Function Clone(Optional CloneParents As List(Of Object) = Nothing) As DatenElemetMaster
        isClone = True
        If CloneParents Is Nothing Then CloneParents = New List(Of Object)
        CloneParents.Add(Me)
        Dim res As Object = MemberwiseClone()

        For Each spalte In Tabelle.spalten.Values
            If spalte.ObjectParameter IsNot Nothing Then
                'Es ist ein Objekt mit einer Objekt Id
                Dim value As Object = Me.GetType().GetProperty(spalte.Name).GetValue(Me)
                If value IsNot Nothing AndAlso Not value.parent.HauptKlasse AndAlso Not CloneParents.Contains(value) Then
                    Me.GetType().GetProperty(spalte.Name).SetValue(res, value.Clone(CloneParents))
                End If
            End If
        Next


        For Each prop As System.Reflection.PropertyInfo In Me.GetType().GetProperties()
            If Not (Not prop.Name = "Item" AndAlso Not prop.Name = "Error" AndAlso Not Tabelle.spalten.ContainsKey(prop.Name)) OrElse Not prop.CanWrite Then Continue For
            If TypeOf Me Is GrundDaten.GeoDaten.GeoData AndAlso (prop.Name = "Polygon" OrElse prop.Name = "PolyLine" OrElse prop.Name = "Punkt") Then Continue For
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
            Try

#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
                If Not (Not prop.PropertyType.Name.StartsWith("List`") AndAlso Not prop.PropertyType.Name.StartsWith("ObservableDictionary`")) OrElse prop.PropertyType.Name.StartsWith("ObservableCollection`") Then
#Disable Warning IDE0039 ' Lokale Funktion verwenden
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
                    Dim value = prop.GetValue(Me)
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
#Enable Warning IDE0039 ' Lokale Funktion verwenden
                    If value Is Nothing Then
                        prop.SetValue(res, Nothing)
                        Continue For
                    End If
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
                    Dim newValue = Activator.CreateInstance(value.GetType)
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
                    prop.SetValue(res, newValue)

                    If prop.PropertyType.Name.StartsWith("ObservableDictionary`") Then
                        For Each v In value.Values
                            newValue.Add(v.Id, v.Clone(CloneParents))
                        Next
                    Else
                        For Each v In value
                            If TypeOf v Is DatenElemetMaster Then
                                newValue.Add(v.Clone(CloneParents))
                            Else
                                newValue.add(v)
                            End If
                        Next
                    End If
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
                Else
                    Continue For
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
                End If

            Catch ex As Exception
                Print.Fehler("Datenmodel -> DatenElementMaster -> Clone: Catch ausgelöst bei prop.PropertyType().Name: " & prop.PropertyType.Name & " // prop.Name: " & prop.Name & " // ex: " & ex.ToString)
                Throw
            End Try
        Next
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
        Return res
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "List(Of DatenElemetMaster)".
    End Function

End Class
