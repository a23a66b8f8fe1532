' Holds the program's shared state: a module of public fields that any code in the project can
' read and change, plus a Channel enum, a generic blocking queue and the constructors of a
' TimeValue structure. Most string fields and arrays are filled once, when the module is first
' touched, from StringTable.aug lookups by fixed keys. After that, the fields are plain mutable
' values with no locking. BlockingQueue is the one part here built for cross-thread use: producers
' call Enqueue, and consumers block in Take or WaitForItems until an item arrives or the timeout
' set through SetTimeout runs out.
Imports System.Threading
Imports System.Xml.XPath

''' <summary>
''' Every field here is shared process-wide and has no synchronisation, so code writing a field from
''' a worker thread while the UI thread reads it must coordinate on its own.
''' </summary>
Module AppData

    ''' <summary>
    ''' Starts at -1, which lies outside every zero-based index of the arrays in this module, so it
    ''' must be set before it is used to index any of them.
    ''' </summary>
    Public SelectedChannelIndex As Integer = -1
    Public AccentColor As Color
    ''' <summary>
    ''' A plain Dictionary shared by the whole program; it is not synchronised, so concurrent adds
    ''' from several threads must be serialised by the caller.
    ''' </summary>
    Public LogoCache As New Dictionary(Of Integer, Bitmap)
    ''' <summary>
    ''' Built once from consecutive lookups, so an entry's position is its meaning; inserting or
    ''' removing an entry shifts every later index by one.
    ''' </summary>
    Public ChannelLabels As String() = {
        StringTable.aug(-352552816), StringTable.aug(-352552802), StringTable.aug(-352552823), StringTable.aug(-352552712), StringTable.aug(-352552731), StringTable.aug(-352552748),
        StringTable.aug(-352552739), StringTable.aug(-352552760), StringTable.aug(-352552143), StringTable.aug(-352552130), StringTable.aug(-352552156), StringTable.aug(-352552174),
        StringTable.aug(-352552161), StringTable.aug(-352552184), StringTable.aug(-352552069), StringTable.aug(-352552089), StringTable.aug(-352552112), StringTable.aug(-352552100),
        StringTable.aug(-352552120), StringTable.aug(-352552005), StringTable.aug(-352552031), StringTable.aug(-352552052), StringTable.aug(-352551941), StringTable.aug(-352551957),
        StringTable.aug(-352551972), StringTable.aug(-352551988), StringTable.aug(-352552390), StringTable.aug(-352552405), StringTable.aug(-352552432), StringTable.aug(-352552423),
        StringTable.aug(-352552442), StringTable.aug(-352552433), StringTable.aug(-352552326), StringTable.aug(-352552349), StringTable.aug(-352552362), StringTable.aug(-352552353),
        StringTable.aug(-352552380), StringTable.aug(-352552261), StringTable.aug(-352552288), StringTable.aug(-352552279), StringTable.aug(-352552298), StringTable.aug(-352552289),
        StringTable.aug(-352552316), StringTable.aug(-352552307), StringTable.aug(-352552198), StringTable.aug(-352552221), StringTable.aug(-352552216), StringTable.aug(-352552239),
        StringTable.aug(-352552255), StringTable.aug(-352552242), StringTable.aug(-352553673), StringTable.aug(-352553688), StringTable.aug(-352553713), StringTable.aug(-352553612),
        StringTable.aug(-352553603), StringTable.aug(-352553622), StringTable.aug(-352553645), StringTable.aug(-352553640), StringTable.aug(-352553663), StringTable.aug(-352553650),
        StringTable.aug(-352553545), StringTable.aug(-352553540), StringTable.aug(-352553563), StringTable.aug(-352553582), StringTable.aug(-352553573), StringTable.aug(-352553600),
        StringTable.aug(-352553591), StringTable.aug(-352553482), StringTable.aug(-352553503), StringTable.aug(-352553490), StringTable.aug(-352553513), StringTable.aug(-352553508),
        StringTable.aug(-352553531), StringTable.aug(-352553934), StringTable.aug(-352553925), StringTable.aug(-352553952), StringTable.aug(-352553943), StringTable.aug(-352553962),
        StringTable.aug(-352553953), StringTable.aug(-352553980), StringTable.aug(-352553971), StringTable.aug(-352553862), StringTable.aug(-352553885), StringTable.aug(-352553880),
        StringTable.aug(-352553894), StringTable.aug(-352553912), StringTable.aug(-352553807), StringTable.aug(-352553794), StringTable.aug(-352553817), StringTable.aug(-352553812),
        StringTable.aug(-352553835), StringTable.aug(-352553854), StringTable.aug(-352553845), StringTable.aug(-352553744), StringTable.aug(-352553735), StringTable.aug(-352553754),
        StringTable.aug(-352553745), StringTable.aug(-352553772), StringTable.aug(-352553763), StringTable.aug(-352553780), StringTable.aug(-352553154), StringTable.aug(-352553180),
        StringTable.aug(-352553195), StringTable.aug(-352553210), StringTable.aug(-352553103)}
    ''' <summary>
    ''' Like the other initialisers, this is evaluated when the module is first accessed, so a
    ''' failing lookup surfaces then and not at program start.
    ''' </summary>
    Public DefaultTitle As String = StringTable.aug(-352553119)
    Public FavoriteIds As New List(Of String)
    Public HiddenIds As New List(Of String)
    Public SearchPrefix As String = StringTable.aug(-352553124)
    Public ImageBaseUrl As String = StringTable.aug(-352553410)
    Public EpgUrlTemplate As String = StringTable.aug(-352553298)
    Public ChannelPairs As New List(Of Tuple(Of String, String))
    Public LogoFileName As String = StringTable.aug(-352553257)
    Public CurrentChannelName As String
    Public IsAutoRefresh As Boolean = True
    Public IsActive As Boolean
    ''' <summary>
    ''' Has ten entries, the same length as DayLabels, so an index valid in one is valid in the
    ''' other.
    ''' </summary>
    Public TimeSlotLabels As String() = {
        StringTable.aug(-352551658), StringTable.aug(-352554698), StringTable.aug(-352554716), StringTable.aug(-352554725), StringTable.aug(-352554638),
        StringTable.aug(-352554627), StringTable.aug(-352554641), StringTable.aug(-352554658), StringTable.aug(-352554573), StringTable.aug(-352554561)}
    ''' <summary>
    ''' Slot 0 is Nothing, so the first real label sits at index 1; code that reads index 0 gets
    ''' Nothing and must not call string members on it.
    ''' </summary>
    Public DayLabels As String() = {
        Nothing, StringTable.aug(-352554582), StringTable.aug(-352554607), StringTable.aug(-352554620), StringTable.aug(-352554501),
        StringTable.aug(-352554518), StringTable.aug(-352554540), StringTable.aug(-352554553), StringTable.aug(-352554952), StringTable.aug(-352554972)}
    Public HeaderText As String = StringTable.aug(-352554990)
    Public ServerAddress As String
    Public UserAgent As String
    Public GenreLabels As String() = {
        StringTable.aug(-352554787), StringTable.aug(-352554204), StringTable.aug(-352554228), StringTable.aug(-352554149), StringTable.aug(-352554079), StringTable.aug(-352553994),
        StringTable.aug(-352554019), StringTable.aug(-352554453), StringTable.aug(-352554381), StringTable.aug(-352554426), StringTable.aug(-352554327), StringTable.aug(-352554276),
        StringTable.aug(-352555729), StringTable.aug(-352555652), StringTable.aug(-352555594), StringTable.aug(-352555620), StringTable.aug(-352555542), StringTable.aug(-352555979),
        StringTable.aug(-352556023), StringTable.aug(-352555966), StringTable.aug(-352555888), StringTable.aug(-352555778), StringTable.aug(-352555828), StringTable.aug(-352555236)}
    Public ProgramTitles As String() = {
        StringTable.aug(-352555159), StringTable.aug(-352555172), StringTable.aug(-352555084), StringTable.aug(-352555091), StringTable.aug(-352555136), StringTable.aug(-352555019),
        StringTable.aug(-352555035), StringTable.aug(-352555048), StringTable.aug(-352555058), StringTable.aug(-352555458), StringTable.aug(-352555502), StringTable.aug(-352555491),
        StringTable.aug(-352555408), StringTable.aug(-352555414), StringTable.aug(-352555428), StringTable.aug(-352555342), StringTable.aug(-352555358), StringTable.aug(-352555375),
        StringTable.aug(-352555386), StringTable.aug(-352555273), StringTable.aug(-352555286), StringTable.aug(-352555304), StringTable.aug(-352555313), StringTable.aug(-352556765)}
    Public ExportFileName As String = StringTable.aug(-352556782)
    Public RecordedTitles As New List(Of String)
    Public ScheduledTitles As New List(Of String)
    Public ReminderText As String = StringTable.aug(-352556682)
    ''' <summary>
    ''' Single-element arrays, so only index 0 is valid here; index 1 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public ErrorMessages As String() = {StringTable.aug(-352556712)}
    Public WarningMessages As String() = {StringTable.aug(-352556622)}
    Public StatusText As String = StringTable.aug(-352556575)
    ''' <summary>
    ''' Has seven entries, matching ColumnFormats, whose slot 0 is Nothing; the first header
    ''' therefore has no format paired with it.
    ''' </summary>
    Public ColumnHeaders As String() = {
        StringTable.aug(-352551658), StringTable.aug(-352556577), StringTable.aug(-352557002), StringTable.aug(-352557013),
        StringTable.aug(-352557027), StringTable.aug(-352556935), StringTable.aug(-352556947)}
    Public ColumnFormats As String() = {
        Nothing, StringTable.aug(-352556991), StringTable.aug(-352556980), StringTable.aug(-352556871),
        StringTable.aug(-352556885), StringTable.aug(-352556897), StringTable.aug(-352556920)}
    Public TitleFormat As String = StringTable.aug(-352556812)
    Public DateFormat As String = StringTable.aug(-352556285)
    Public TimeFormat As String = StringTable.aug(-352556157)
    Public LogFilePath As String = StringTable.aug(-352556510)
    Public ConfigFilePath As String = StringTable.aug(-352556400)
    Public CacheFilePath As String = StringTable.aug(-352556290)
    Public LoginUrl As String = StringTable.aug(-352557766)
    Public LogoutUrl As String = StringTable.aug(-352557797)
    Public ReferrerUrl As String
    Public CookieHeader As String
    Public SessionToken As String
    Public RequestBody As String
    Public RetryCount As Integer
    Public ResponsePath As String
    ''' <summary>
    ''' Starts with five key/value pairs, while PendingHeaderPairs below starts empty.
    ''' </summary>
    Public HttpHeaderPairs As New List(Of Tuple(Of String, String)) From {
        New Tuple(Of String, String)(StringTable.aug(-352557748), StringTable.aug(-352557637)),
        New Tuple(Of String, String)(StringTable.aug(-352557658), StringTable.aug(-352557677)),
        New Tuple(Of String, String)(StringTable.aug(-352557668), StringTable.aug(-352557681)),
        New Tuple(Of String, String)(StringTable.aug(-352557570), StringTable.aug(-352557596)),
        New Tuple(Of String, String)(StringTable.aug(-352557610), StringTable.aug(-352557629))}
    Public PendingHeaderPairs As New List(Of Tuple(Of String, String))
    Public CurrentProgramTitle As String = StringTable.aug(-352557620)
    ''' <summary>
    ''' GenreCodes and GenreNames both have six entries; GenreNames starts with Nothing, so the
    ''' first code has no name.
    ''' </summary>
    Public GenreCodes As String() = {
        StringTable.aug(-352558040), StringTable.aug(-352558059), StringTable.aug(-352557961),
        StringTable.aug(-352557986), StringTable.aug(-352557900), StringTable.aug(-352557921)}
    Public GenreNames As String() = {
        Nothing, StringTable.aug(-352557830), StringTable.aug(-352557851),
        StringTable.aug(-352557886), StringTable.aug(-352557874), StringTable.aug(-352557273)}
    Public SelectedDay As String = StringTable.aug(-352557296)
    Public ChannelGroup As String = StringTable.aug(-352557143)
    Public ChannelIdList As New List(Of String)
    Public ProgramIdList As New List(Of String)
    Public EpgSource As String = StringTable.aug(-352557184)
    ''' <summary>
    ''' Nothing until some other code assigns a loaded document; readers must check for Nothing
    ''' first.
    ''' </summary>
    Public ProgramGuide As XPathDocument
    Public ImageExtension As String = StringTable.aug(-352557059)
    Public ChannelUrls As String() = {StringTable.aug(-352557096), StringTable.aug(-352557535)}
    Public ChannelCodes As String() = {StringTable.aug(-352557445), StringTable.aug(-352557469)}
    Public ChannelSlug As String = StringTable.aug(-352557493)
    Public ApiKey As String = StringTable.aug(-352558819)
    ''' <summary>
    ''' Shares some lookup keys with other arrays (the third entry is the same key as
    ''' TimeSlotLabels' ninth, and the last is ChannelUrls' second), so those slots start with equal
    ''' strings.
    ''' </summary>
    Public QualityLabels As String() = {
        StringTable.aug(-352558728), StringTable.aug(-352558744), StringTable.aug(-352554573), StringTable.aug(-352558763), StringTable.aug(-352557535)}
    Public StreamFormats As String() = {
        StringTable.aug(-352558774), StringTable.aug(-352558664), StringTable.aug(-352558677), StringTable.aug(-352558699), StringTable.aug(-352558606)}
    Public StreamHost As String = StringTable.aug(-352558630)
    Public StreamPath As String = StringTable.aug(-352558994)
    Public StreamQuery As String = StringTable.aug(-352558885)
    Public StreamPairs As New List(Of Tuple(Of String, String))
    Public RefreshToken As String = StringTable.aug(-352558287)
    Public CredentialPairs As New List(Of Tuple(Of String, String))
    Public AuthScheme As String = StringTable.aug(-352558295)
    Public SeenIds As New List(Of String)
    Public QueuedIds As New List(Of String)
    ''' <summary>
    ''' Set to Nothing explicitly, so a non-Nothing value means some code has stored an error text
    ''' since startup.
    ''' </summary>
    Public LastError As String = Nothing
    Public FailedIds As New List(Of String)
    Public RetryIds As New List(Of String)
    ''' <summary>
    ''' Starts with the same value as LastUpdateTicks; the two are separate fields and change
    ''' independently.
    ''' </summary>
    Public LastSyncTicks As Long = 1225340300001L
    Public CacheKey As String = StringTable.aug(-352558324)
    Public PendingCacheKey As String = Nothing
    Public ExpiredIds As New List(Of String)
    Public SkippedIds As New List(Of String)
    Public LastUpdateTicks As Long = 1225340300001L
    Public BackupName As String = StringTable.aug(-352558263)
    ''' <summary>
    ''' Declared As Object but initialised with a String, so until reassigned, a DirectCast to any
    ''' non-string type throws InvalidCastException; the same holds for the other Object fields
    ''' below.
    ''' </summary>
    Public ConnectionHandle As Object = StringTable.aug(-352558199)
    Public ReaderHandle As Object = StringTable.aug(-352558084)
    Public WriterHandle As Object = StringTable.aug(-352558494)
    Public TimerHandle As Object = StringTable.aug(-352558511)
    Public WorkerHandle As Object = StringTable.aug(-352558523)
    Public ListenerHandle As Object = StringTable.aug(-352558389)
    Public EventSink As Object = StringTable.aug(-352559799)
    Public ProgressHandler As Object = StringTable.aug(-352559684)
    Public CancelToken As Object = StringTable.aug(-352559728)
    Public ResultSink As Object = StringTable.aug(-352560106)
    Public FallbackProvider As Object = StringTable.aug(-352559980)
    Public CallbackTarget As Object = StringTable.aug(-352559989)
    Public StateBag As Object = StringTable.aug(-352559351)
    Public ContextBag As Object = StringTable.aug(-352559236)
    Public ContentType As String = StringTable.aug(-352559134)
    ''' <summary>
    ''' AcceptHeaders and UserAgentHeaders have three entries each; the second list's slot 0 is
    ''' Nothing, so only indices 1 and 2 pair a real value with the first list.
    ''' </summary>
    Public AcceptHeaders As New List(Of String) From {StringTable.aug(-352551658), StringTable.aug(-352559144), StringTable.aug(-352559160)}
    Public UserAgentHeaders As New List(Of String) From {Nothing, StringTable.aug(-352559559), StringTable.aug(-352559496)}
    ''' <summary>
    ''' CookieName and CookiePath are read from the same key, so they start out equal until one is
    ''' reassigned.
    ''' </summary>
    Public CookieName As String = StringTable.aug(-352559432)
    Public CookieDomain As String = StringTable.aug(-352559421)
    Public CookieNames As New List(Of String)
    Public CookieValues As New List(Of String)
    Public CookiePath As String = StringTable.aug(-352559432)
    Public OriginUrl As String = StringTable.aug(-352560837)
    Public RedirectTargets As String() = {StringTable.aug(-352560876), StringTable.aug(-352560891)}
    Public RefererUrl As String = StringTable.aug(-352560780)
    Public LanguageCode As String = StringTable.aug(-352560672)
    Public RegionCode As String = StringTable.aug(-352560680)
    Public LanguageList As New List(Of String)
    Public RegionList As New List(Of String)
    Public TimeZoneId As String = StringTable.aug(-352561094)
    Public LocaleName As String = StringTable.aug(-352561129)
    Public CountryCode As String = StringTable.aug(-352560917)
    Public LocalizedPairs As New List(Of Tuple(Of String, String))
    Public FallbackPairs As New List(Of Tuple(Of String, String))
    Public ExcludedIds As New List(Of String)
    Public IncludedIds As New List(Of String)
    Public NumericIds As New List(Of Integer)
    Public ProfileId As String = StringTable.aug(-352560956)
    Public ProfileName As String = StringTable.aug(-352560130)
    ''' <summary>
    ''' Six entries, matching PlaybackLabels, whose slot 0 is Nothing, so the first URL has no
    ''' label.
    ''' </summary>
    Public PlaybackUrls As String() = {
        StringTable.aug(-352551658), StringTable.aug(-352560585), StringTable.aug(-352560617),
        StringTable.aug(-352560527), StringTable.aug(-352560529), StringTable.aug(-352560568)}
    Public PlaybackLabels As String() = {
        Nothing, StringTable.aug(-352560456), StringTable.aug(-352560491),
        StringTable.aug(-352560397), StringTable.aug(-352560406), StringTable.aug(-352560419)}
    Public PlaybackFormat As String = StringTable.aug(-352560435)
    Public PlaybackTicks As Long = 1978076508001L
    Public PlaybackHost As String = StringTable.aug(-352561677)
    Public PlaybackToken As String = StringTable.aug(-352561714)
    Public BookmarkIds As New List(Of String)
    Public HistoryIds As New List(Of String)
    Public UnsignedIds As New List(Of UInteger)
    Public DeviceId As String = StringTable.aug(-352562138)
    Public DeviceName As String = StringTable.aug(-352562101)
    Public DeviceModels As String() = {
        StringTable.aug(-352562010), StringTable.aug(-352562039), StringTable.aug(-352561955), StringTable.aug(-352561381),
        StringTable.aug(-352561220), StringTable.aug(-352561268), StringTable.aug(-352561188), StringTable.aug(-352561632),
        StringTable.aug(-352561638), StringTable.aug(-352561656), StringTable.aug(-352561566), StringTable.aug(-352561583),
        StringTable.aug(-352561485), StringTable.aug(-352561500), StringTable.aug(-352561509), StringTable.aug(-352561409)}
    Public DeviceTypes As String() = {
        StringTable.aug(-352561445), StringTable.aug(-352561467), StringTable.aug(-352562885), StringTable.aug(-352562903),
        StringTable.aug(-352562913), StringTable.aug(-352562931), StringTable.aug(-352562817), StringTable.aug(-352552405),
        StringTable.aug(-352552221), StringTable.aug(-352553582), StringTable.aug(-352553862), StringTable.aug(-352562843),
        StringTable.aug(-352562861), StringTable.aug(-352562855), StringTable.aug(-352562873), StringTable.aug(-352562867)}
    Public DeviceVendor As String = StringTable.aug(-352562757)
    Public DeviceOs As String = StringTable.aug(-352563166)
    Public DeviceTags As New List(Of String)
    Public DeviceNotes As New List(Of String)
    Public SessionId As String = StringTable.aug(-352563200)
    Public RequestId As String = StringTable.aug(-352562380)
    Public CorrelationId As String = StringTable.aug(-352562416)
    Public RequestHeaders As String() = {
        StringTable.aug(-352558744), StringTable.aug(-352562423), StringTable.aug(-352557637), StringTable.aug(-352554573),
        StringTable.aug(-352562316), StringTable.aug(-352562321), StringTable.aug(-352554658), StringTable.aug(-352562344),
        StringTable.aug(-352562254), StringTable.aug(-352554627), StringTable.aug(-352562266), StringTable.aug(-352562288)}
    Public ResponseHeaders As String() = {
        StringTable.aug(-352562302), StringTable.aug(-352562291), StringTable.aug(-352562177), StringTable.aug(-352562200),
        StringTable.aug(-352562214), StringTable.aug(-352562638), StringTable.aug(-352562654), StringTable.aug(-352562662),
        StringTable.aug(-352562573), StringTable.aug(-352562582), StringTable.aug(-352562597), StringTable.aug(-352562616)}
    Public ErrorCode As String = StringTable.aug(-352562503)
    Public ErrorDetail As String = StringTable.aug(-352563956)
    Public ErrorTitles As String() = {
        StringTable.aug(-352563868), StringTable.aug(-352563876), StringTable.aug(-352563791), StringTable.aug(-352563795), StringTable.aug(-352563836)}
    Public ErrorHints As String() = {
        StringTable.aug(-352563743), StringTable.aug(-352564164), StringTable.aug(-352564214), StringTable.aug(-352564142), StringTable.aug(-352564034)}
    Public RetryPolicy As String = StringTable.aug(-352564084)
    Public ConnectTimeout As String = StringTable.aug(-352563454)
    Public ReadTimeout As String = StringTable.aug(-352563334)
    Public HostNames As New List(Of String)
    Public PortNames As New List(Of String)
    Public RouteTriples As New List(Of Tuple(Of String, String, String))
    Public RouteTemplate As String = StringTable.aug(-352563377)
    Public RouteName As String = StringTable.aug(-352563248)
    Public RouteHosts As New List(Of String)
    Public RoutePaths As New List(Of String)
    Public ProxyHost As String = StringTable.aug(-352563661)
    Public ProxyUser As String = StringTable.aug(-352563540)
    Public ProxyHeaders As New List(Of String)
    Public ProxyCookies As New List(Of String)
    Public ProxyScheme As String = StringTable.aug(-352563570)
    Public ProxyBypassList As New List(Of String)
    Public ProxyAllowList As New List(Of String)
    ''' <summary>
    ''' Uses the same lookup key as PlaybackToken, so both fields start with the same string.
    ''' </summary>
    Public MirrorHost As String = StringTable.aug(-352561714)
    Public MirrorPaths As New List(Of String)
    Public MirrorTags As New List(Of String)
    Public MirrorIds As New List(Of UInteger)
    Public FooterText As String = StringTable.aug(-352563477)

#Region " #CDChs "
    ''' <summary>
    ''' Members from Custom to Franceinfo take implicit values 0 to 27 in order (TF1 = 1, Franceinfo
    ''' = 27); later members carry explicit, non-contiguous values. Casting an undeclared integer
    ''' such as 28 gives a Channel value with no name, and its ToString returns "28".
    ''' </summary>
    Public Enum Channel
        Custom
        TF1
        France2
        France3
        CanalPlus
        France5
        M6
        Arte
        C8
        W9
        TMC
        NT1
        NRJ12
        LCP
        France4
        BFMTV
        ITele
        CStar
        Gulli
        FranceO
        HD1
        LaChaineLEquipe
        Sixter
        Numero23
        RMCDecouverte
        Cherie25
        LCI
        Franceinfo
        IDF1 = 32
        BFMBusiness = 34
        PublicSenat = 37
        OutreMer1ere = 51
        ''' <summary>
        ''' Members are not in numeric order: TV5Monde = 48 follows Histoire = 68, so iterating by
        ''' declaration order differs from sorting by value.
        ''' </summary>
        Histoire = 68
        TV5Monde = 48
        Equidia = 84
        beINSPORTS = 85
        Rio2016 = 99
        RTBF = 100
        RTS = 101
        ICIToutv = 102
        Noovo = 103
        Euronews = 104
        France24 = 105
    End Enum
#End Region

End Module


''' <summary>
''' Wraps a Queue(Of T) and uses that same queue object as the Monitor lock, so Enqueue's PulseAll
''' wakes threads waiting in Take or WaitForItems.
''' </summary>
Public NotInheritable Class BlockingQueue(Of T)

    ''' <summary>
    ''' Serves as both storage and lock object; code holding the reference from GetItems can lock on
    ''' it to take part in the same synchronisation.
    ''' </summary>
    Private ReadOnly _Q As New Queue(Of T)
    ''' <summary>
    ''' Wait time in milliseconds passed to Monitor.Wait; the initial -1 equals Timeout.Infinite, so
    ''' waits never time out until SetTimeout is called.
    ''' </summary>
    Private queueAttente As Integer = -1


    Sub New()
    End Sub


    ''' <summary>
    ''' Converts seconds to milliseconds, for example 5 becomes 5000. Arguments above 2147483
    ''' overflow Integer and throw OverflowException. A negative argument produces a value
    ''' Monitor.Wait rejects with ArgumentOutOfRangeException, so only zero or positive seconds give
    ''' a usable wait; zero makes every wait return at once.
    ''' </summary>
    Sub SetTimeout(ByVal i As Integer)
        queueAttente = (i * 1000)
    End Sub

    ''' <summary>
    ''' Returns the live inner queue, not a copy; changes made through it skip the lock and send no
    ''' pulse to waiting threads.
    ''' </summary>
    Function GetItems() As Queue(Of T)
        Return _Q
    End Function

    ''' <summary>
    ''' Adds under the lock and then pulses every waiter; each one rechecks the count in its own
    ''' loop, so waking several consumers for one item is harmless.
    ''' </summary>
    Sub Enqueue(t As T)
        SyncLock _Q
            _Q.Enqueue(t)
            If _Q.Count > 0 Then
                Monitor.PulseAll(_Q)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Does not wait. Queue.Peek throws InvalidOperationException when the queue is empty, so
    ''' callers must know an item is present, for example after WaitForItems.
    ''' </summary>
    Function PeekItem() As T

        Dim Value As T
        SyncLock _Q
            Value = _Q.Peek()
        End SyncLock
        Return Value
    End Function


    ''' <summary>
    ''' Blocks until the queue is non-empty or the timeout elapses, but returns the same way in both
    ''' cases; callers must check ItemCount afterwards to know which happened. The While loop
    ''' rechecks because a woken thread can find the item already taken by another consumer.
    ''' </summary>
    Sub WaitForItems()
        SyncLock _Q
            While _Q.Count = 0
                If Not Monitor.Wait(_Q, queueAttente) Then
                    Exit While
                End If
            End While
        End SyncLock
    End Sub

    ''' <summary>
    ''' Waits like WaitForItems, then always dequeues. If the wait times out on an empty queue,
    ''' Dequeue throws InvalidOperationException. For example, after SetTimeout(2) with no producer,
    ''' Take throws after about 2000 ms; with the default -1 it blocks until an item arrives.
    ''' </summary>
    Function Take() As T

        Dim Value As T
        SyncLock _Q
            While _Q.Count = 0
                If Not Monitor.Wait(_Q, queueAttente) Then
                    Exit While
                End If
            End While
            Value = _Q.Dequeue()
        End SyncLock
        Return Value
    End Function

    ''' <summary>
    ''' Joins a snapshot of the items, oldest first, one per line, taken under the lock so the list
    ''' is consistent.
    ''' </summary>
    Public Overrides Function ToString() As String
        SyncLock _Q
            Return Join(_Q.ToArray(), Environment.NewLine)
        End SyncLock
    End Function

    ''' <summary>
    ''' Reads Count without taking the lock, so the number can be stale by the time the caller acts
    ''' on it.
    ''' </summary>
    Public Function ItemCount() As Integer
        Return _Q.Count
    End Function

    ''' <summary>
    ''' Drops items from the front until at most three remain, keeping the newest three. For
    ''' example, five items A to E leave C, D and E. No pulse is sent, since removal never satisfies
    ''' a waiter.
    ''' </summary>
    Public Sub TrimToThree()
        SyncLock _Q
            Do While True
                If _Q.Count <= 3 Then
                    Exit Do
                End If
                _Q.Dequeue()
            Loop
        End SyncLock
    End Sub

End Class

Partial Public Structure TimeValue

    ''' <summary>
    ''' Sole instance field; each constructor zeroes it before passing its argument to pu.
    ''' </summary>
    Private _ticks As Long
    Public Shared ReadOnly MaxValue As New TimeValue(Long.MaxValue)
    ''' <summary>
    ''' Uses -Long.MaxValue rather than Long.MinValue, so this is the exact negation of MaxValue,
    ''' and negating it back cannot overflow.
    ''' </summary>
    Public Shared ReadOnly NegativeMaxValue As New TimeValue(-Long.MaxValue)

    ''' <summary>
    ''' Sets _ticks to 0 before calling pu, so the value pu starts from never depends on an earlier
    ''' state of the structure.
    ''' </summary>
    Public Sub New(ByVal milli As Long)
        _ticks = 0
        pu(milli)
    End Sub

    ''' <summary>
    ''' Uses the same zero-then-pu pattern as the Long overload; only the argument type passed to pu
    ''' differs.
    ''' </summary>
    Sub New(ByVal strength As String)
        _ticks = 0
        pu(strength)
    End Sub

End Structure
