Namespace Stuff
Public Class FKey
    ''' <summary>
    ''' Looks for an FKey= line in config.ini first; if none is found, reads the installation key
    ''' from the old binary key file, copies it into config.ini, deletes the old files and returns
    ''' it. Returns "" when neither source yields a key; errors are logged, never thrown.
    ''' </summary>
    Public Shared Function ReadKey() As String
        Try
            Dim pfad = path()
            If System.IO.File.Exists(pfad) Then
                Dim lines As String() = System.IO.File.ReadAllLines(pfad)
                For Each line In lines
                    If line.StartsWith("FKey=") Then
                        ' The first matching line wins, and its value is everything after the
                        ' prefix, possibly empty.
                        Return line.Substring("FKey=".Length)
                    End If
                Next
            End If
        Catch ex As Exception
            Print.LogLokal($"Stuff -> FKey -> readKey: {ex}")
        End Try

        Try
            ' Reached when config.ini is missing, has no FKey line, or could not be read.
            Dim path = $"{Daten.Instance.Pfad}\DorreTecBoot.key"
            If Not System.IO.File.Exists(path) Then
                Return ""
            End If

            ' FreeFile returns an unused VB file number; LockWrite keeps other processes from
            ' writing the file during the read.
            Dim i% = FreeFile()
            Dim I2 As New HSKey

            FileOpen(i, path, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
            ' FileGet reads as many characters as the string holds, so Space(11) skips an
            ' 11-character header before the record.
            Dim s As String = Space(11)
            FileGet(i, s)
            ' FileGet fills the structure field by field in declaration order, so the order and
            ' types of HSKey and its nested structures must match the file exactly.
            FileGet(i, I2)
            FileClose(i)

            ' The result of WriteKey is ignored, so the old files are deleted even if storing the
            ' key failed.
            WriteKey(I2.SKey.InstKey)

            ' File.Delete does nothing when a file does not exist, so missing files do not abort
            ' the cleanup.
            System.IO.File.Delete($"{Daten.Instance.Pfad}\Local.PFcfg")
            System.IO.File.Delete($"{Daten.Instance.Pfad}\Locale.PFcfg")
            System.IO.File.Delete($"{Daten.Instance.Pfad}\DorreTecBoot.key")
            System.IO.File.Delete($"{Daten.Instance.Pfad}\Pfad.txt")
            Return I2.SKey.InstKey
        Catch ex As Exception
            Print.LogLokal($"Stuff -> FKey -> readKey -> DorreTecBoot.key: {ex}")
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Deletes the whole config.ini, including any lines other than FKey.
    ''' </summary>
    Public Shared Sub DelelteKey()
        If System.IO.File.Exists(path()) Then
            System.IO.File.Delete(path())
        End If
    End Sub

    ''' <summary>
    ''' Creates config.ini holding one FKey line, or rewrites every existing FKey line, or appends
    ''' one; e.g. lines {"A=1"} becomes {"A=1", "FKey=key"}. Returns False only when an exception
    ''' occurs.
    ''' </summary>
    Public Shared Function WriteKey(key As String) As Boolean
        Try
            Dim pfad = path()
            If Not System.IO.File.Exists(pfad) Then
                System.IO.File.WriteAllText(pfad, $"FKey={key}")
            Else
                Dim lines As String() = System.IO.File.ReadAllLines(pfad)
                Dim success = False
                Dim n = lines.Count - 1
                For i = 0 To n
                    If lines(i).StartsWith("FKey=") Then
                        success = True
                        lines(i) = $"FKey={key}"
                    End If
                Next
                If Not success Then
                    ' VB ReDim takes the upper bound, so lines(lines.Length) grows the array by
                    ' exactly one element, which is then filled.
                    ReDim Preserve lines(lines.Length)
                    lines(lines.Length - 1) = $"FKey={key}"
                End If
                System.IO.File.WriteAllLines(path(), lines)
            End If
            Return True
        Catch ex As Exception
            Print.LogLokal($"Stuff -> FKey -> writeKey: {ex}")
            Return False
        End Try
    End Function

    Public Shared Function path() As String
        Return System.IO.Path.Combine(Daten.Instance.Pfad, "config.ini")
    End Function

    ''' <summary>
    ''' Record layout of the old key file; only SKey.InstKey is used, but each field must stay so
    ''' FileGet reads the bytes at the right offsets.
    ''' </summary>
    Private Structure SoftwareKey
        Public Sys As OSVERSIONINFOEX
        Public Domain$
        Public Machine$
        Public User$
        Public SysDirectory$
        Public NetFrameworkMajor As Integer
        Public NetFrameworkMinor As Integer
        Public cKey As Security.Cryptography.RSAParameters
        Public InstKey$
        Public RegKey$
        Dim _FreeKey$
        Public MaschKey$
        Public InstallDate As DateTime
        Private _OTime As Boolean
        Public Manipuliert As Boolean

        Public Property FreeKey() As String
            Get
                Return _FreeKey
            End Get
            Set(value As String)
                Me._FreeKey = value
            End Set
        End Property

        Public Property OverTime() As Boolean
            Get
                Return _OTime
            End Get
            Set(value As Boolean)
                Me._OTime = value
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Fields are read in this order: hardware, software, then user data.
    ''' </summary>
    Private Structure HSKey
        Public HKey As HardwareKey
        Public SKey As SoftwareKey
        Public UKey As UserKey
    End Structure

    Private Structure HardwareKey

        Public Processor As Integer
        Public ProcessorCounter As Integer
        Public ProcessorType As Integer
        Public DriveLogical As Integer
        Public DriveKey$
        Public DriveSize As Long
        Public Memory As Integer
        Public KeyGuid As Guid
        Public MacAdress$
    End Structure

    Private Structure OSVERSIONINFOEX

        Public OSVersionInfoSize As Integer
        Public MajorVersion As Integer
        Public MinorVersion As Integer
        Public BuildNumber As Integer
        Public PlattformID As Integer
        ''' <summary>
        ''' VBFixedString makes FileGet read exactly 128 characters; MarshalAs only affects interop
        ''' marshalling.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=128)>
        <VBFixedString(128)>
        Public Version As String
        Public SPMajor As Short
        Public SPMinor As Short
        Public SuiteMask As Short
        Public ProductType As Byte
        Public Reserved As Byte
    End Structure

    Private Structure UserKey

        Public User$
        Public Corporation$
        Public Strasse$
        Public PLZ$
        Public Ort$
        Public Telefon$
        Public Fax$
        Public eMail$
        Public Password$
        Public ActivationCounter As Integer
    End Structure
End Class
End Namespace
