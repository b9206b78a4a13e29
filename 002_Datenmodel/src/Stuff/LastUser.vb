Imports Newtonsoft.Json
Imports System.IO
Namespace Stuff
<Serializable>
Public Class LastUser
	Public Property UserName As String
	Public Property UserPWD As String
	Public Property AutoLogin As Boolean

	''' <summary>
	''' The file sits in the user-data folder of Daten.Instance.
	''' </summary>
	Public Shared Function UserPath() As String
		Return Path.Combine(Daten.Instance.PfadUserData, "user.info")
	End Function

	''' <summary>
	''' Returns Nothing when no file exists. A stored password is decrypted with AES, while an empty
	''' one stays empty.
	''' </summary>
	Public Shared Function ReadUser() As LastUser
		If File.Exists(UserPath) Then
			Dim user As LastUser = DirectCast(JsonConvert.DeserializeObject(File.ReadAllText(UserPath), GetType(LastUser)), LastUser)
			If Not String.IsNullOrWhiteSpace(user.UserPWD) Then user.UserPWD = New AES().Entschluesseln(user.UserPWD)
			Return user
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Changes the passed object: without auto-login the password is cleared, otherwise it is
	''' replaced by its encrypted form before the JSON is written.
	''' </summary>
	Public Shared Sub WriteUser(user As LastUser)
		If Not user.AutoLogin Then
			user.UserPWD = ""
		Else
			user.UserPWD = New AES().Verschluesseln(user.UserPWD)
		End If
		File.WriteAllText(UserPath, JsonConvert.SerializeObject(user))
	End Sub

	Public Shared Sub DeleteUser()
		If File.Exists(UserPath) Then File.Delete(UserPath)
	End Sub

End Class
End Namespace
