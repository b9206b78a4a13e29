' Defines the nested Schlag class: a record of plot, crop, soil, erosion and regional attributes,
' created with a reference to its owning DatenMaster. Most members are plain properties. A few are
' derived: the area is recalculated from parcel assignments, and the erosion and Verfrueht flags
' are read from the Id of the selected StammdatenElement. Saving returns only the queries produced
' by BioDiversitaet.
Imports System.ComponentModel
Imports System.Data.Common
Imports Datenmodel.Buchen
Imports Datenmodel.Stammdaten.Bodenarten
Imports Datenmodel.Stammdaten.Wasserfuehrungen

Namespace GrundDaten

    Partial Public Class Schlaege

        Inherits DatenMaster

        Partial Public Class Schlag
            Inherits SchlagSatzMaster

            ''' <summary>
            ''' Stores the owning DatenMaster as parent; no other member is initialised here.
            ''' </summary>
            Sub New(P As DatenMaster)
                parent = P


            End Sub


            Property AnzeigeOptionen As SchlagAnzeigeOptionen


            ''' <summary>
            ''' Returns the query list from BioDiversitaet.Speichern(False, True, Nothing). When
            ''' BioDiversitaet is Nothing, the null-conditional call makes the method return Nothing
            ''' instead of an empty list.
            ''' </summary>
            Protected Overrides Function speichernOverride() As List(Of Datenbank.Query)
                Dim Q = Nothing

                Q = BioDiversitaet?.Speichern(False, True, Nothing)

                Return Q


            End Function

            ''' <summary>
            ''' Reads the global program configuration, so every Schlag instance reports the same
            ''' value.
            ''' </summary>
            Public ReadOnly Property AnzeigeAutoDokInfo As Boolean
                Get
                    Return Datenmodel.ProgrammConfig.AutoDoku
                End Get
            End Property

            Private _Flaeche As Double

            ''' <summary>
            ''' The getter returns the stored value unchanged on the server, or when Grunddaten or
            ''' Schlaege is missing. Otherwise, when FlurStueckeVerwenden is set and assignments
            ''' exist, it resets the area and sums the Flaeche of assignments marked Anzeigen. For
            ''' example, 1.5 (shown) and 2.0 (hidden) give 1.5. If the result is still 0, shown
            ''' assignments are summed regardless of the setting. The getter writes the result into
            ''' the backing field, so a value given through the setter can be replaced on the next
            ''' read.
            ''' </summary>
            Property Flaeche As Double
                Get
                    If Datenmodel.IstServer Then Return _Flaeche
                    If Datenmodel.Grunddaten?.Schlaege Is Nothing Then Return _Flaeche
                    If Datenmodel.Grunddaten.Schlaege.FlurStueckeVerwenden AndAlso FlurstueckZuordnungen IsNot Nothing AndAlso FlurstueckZuordnungen.Count <> 0 Then
                        _Flaeche = 0
                        For Each zu In FlurstueckZuordnungen
                            If zu.Anzeigen Then _Flaeche += zu.Flaeche
                        Next
                    End If


                    If _Flaeche = 0 AndAlso FlurstueckZuordnungen IsNot Nothing Then
                        For Each zu In FlurstueckZuordnungen
                            If zu.Anzeigen Then _Flaeche += zu.Flaeche
                        Next

                    End If
                    Return _Flaeche
                End Get
                Set(value As Double)
                    _Flaeche = value
                End Set
            End Property

            Property Betrieb As Betriebe.Betrieb
            Property SchlagNr As Integer
            Property ErweiteterName As String

            Property Beschreibung As String

            Property Hauptkultur As Kulturen.Kultur
            Property Vorkultur As Kulturen.Kultur
            Property VorVorkultur As Kulturen.Kultur

            Property NutzNummer As Integer
            Property FLIK As String
            Property Erntejahr As Integer
            Property Ertrag As Double

            Property NettoFlaeche As Double?

            Property Kommentar As String
            Property KommentarDrucken As Boolean
            Property StrohBergen As Boolean

            Property BeschreibungDrucken As Boolean

            Property AutoDokAktiv As Boolean?

            Property Bodenart As Stammdaten.Bodenarten.Bodenart
            Property BodenKlimaRaum As Stammdaten.StammdatenMaster.StammdatenElement


            Property WindErosion As Stammdaten.StammdatenMaster.StammdatenElement
            ''' <summary>
            ''' Returns True only when WindErosion is set and its Id is 1; Nothing gives False.
            ''' </summary>
            ReadOnly Property KWind As Boolean
                Get
                    If WindErosion Is Nothing Then Return False
                    Return WindErosion.Id = 1
                End Get
            End Property

            Property WasserErosion As Stammdaten.StammdatenMaster.StammdatenElement

            ''' <summary>
            ''' KWasser1 and KWasser2 split WasserErosion by Id 1 and Id 2. With Nothing or any
            ''' other Id, both return False.
            ''' </summary>
            ReadOnly Property KWasser1 As Boolean
                Get
                    If WasserErosion Is Nothing Then Return False
                    Return WasserErosion.Id = 1
                End Get
            End Property

            ReadOnly Property KWasser2 As Boolean
                Get
                    If WasserErosion Is Nothing Then Return False
                    Return WasserErosion.Id = 2
                End Get
            End Property


            ''' <summary>
            ''' New instances start active unless this is set otherwise.
            ''' </summary>
            Property Aktiv As Boolean = True

            Property Ansaatjahr As Integer?


            Property Saumstruktur As Boolean
            Property Drainage As Boolean

            ''' <summary>
            ''' Returns True for any Verfrueht Id above 0. Nothing, or an Id of 0 or below, gives
            ''' False.
            ''' </summary>
            ReadOnly Property IstVerfrueht As Boolean
                Get
                    If Verfrueht Is Nothing Then Return False
                    Return Verfrueht.Id > 0
                End Get

            End Property
            Property Verfrueht As Stammdaten.StammdatenMaster.StammdatenElement

            Property Bundesland As Integer
            Property Gemarkung As Gemarkungen.Gemarkung


            Property Leguminosenanteil As Double
            Property Durchwurzelungstiefe As Integer
            Property Humusgehalt As Double
            Property SmartKey As Guid?

            Property Wasserfuehrung As Wassserfuehrung
            Property Hangneigung As Stammdaten.StammdatenMaster.StammdatenElement
            Property Nitratgebiet As Boolean
            Property NitratgebietKuerzungBefreit As Boolean
            Property Phosphatgebiet As Boolean

            Property BioGas As Boolean

            Property Vornummer As Guid?
            Property DemoSchlag As Boolean

            ''' <summary>
            ''' Keyed by Guid and declared WithEvents, so methods of this class can handle the
            ''' dictionary's events through Handles clauses.
            ''' </summary>
            Private WithEvents _BuchungsZuOrd As ObservableDictionary(Of Guid, BuchungsZuordnung) = New ObservableDictionary(Of Guid, BuchungsZuordnung)

            Private WithEvents _BodenUntersuchungsZuordnungen As ObjectModel.ObservableCollection(Of BodenuntersuchungsZuordnungen.BUZuodnung) = New ObjectModel.ObservableCollection(Of BodenuntersuchungsZuordnungen.BUZuodnung)

            Private _BUwerte As BUWert
            Private _Zahlen As BuchungsAnzahlen

            Private _PSInfo As PSInformationen
            Private _DuengeInfo As DuengeInformationen

        End Class
    End Class

End Namespace
