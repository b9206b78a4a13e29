Namespace Invekos
    ''' <summary>
    ''' A state-specific reader of subsidy-application data: it creates the fields (SchlagListe),
    ''' then links them to the outlines read from its shape file (GeoDaten).
    ''' </summary>
    Public Interface IInvekosImort
        Property GeoDaten As List(Of Datenmodel.GrundDaten.GeoDaten.GeoData)
        Property Datei As String
        Property SchlagListe As List(Of SchlagImport)
        ReadOnly Property Abgebrochen As Boolean
        Property UnternehmensNummer As String
        Property Ueberspringen As Boolean
        Sub OnImport()
        Sub OnClose()
        Sub SkizzenZuordnungSpeichern()
        Function ShowForm() As Boolean
    End Interface

    ''' <summary>
    ''' An importer that reads its data in a first step (raising Daten1Geladen) and names the
    ''' shape file holding the outlines of its fields.
    ''' </summary>
    Public Interface IExtendedInvekosImort
        Inherits IInvekosImort
        Property Jahr As Integer
        Function SHPname() As String
        Event Daten1Geladen()
    End Interface
End Namespace
