' Adds an empty Organische3JahresDuengerWerte part and a parameterless delegate to Schlag, then
' defines SchlagAnzeigeOptionen, a set of Boolean display switches. Each switch setter stores its
' value and raises an event: XSchläge and OhneAnbau raise FilterÄnderung, most others raise
' Verändert, and AllesZeigen raises none. Anzeigewert packs eighteen switches into one integer bit
' mask and unpacks it through the same setters. Assigning it therefore fires Verändert seventeen
' times, whether or not any value changed. HatAutoDoku takes its value lazily from the program
' configuration.
Namespace GrundDaten
Partial Public Class Schlaege
    Inherits DatenMaster
    Partial Public Class Schlag
        Inherits SchlagSatzMaster

        Partial Public Class Organische3JahresDuengerWerte


        End Class

        Public Delegate Sub InfoChangedEventHandler()

    End Class
End Class

    Public Class SchlagAnzeigeOptionen

        ''' <summary>
        ''' Raised by XSchläge and OhneAnbau, the two switches that change which Schläge are shown
        ''' rather than how they are shown.
        ''' </summary>
        Public Event FilterÄnderung()
        ''' <summary>
        ''' Raised by every flag setter from MM to PrestBedarf (via OnWerteVerändert), and by
        ''' SortierAb, ShowKommentar, ShowDüngung and BuchungenGrupperien. Setters raise it even
        ''' when the new value equals the old one.
        ''' </summary>
        Public Event Verändert()

        ''' <summary>
        ''' Auto-property, so setting it raises no event, unlike the other flags; it occupies bit 0
        ''' (value 1) of Anzeigewert.
        ''' </summary>
        Public Property AllesZeigen As Boolean

        ''' <summary>
        ''' MM through PrestBedarf all follow this pattern: store into the private field, then call
        ''' OnWerteVerändert so listeners refresh.
        ''' </summary>
        Public Property MM As Boolean
            Set(value As Boolean)
                _mm = value
                OnWerteVerändert()
            End Set
            Get
                Return _mm
            End Get
        End Property
        Public Property BE As Boolean
            Set(value As Boolean)
                _be = value
                OnWerteVerändert()
            End Set
            Get
                Return _be
            End Get
        End Property

        Public Property PS As Boolean
            Set(value As Boolean)
                _ps = value
                OnWerteVerändert()
            End Set
            Get
                Return _ps
            End Get
        End Property
        Public Property MD As Boolean
            Set(value As Boolean)
                _md = value
                OnWerteVerändert()
            End Set
            Get
                Return _md
            End Get
        End Property
        Public Property WD As Boolean
            Set(value As Boolean)
                _wd = value
                OnWerteVerändert()
            End Set
            Get
                Return _wd
            End Get
        End Property
        Public Property WA As Boolean

            Set(value As Boolean)
                _wa = value
                OnWerteVerändert()
            End Set
            Get
                Return _wa
            End Get
        End Property
        Public Property ER As Boolean

            Set(value As Boolean)
                _er = value
                OnWerteVerändert()
            End Set
            Get
                Return _er
            End Get
        End Property
        Public Property KO As Boolean

            Set(value As Boolean)
                _ko = value
                OnWerteVerändert()
            End Set
            Get
                Return _ko
            End Get
        End Property
        Public Property WE As Boolean

            Set(value As Boolean)
                _we = value
                OnWerteVerändert()
            End Set
            Get
                Return _we
            End Get
        End Property
        Public Property AG As Boolean
            Set(value As Boolean)
                _ag = value
                OnWerteVerändert()
            End Set
            Get
                Return _ag
            End Get
        End Property
        Public Property BR As Boolean
            Set(value As Boolean)
                _br = value
                OnWerteVerändert()
            End Set
            Get
                Return _br
            End Get
        End Property
        Public Property Nmin As Boolean
            Set(value As Boolean)
                _nmin = value
                OnWerteVerändert()
            End Set
            Get
                Return _nmin
            End Get
        End Property
        Public Property Sorten As Boolean
            Set(value As Boolean)
                _Sorten = value
                OnWerteVerändert()
            End Set
            Get
                Return _Sorten
            End Get
        End Property
        Public Property WZ As Boolean
            Set(value As Boolean)
                _WZ = value
                OnWerteVerändert()
            End Set
            Get
                Return _WZ
            End Get
        End Property
        Public Property DungBedarf As Boolean
            Set(value As Boolean)
                _DungBedarf = value
                OnWerteVerändert()
            End Set
            Get
                Return _DungBedarf
            End Get
        End Property
        Public Property RestBedarf As Boolean
            Set(value As Boolean)
                _RestBedarf = value
                OnWerteVerändert()
            End Set
            Get
                Return _RestBedarf
            End Get
        End Property
        Public Property PrestBedarf As Boolean
            Set(value As Boolean)
                _PrestBedarf = value
                OnWerteVerändert()
            End Set
            Get
                Return _PrestBedarf
            End Get
        End Property

        ''' <summary>
        ''' On first read, copies AutoDoku from the program configuration into _hatAutoDoku and
        ''' returns that cached value afterwards, so later configuration changes are not picked up
        ''' by this instance.
        ''' </summary>
        Public Property HatAutoDoku As Boolean
            Get
                If Not _hatAutoDoku.HasValue Then
                    _hatAutoDoku = Daten.Instance.ProgrammConfig.AutoDoku
                End If

                Return _hatAutoDoku
            End Get
            Set(value As Boolean)

            End Set
        End Property

        Private _mm As Boolean
        Private _be As Boolean
        Private _ps As Boolean
        Private _md As Boolean
        Private _wd As Boolean
        Private _wa As Boolean
        Private _er As Boolean
        Private _ko As Boolean
        Private _we As Boolean
        Private _ag As Boolean
        Private _br As Boolean
        Private _nmin As Boolean
        Private _Sorten As Boolean
        Private _WZ As Boolean
        Private _DungBedarf As Boolean
        Private _RestBedarf As Boolean
        Private _PrestBedarf As Boolean
        ''' <summary>
        ''' Nothing marks "not yet read from the configuration"; HatAutoDoku fills it on first
        ''' access.
        ''' </summary>
        Private _hatAutoDoku As Boolean? = Nothing
        ''' <summary>
        ''' Raises FilterÄnderung, not Verändert, so only filter listeners react to this switch.
        ''' </summary>
        Public Property XSchläge As Boolean
            Set(value As Boolean)
                _XS = value
                RaiseEvent FilterÄnderung()
            End Set
            Get
                Return _XS
            End Get
        End Property
        Dim _XS As Boolean

        Public Property OhneAnbau As Boolean
            Set(value As Boolean)
                _OAbau = value
                RaiseEvent FilterÄnderung()
            End Set
            Get
                Return _OAbau
            End Get
        End Property
        ''' <summary>
        ''' Declared without a type, so it holds an Object. Before the first assignment it is
        ''' Nothing, which the Boolean getter converts to False.
        ''' </summary>
        Dim _OAbau

        ''' <summary>
        ''' Public, so other code can force a Verändert notification without changing a flag.
        ''' </summary>
        Public Sub OnWerteVerändert()
            RaiseEvent Verändert()
        End Sub

        ''' <summary>
        ''' Bit mask of the display flags, in this bit order: AllesZeigen=1, MM=2, BE=4, PS=8,
        ''' MD=16, WD=32, WA=64, ER=128, KO=256, WZ=512, Sorten=1024, WE=2048, AG=4096, BR=8192,
        ''' Nmin=16384, DungBedarf=32768, RestBedarf=65536, PrestBedarf=131072. WZ and Sorten are
        ''' ordered differently here than in the property declarations, so any new flag must keep
        ''' getter and setter bit numbers in step. Example: 25 = 1+8+16 means AllesZeigen, PS and MD
        ''' on, everything else off.
        ''' </summary>
        Public Property Anzeigewert As Integer
            Get
                ' Rebuilt from the flags on every read, so the result always reflects the current
                ' properties, not a previously assigned number.
                AWert = 0
                If AllesZeigen Then
                    AWert = 1
                End If
                If MM Then
                    AWert += 2
                End If
                If BE Then
                    AWert += 4
                End If
                If PS Then
                    AWert += 8
                End If
                If MD Then
                    AWert += 16
                End If
                If WD Then
                    AWert += 32
                End If
                If WA Then
                    AWert += 64
                End If
                If ER Then
                    AWert += 128
                End If
                If KO Then
                    AWert += 256
                End If
                If WZ Then
                    AWert += 512
                End If
                If Sorten Then
                    AWert += 1024
                End If
                If WE Then
                    AWert += 2048
                End If
                If AG Then
                    AWert += 4096
                End If
                If BR Then
                    AWert += 8192
                End If
                If Nmin Then
                    AWert += 16384
                End If
                If DungBedarf Then
                    AWert += 32768
                End If
                If RestBedarf Then
                    AWert += 65536
                End If
                If PrestBedarf Then
                    AWert += 131072
                End If
                Return AWert
            End Get
            Set(value As Integer)
                AWert = value
                ' Every bit position from 0 to 20 is visited, so each known flag is explicitly set
                ' true or false. Bits 18 to 20 match no Case and are ignored, and bits above 20
                ' are never read.
                For i = 0 To 20
                    ' Tests bit i. For value 25, i=0, 3 and 4 yield True, giving AllesZeigen, PS
                    ' and MD.
                    Dim b As Boolean = (AWert And Math.Pow(2, i)) <> 0
                    Select Case i
                        Case 0
                            AllesZeigen = b
                        Case 1
                            ' Assigning through the property, not the field, means each of the
                            ' seventeen flag cases raises Verändert once during a single
                            ' Anzeigewert assignment.
                            MM = b
                        Case 2
                            BE = b
                        Case 3
                            PS = b
                        Case 4
                            MD = b
                        Case 5
                            WD = b
                        Case 6
                            WA = b
                        Case 7
                            ER = b
                        Case 8
                            KO = b
                        Case 9
                            WZ = b
                        Case 10
                            Sorten = b
                        Case 11
                            WE = b
                        Case 12
                            AG = b
                        Case 13
                            BR = b
                        Case 14
                            Nmin = b
                        Case 15
                            DungBedarf = b
                        Case 16
                            RestBedarf = b
                        Case 17
                            PrestBedarf = b
                    End Select
                Next
            End Set
        End Property


        ''' <summary>
        ''' Scratch storage shared by the Anzeigewert getter and setter. The getter overwrites it
        ''' before use, so this initializer does not set any flag.
        ''' </summary>
        Private AWert As Integer = 25
        ''' <summary>
        ''' Raises Verändert directly rather than via OnWerteVerändert; listeners see the same event
        ''' either way.
        ''' </summary>
        Public Property SortierAb As Boolean
            Set(value As Boolean)
                _SortierAb = value
                RaiseEvent Verändert()
            End Set
            Get
                Return _SortierAb
            End Get
        End Property
        Dim _SortierAb As Boolean

        Public Property ShowKommentar As Boolean
            Set(value As Boolean)
                _ShowKommentar = value
                RaiseEvent Verändert()
            End Set
            Get
                Return _ShowKommentar
            End Get
        End Property
        Dim _ShowKommentar As Boolean
        ''' <summary>
        ''' Public auto-property serving as the backing store for ShowDüngung. Assigning it directly
        ''' changes the value without raising Verändert.
        ''' </summary>
        Public Property _ShowDünugung As Boolean
        Public Property ShowDüngung As Boolean
            Set(value As Boolean)
                _ShowDünugung = value
                RaiseEvent Verändert()
            End Set
            Get
                Return _ShowDünugung
            End Get
        End Property
        ''' <summary>
        ''' Stores into _BuchungenGruppieren, declared below, and raises Verändert like the other
        ''' display switches.
        ''' </summary>
        Public Property BuchungenGrupperien As Boolean
            Set(value As Boolean)
                _BuchungenGruppieren = value
                RaiseEvent Verändert()
            End Set
            Get
                Return _BuchungenGruppieren
            End Get
        End Property
        Dim _BuchungenGruppieren As Boolean
    End Class
End Namespace
