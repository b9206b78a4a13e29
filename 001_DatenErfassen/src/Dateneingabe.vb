' Validates form input and asks before deleting. WertCheck runs a chain of checks on one value and
' returns True only if all pass, writing a German message to result on failure. ObjektCheck does
' the same for a required selection. Rückfrage shows a Yes/No dialog and returns True only for
' Yes.
Imports System.Security.RightsManagement

''' <summary>
''' Prüfroutinen Dateneingabe
''' </summary>
Public Class Prüfen

#Region "Variable Wertprüfung"
    ''' <summary>
    ''' Prüfung auf mindest Inhalt
    ''' </summary>
    ''' <param name="value">Wert</param>
    ''' <param name="result">Ergebnistext</param>
    ''' <param name="Mindestlaenge">Minimum Text Zeichen</param>
    ''' <param name="GroesserNull">Muss größer null sein</param>
    ''' <param name="LeerWerteErlaubt"></param>
    ''' <param name="MaxWert">max Wert</param>
    ''' <param name="ValueList">Wertvorgabe als Integer Liste</param>
    ''' <returns>OK</returns>
    Public Shared Function WertCheck(ByVal value As Object, ByRef result As String, Optional Mindestlaenge As Integer = 0, Optional GroesserNull As Boolean = False, Optional LeerWerteErlaubt As Boolean = False, Optional MaxWert As Double? = Nothing, Optional ValueList As List(Of Integer) = Nothing) As Boolean
        Try
            ' Despite its name, True here means the value passed. Each failed check sets it False,
            ' and result is only written on failure, so a passing call leaves result unchanged.
            Dim HatFehler As Boolean = True

            ' Empty or whitespace input skips the length and number checks: with LeerWerteErlaubt
            ' it passes, otherwise it fails.
            If String.IsNullOrWhiteSpace(value) Then
                If Not LeerWerteErlaubt Then
                    result = "Eingabe erforderlich"
                    HatFehler = False
                End If
            Else

                ' A Mindestlaenge of 0 turns the length check off. Later failing checks overwrite
                ' result, so the last failure's message wins.
                If Mindestlaenge <> 0 Then
                    If value.ToString.Length < Mindestlaenge Then
                        result = $"Eingabe zu kurz (mindestens {Mindestlaenge} Zeichen)"
                        HatFehler = False
                    End If
                End If

                If GroesserNull Then
                    If CDbl(value) <= 0 Then
                        result = "Eingabe größer Null erforderlich"
                        HatFehler = False
                    End If
                End If
                If MaxWert IsNot Nothing Then
                    ' Text that CDbl cannot read, e.g. "abc", throws into the Catch. Example: "5"
                    ' with MaxWert 3 fails, since 5 <= 3 is false.
                    If Not (CDbl(value) <= MaxWert) Then
                        result = "Wert zu groß"
                        HatFehler = False
                    End If
                End If
            End If
            ' Runs only if all earlier checks passed, e.g. "4" against {1, 2, 3} gives "Ungültiger
            ' Wert".
            If HatFehler AndAlso ValueList IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(value) Then
                HatFehler = ValueList.Contains(CInt(value))
                If Not HatFehler Then
                    result = "Ungültiger Wert"
                End If
            End If

            Return HatFehler
        Catch ex As Exception
            result = "ungültig"
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Prüfung auf vorhandensein eines Objektes (=NichtNichts)
    ''' </summary>
    ''' <param name="value">Zu prüfendes Objekt</param>
    ''' <param name="result">resultat</param>
    ''' <returns></returns>
    Public Shared Function ObjektCheck(ByVal value As Object, ByRef result As String) As Boolean
        If value Is Nothing Then
            result = "Eintrag wählen"
            Return False
        End If
        result = ""
        Return True
    End Function
#End Region

    Public Shared Function Rückfrage(Optional o As Object = Nothing) As Boolean
        Dim msg As String
        If o IsNot Nothing Then
            ' Name is read late-bound, giving "<Name> löschen", a blank line, then "Sicher?".
            msg = o?.Name
            msg &= " löschen" & vbNewLine & vbNewLine & "Sicher?"
        Else
            msg = "Daten wirklich löschen?"
        End If
        Return MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "ProFlura") = MsgBoxResult.Yes
    End Function



End Class ' Prüfen
