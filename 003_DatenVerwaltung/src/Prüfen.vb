' Shared validation helpers that return True or False and report a German message through a ByRef
' string, plus a yes/no confirmation prompt. VmVerpackungEdit calls them from its IDataErrorInfo
' indexer and keeps the Boolean results as flags for its combined OK state.
Imports System.Windows
Imports System.Windows.Controls
Imports Datenmodel.Stammdaten.Einheiten
''' <summary>Minimum lengths passed to WertCheck.</summary>
Public Enum PrüfTyp
    Name = 3
End Enum

Public Class Prüfen

    ''' <summary>
    ''' Runs every enabled check in sequence and keeps going after a failure, so result holds the
    ''' message of the last failing check. result is written only on failure, so callers pass it in
    ''' empty. Any exception is caught and reported as "ungültig", for example CDbl on text like
    ''' "abc" when GroesserNull is set.
    ''' </summary>
    Shared Function WertCheck(value As Object, ByRef result As String, Optional Mindestlaenge As Integer = 0, Optional GroesserNull As Boolean = False, Optional LeerWerteErlaubt As Boolean = False, Optional value2 As Object = Nothing,
                              Optional MaxLaenge As Integer = 0, Optional MussNumerisch As Boolean = False) As Boolean
        Try
            Dim ok As Boolean = True

            If TypeOf (value) Is Einheit Then
                Dim e As Einheit = value
                ' An Einheit with Id 0 counts as no unit chosen; when value2 is also an Einheit,
                ' both must share the same EHTyp.
                If e.Id = 0 Then
                    result = "Einheit wählen"
                    ok = False
                End If

                Dim e2 As Einheit = TryCast(value2, Einheit)
                If e2 IsNot Nothing Then
                    If e.EHTyp <> e2.EHTyp Then
                        result = "Einheiten angleichen"
                        ok = False
                    End If
                End If

            Else

                ' Implicit conversion to String, so a Nothing value such as an empty Double?
                ' counts as blank.
                If String.IsNullOrWhiteSpace(value) Then
                    If Not LeerWerteErlaubt Then
                        result = "Eingabe erforderlich"
                        ok = False
                    End If
                Else
                    If Mindestlaenge <> 0 Then
                        If value.ToString.Length < Mindestlaenge Then
                            result = "Eingabe zu kurz (mindestens " & Mindestlaenge & " Zeichen)"
                            ok = False
                        End If
                    End If

                    If GroesserNull Then
                        If CDbl(value) <= 0 Then
                            result = "Eingabe größer Null erforderlich"
                            ok = False
                        End If

                    End If

                    If IsNumeric(value2) Then
                        ' value2 acts as an upper bound rounded to six decimals: with value2 =
                        ' 2.0000004 the bound becomes 2, so a value of 2.0000001 fails.
                        If CDbl(value) > Math.Round(CDbl(value2), 6) Then
                            result = "Wert zu groß"
                            ok = False
                        End If
                    End If

                    If MaxLaenge > 0 Then
                        If value.ToString.Length > MaxLaenge Then
                            result = "Wert zu lange"
                            ok = False
                        End If

                    End If

                    If MussNumerisch Then
                        If Not IsNumeric(value) Then
                            result = "Nur Zahlen"
                            ok = False
                        End If
                    End If

                End If
            End If

            Return ok

        Catch ex As Exception
            result = "ungültig"
            Return False
        End Try
    End Function

    Shared Function ObjektCheck(value As Object, ByRef result As String) As Boolean

        If value Is Nothing Then
            result = "Eintrag wählen"
            Return False
        Else
            result = ""
            Return True
        End If
    End Function

    Shared Function UhrzeitCheck(value As Object, ByRef result As String) As Boolean

        If value Is Nothing Then
            result = "Eingabe erforderlich"
            Return False
        Else

            ' Accepts 24-hour H:MM or HH:MM, e.g. "7:05" and "23:59"; "24:00" and "7:5" fail. On
            ' success result is left untouched.
            Dim pattern As String = "^([01]?[0-9]|2[0-3]):[0-5][0-9]$"
            Dim oRegEx As New System.Text.RegularExpressions.Regex(pattern)
            Dim ok As Boolean = oRegEx.IsMatch(value)
            If Not ok Then
                result = "Uhrzeitformat"
            End If
            Return ok
        End If

    End Function

    Public Shared Function Rückfrage(Optional o As Object = Nothing, Optional MSG As String = "") As Boolean
        Dim r As MsgBoxResult
        Dim MB As String
        Try
            If Not o Is Nothing Then
                ' Name is read late-bound; an object without it throws, and the catch falls back
                ' to a bare "Sicher?" prompt.
                MB = o?.Name
                ' Example: Name "Sack" with no MSG gives "Sack löschen", a blank line, then
                ' "Sicher?".
                MB &= If(MSG = "", " löschen", vbNewLine & MSG)
                MB &= vbNewLine & vbNewLine & "Sicher?"
            Else
                If MSG <> "" Then
                    MB = MSG
                Else
                    MB = "Daten Sicher?"
                End If
            End If

        Catch ex As Exception
            MB = "Sicher?"
        End Try
        r = MsgBox(MB, vbQuestion + vbYesNo, "ProFlura")
        ' Only an explicit Yes returns True.
        Rückfrage = (r = MsgBoxResult.Yes)
    End Function

End Class
