' STAND-IN for the SD card (a device). Mono on Linux reports no drive as Removable, so this
' replaces System.IO.DriveInfo inside the program with just what DriverFile_SD_Card uses: one
' removable drive for each folder listed in the environment variable SD_CARDS (folders separated
' by ':'), ready when the folder exists and labelled with the folder's name.
Namespace Global.System.IO

    Public NotInheritable Class DriveInfo

        Private ReadOnly Cartella As String

        Private Sub New(ByVal Cartella As String)
            Me.Cartella = Path.GetFullPath(Cartella).TrimEnd(Path.DirectorySeparatorChar)
        End Sub

        Public Shared Function GetDrives() As DriveInfo()
            Dim Elenco() As String = Split(Environment.GetEnvironmentVariable("SD_CARDS") & "", ":")
            Return Array.ConvertAll(Array.FindAll(Elenco, Function(c) c <> ""), Function(c) New DriveInfo(c))
        End Function

        ''' <summary>
        ''' Ends in the path separator, as a drive root does, so that the program appends
        ''' "USER\USER.XML" to it.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Return Cartella & Path.DirectorySeparatorChar
            End Get
        End Property

        Public ReadOnly Property IsReady As Boolean
            Get
                Return Directory.Exists(Cartella)
            End Get
        End Property

        Public ReadOnly Property DriveType As DriveType
            Get
                Return DriveType.Removable
            End Get
        End Property

        Public ReadOnly Property VolumeLabel As String
            Get
                Return Path.GetFileName(Cartella)
            End Get
        End Property

    End Class

End Namespace
