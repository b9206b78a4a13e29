' View model for proposing a consultant ("Berater") or service provider, wrapping a
' Datenmodel.DienstLeister held in Base. The label properties and IstOrg/IstDienst switch on
' Base.VorschlagTyp. The field properties read and write Base directly. The IDataErrorInfo indexer
' validates each field and records the result in a flag, and DatenOK combines all five flags.
' OnVorschlagSenden switches from entry mode to result mode and raises VorschlagSenden. Base must
' be assigned before any of these properties is read, or the access throws.
Imports System.ComponentModel
Imports System.Windows
Imports Datenmodel
Imports System.Net.Mail


Namespace MitarbeiterVerwaltung
    Public Class Vorschlag
        Implements INotifyPropertyChanged
        Implements IDataErrorInfo

        ''' <summary>
        ''' Bindings listen to this event; only VorschlagText, VorschlagErfassen, ResultatVisible
        ''' and DatenOK ever raise it.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' The name is passed as a string, so it must match the property name exactly for bindings
        ''' to refresh.
        ''' </summary>
        Private Sub OnPropertyChanged(value As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
        End Sub

        ''' <summary>
        ''' Raised by OnVorschlagSenden without arguments, so listeners read the entered data from
        ''' this object.
        ''' </summary>
        Public Event VorschlagSenden()
        Public Property Base As Datenmodel.DienstLeister
        ''' <summary>
        ''' Only Berater gets its own title; every other type falls through to the service-provider
        ''' text.
        ''' </summary>
        Public ReadOnly Property VorschlagTitel As String
            Get
                If Base.VorschlagTyp = VorschlagsTypen.Berater Then
                    Return "Berater vorschlagen"
                Else
                    Return "Dienstleister vorschlagen"
                End If
            End Get
        End Property
        Public ReadOnly Property OrganisationsName As String
            Get
                If Base.VorschlagTyp = VorschlagsTypen.Berater Then
                    Return "Name der Organisation"
                Else
                    Return "Dienstleister"
                End If
            End Get
        End Property
        ''' <summary>
        ''' IstOrg and IstDienst are always opposite. Neither raises change notification, so bound
        ''' views keep their old value if Base or its type changes later.
        ''' </summary>
        Public ReadOnly Property IstOrg As Boolean
            Get
                If Base.VorschlagTyp = VorschlagsTypen.Berater Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
        Public ReadOnly Property IstDienst As Boolean
            Get
                If Base.VorschlagTyp <> VorschlagsTypen.Berater Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Starts in entry mode. Assigning it directly raises no notification; only
        ''' OnVorschlagSenden notifies the view.
        ''' </summary>
        Public Property VorschlagErfassen As Boolean = True
        ''' <summary>
        ''' Inverse of VorschlagErfassen: Collapsed while entering, Visible once sent.
        ''' </summary>
        Public ReadOnly Property ResultatVisible As Visibility
            Get
                If VorschlagErfassen Then
                    Return Visibility.Collapsed
                Else
                    Return Visibility.Visible
                End If
            End Get
        End Property

        Private _VorschlagText As String
        Public Property VorschlagText As String
            Get
                Return _VorschlagText
            End Get
            Set(value As String)
                _VorschlagText = value
                OnPropertyChanged("VorschlagText")
            End Set
        End Property
        ''' <summary>
        ''' Switches to result mode and notifies the view before raising the event, so handlers
        ''' already see VorschlagErfassen as False.
        ''' </summary>
        Public Sub OnVorschlagSenden()
            VorschlagErfassen = False
            OnPropertyChanged("VorschlagErfassen")
            OnPropertyChanged("ResultatVisible")
            RaiseEvent VorschlagSenden()
        End Sub

        ''' <summary>
        ''' These pass-through properties raise no PropertyChanged. Validation runs when the binding
        ''' queries the indexer after a write.
        ''' </summary>
        Public Property EMail As String
            Get
                Return Base.EMail
            End Get
            Set(value As String)
                Base.EMail = value
            End Set
        End Property
        Public Property Telefon As String
            Get
                Return Base.Telefon
            End Get
            Set(value As String)
                Base.Telefon = value
            End Set
        End Property
        Public Property PLZ As String
            Get
                Return Base.PLZ
            End Get
            Set(value As String)
                Base.PLZ = value
            End Set
        End Property
        ''' <summary>
        ''' Typed as Object so a binding can supply non-string values. CStr converts the value
        ''' before it is stored in Base.
        ''' </summary>
        Public Property Ort As Object
            Get
                Return Base.Ort
            End Get
            Set(value As Object)
                Base.Ort = CStr(value)
            End Set
        End Property

        ''' <summary>
        ''' The organisation name is stored in Base.Nachname.
        ''' </summary>
        Public Property Organisation As String
            Get
                Return Base.Nachname
            End Get
            Set(value As String)
                Base.Nachname = value
            End Set
        End Property
        ''' <summary>
        ''' No object-level error; only per-field messages from the indexer are reported.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.[Error]
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' All flags start False, so DatenOK stays False until each of the five fields has been
        ''' validated with a value.
        ''' </summary>
        Private bTel, bEmail, bName, bPLZ, bOrt As Boolean
        ''' <summary>
        ''' Returns "" for a valid field and a message otherwise, updating the matching flag along
        ''' the way. Column names not listed return "" and leave the flags unchanged. Example: EMail
        ''' "abc" is not blank, but MailAddress rejects it, so bEmail becomes False and
        ''' "Emailadresse ungültig!" is returned.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim sTemp As String = ""
                Select Case columnName
                    Case "EMail"
                        If String.IsNullOrWhiteSpace(EMail) Then
                            bEmail = False
                            sTemp = "Angabe erforderlich"
                        Else
                            Try
                                Dim m As MailAddress = New MailAddress(EMail)
                                bEmail = True
                            Catch ex As Exception
                                bEmail = False
                                sTemp = "Emailadresse ungültig!"
                            End Try
                        End If
                    Case "Telefon"
                        If String.IsNullOrWhiteSpace(Telefon) Then
                            bTel = False
                            sTemp = "Angabe erforderlich"
                        Else
                            bTel = True
                        End If
                    Case "PLZ"
                        If String.IsNullOrWhiteSpace(PLZ) Then
                            bPLZ = False
                            sTemp = "Angabe erforderlich"
                        Else
                            bPLZ = True
                        End If
                    Case "Ort"
                        If String.IsNullOrWhiteSpace(CStr(Ort)) Then
                            bOrt = False
                            sTemp = "Angabe erforderlich"
                        Else
                            bOrt = True
                        End If
                    Case "Organisation"
                        If String.IsNullOrWhiteSpace(Organisation) Then
                            bName = False
                            sTemp = "Angabe erforderlich"
                        Else
                            bName = True
                        End If
                End Select
                ' Raised on every lookup so a control bound to DatenOK follows the latest flags.
                OnPropertyChanged("DatenOK")
                Return sTemp
            End Get
        End Property

        Public ReadOnly Property DatenOK As Boolean
            Get
                ' Non-short-circuit And. All five flags must be True.
                Return bTel And bEmail And bName And bPLZ And bOrt
            End Get
        End Property

    End Class


End Namespace
