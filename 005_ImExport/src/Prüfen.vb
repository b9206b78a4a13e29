''' <summary>
''' Validates one input value: WertCheck returns True if it passes, otherwise False with a German
''' message in result. Blank values fail unless LeerWerteErlaubt is set. Non-blank values are
''' checked against Mindestlaenge when it is not zero, and must be a positive number when
''' GroesserNull is set. If both of these checks fail, the later number message overwrites the
''' length message. Any conversion error yields "ungültig". On success result is left unchanged.
''' </summary>
Public Class Prüfen

    Public Shared Function WertCheck(value As Object, ByRef result As String, Optional Mindestlaenge As Integer = 0, Optional GroesserNull As Boolean = False, Optional LeerWerteErlaubt As Boolean = False) As Boolean

        Try
            Dim r = True

            If String.IsNullOrWhiteSpace(CStr(value)) Then
                If Not LeerWerteErlaubt Then
                    result = "Eingabe erforderlich"
                    r = False
                End If
            Else
                If Mindestlaenge <> 0 Then
                    If CStr(value).Length < Mindestlaenge Then
                        result = "Eingabe zu kurz (mindestens " & Mindestlaenge & " Zeichen)"
                        r = False
                    End If
                End If

                If GroesserNull Then
                    ' Zero and negative numbers fail here. Text that is not a number makes CDbl
                    ' throw, and the Catch reports that as "ungültig".
                    If CDbl(value) <= 0 Then
                        result = "Eingabe größer Null erforderlich"
                        r = False
                    End If
                End If

            End If

            Return r
        Catch ex As Exception
            result = "ungültig"
            Return False
        End Try


    End Function
End Class
