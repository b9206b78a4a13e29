Imports System.Xml.Serialization
Imports System.IO
Namespace Stuff
Public Class SupportConfig

	''' <summary>
	''' Reads SupportNeu.cfg from the data folder with XmlSerializer. A missing file gives Nothing,
	''' and a malformed one lets the exception through.
	''' </summary>
	Public Shared Function GetConfig() As SupportConfigNeu
		Dim path As String = $"{Daten.Instance.Pfad()}\SupportNeu.cfg"
		If File.Exists(path) Then
			Dim ser As New XmlSerializer(GetType(SupportConfigNeu))
			Using reader As New FileStream(path, FileMode.Open)
				Dim conf As SupportConfigNeu = DirectCast(ser.Deserialize(reader), SupportConfigNeu)
				reader.Close()
				Return conf
			End Using
		End If
		Return Nothing
	End Function

End Class
End Namespace
