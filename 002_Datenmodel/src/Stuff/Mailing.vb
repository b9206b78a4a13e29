Imports System.Net.Mail

Namespace Stuff
Public Class Mailing

	''' <summary>
	''' Posts the message fields through Http.postHttp and returns True only for an ok status. With
	''' no As clause, the result is an Object holding that Boolean.
	''' </summary>
	Public Shared Function SendMail(Betreff As String, Nachricht As String, Optional Empfaenger As String = Nothing,
			Optional Absender As String = Nothing, Optional AbsenderName As String = Nothing, Optional IstHtml As Boolean = False)
		Dim args As New Dictionary(Of String, String)
		args("Token") = "<MAIL-API-TOKEN>"
		args("Subject") = Betreff
		args("Body") = Nachricht
		' A blank recipient or sender falls back to fixed defaults, and a given sender gets a
		' display name only if AbsenderName is set.
		If String.IsNullOrWhiteSpace(Empfaenger) Then
			args("Adressen") = "empfang1@firma.example, empfang2@druckerei.example"
		Else
			args("Adressen") = Empfaenger
		End If
		If String.IsNullOrWhiteSpace(Absender) Then
			args("Sender") = "support@firma.example"
			args("SenderName") = "Support Team"
		Else
			args("Sender") = Absender
			If Not String.IsNullOrWhiteSpace(AbsenderName) Then args("SenderName") = AbsenderName
		End If
		' The Boolean is stored as its text, True or False, because the dictionary holds strings.
		args("IsHTML") = IstHtml
		Dim ret As HttpResult = Http.postHttp("https://serverapi.example/api/Mail/Postmail", args, False, Nothing)
		Return ret.status = HttpStatus.ok
	End Function

End Class
End Namespace
