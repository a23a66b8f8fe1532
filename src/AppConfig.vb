''' <summary>
''' Holds application-wide state as shared module fields: mutable flags and settings that other code
''' reads and writes directly, plus read-only paths and OS checks computed once when the module is
''' first used. Fields are initialized in declaration order, so TempDirectory exists before the
''' paths built from it, and IsLegacyWindows before FontSize. The temp paths all sit under one
''' randomly named folder chosen at initialization, so they differ from run to run but stay fixed
''' within a run.
''' </summary>
Friend Module AppConfig

    ''' <summary>
    ''' Built from the startup folder plus the lower-cased product name, with its extension
    ''' replaced; if the product name itself contains a dot, e.g. "my.app", the text after that dot
    ''' is what ChangeExtension replaces.
    ''' </summary>
    Public ReadOnly SettingsFilePath As String = IO.Path.ChangeExtension(IO.Path.Combine(Application.StartupPath, Application.ProductName.ToLower()), StringTable.aug(-352579024))

    Public IsAutoUpdate As Boolean
    ''' <summary>
    ''' Starts as Prompt (0) until assigned, since an enum field defaults to zero.
    ''' </summary>
    Public DownloadPreference As DownloadMode

    Public Enum DownloadMode
        Prompt = 0
        ImageQuality = 1
        DownloadSpeed = 2
    End Enum

    Public PendingMessage As String = String.Empty
    Public ApplicationLog As New PlayerList
    Public IsPremium As Boolean
    Public IsOffline As Boolean
    Public LastMessage As String
    Public IsRegistered As Boolean
    Public IsMaintenanceMode As Boolean
    Public IsHidden As Boolean

#Region "Capture"
    Public IsConnected As Boolean
    Public LocalPath As String
    Public WindowBounds As Drawing.Rectangle
    Public ConfigStore As ContainerFormatMapper.ContainerFormat
#End Region


    Public SettingsJson As Newtonsoft.Json.Linq.JObject
    Private isClosing As Boolean
    Public AppVersion As String

    ''' <summary>
    ''' Horizontal DPI of the screen, read once at initialization through a Graphics over window
    ''' handle zero and rounded to Integer by CInt.
    ''' </summary>
    Public ScreenDpi As Integer = CInt(Graphics.FromHwnd(IntPtr.Zero).DpiX)
    Public DefaultFormat As String = StringTable.aug(-352579010)

    ''' <summary>
    ''' GetRandomFileName gives a new name on each call, so each run gets its own folder; a table
    ''' string is stripped from that name first, and only the path is built here, not the folder.
    ''' </summary>
    Public ReadOnly TempDirectory As String =
    IO.Path.Combine(IO.Path.GetTempPath, Application.ProductName,
                    IO.Path.GetRandomFileName().Replace(StringTable.aug(-352567290), String.Empty))
    ''' <summary>
    ''' All four temp paths depend on TempDirectory having been initialized above; TempLogPath uses
    ''' the same leaf entry as StoreFolderPath10.
    ''' </summary>
    Public ReadOnly TempBinaryPath As String = IO.Path.Combine(AppConfig.TempDirectory, StringTable.aug(-352579029))
    Public ReadOnly TempDataPath As String = IO.Path.Combine(AppConfig.TempDirectory, StringTable.aug(-352579043))
    Public ReadOnly TempCachePath As String = IO.Path.Combine(AppConfig.TempDirectory, StringTable.aug(-352578952))
    Public ReadOnly TempLogPath As String = IO.Path.Combine(AppConfig.TempDirectory, StringTable.aug(-352578986))
    ''' <summary>
    ''' The ten store paths share one base entry and differ only in their leaf entry.
    ''' </summary>
    Public ReadOnly StoreFolderPath1 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352569771))
    Public ReadOnly StoreFolderPath2 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352569777))
    Public ReadOnly StoreFolderPath3 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352569792))
    Public ReadOnly StoreFolderPath4 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352578889))
    Public ReadOnly StoreFolderPath5 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352578912))
    Public ReadOnly StoreFolderPath6 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352578927))
    Public ReadOnly StoreFolderPath7 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352578938))
    Public ReadOnly StoreFolderPath8 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352578831))
    Public ReadOnly StoreFolderPath9 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352578846))
    Public ReadOnly StoreFolderPath10 As String = IO.Path.Combine(StringTable.aug(-352578997), StringTable.aug(-352578986))

    ''' <summary>
    ''' Aliases that copy the values of StoreFolderPath2 and StoreFolderPath3 at initialization.
    ''' </summary>
    Public ReadOnly MediaPlayerPath As String = StoreFolderPath2
    Public ReadOnly DownloaderPath As String = StoreFolderPath3

    ''' <summary>
    ''' Returns Nothing until some other code assigns ProfilePath, since the field has no
    ''' initializer.
    ''' </summary>
    Public Function GetProfilePath() As String
        Return AppConfig.ProfilePath
    End Function

    Public ProfilePath As String
    Public ServerAddress As String = StringTable.aug(-352578836)
    Public ServerName As String = StringTable.aug(-352580321)
    Public RtmpPort As Integer = 1935
    Public IsTrial As Boolean
    ''' <summary>
    ''' Starts empty; keyed by string, one address per key.
    ''' </summary>
    Public ResolvedAddresses As New Generic.Dictionary(Of String, System.Net.IPAddress)
    ''' <summary>
    ''' Major below 6 selects the smaller font: version 5.1 gives True and FontSize 11, version 10.0
    ''' gives False and 12.
    ''' </summary>
    Public ReadOnly IsLegacyWindows As Boolean = Environment.OSVersion.Version.Major < 6
    Public ReadOnly FontSize As Integer = If(AppConfig.IsLegacyWindows, 11, 12)
    ' The stand-in string table gives no version text here: the comparison runs only when it parses.
    Public ReadOnly IsModernWindows As Boolean = Version.TryParse(StringTable.aug(-352580165), Nothing) AndAlso Environment.OSVersion.Version >= New Version(StringTable.aug(-352580165))
    ''' <summary>
    ''' ToString(2) yields only "major.minor", e.g. "6.1", and the match is an exact text
    ''' comparison, so build numbers play no part.
    ''' </summary>
    Public ReadOnly IsExactWindowsVersion As Boolean = (Environment.OSVersion.Version.ToString(2) = StringTable.aug(-352580191))

    Public StartupState As New StartupStateManager

    Public IsInitialized As Boolean
    Public ReadOnly ApplicationKey As String = StringTable.aug(-352580177)
    ''' <summary>
    ''' Deserialized at module initialization; malformed serialized text makes FromSerializedString
    ''' throw, which fails initialization of the whole module.
    ''' </summary>
    Public ReadOnly ServerTimeZone As TimeZoneInfo = TimeZoneInfo.FromSerializedString(ImageResources.edi)
    Public IsSilent As Boolean
    Public DefaultUserAgent As String = StringTable.aug(-352580199)

    ''' <summary>
    ''' isClosing is private and changes only through SetIsClosing.
    ''' </summary>
    Public Function GetIsClosing() As Boolean
        Return AppConfig.isClosing
    End Function

    Public Sub SetIsClosing(value As Boolean)
        AppConfig.isClosing = value
    End Sub

    Public Function GetDefaultTitle() As String
        Return StringTable.aug(-352580143)
    End Function

End Module
