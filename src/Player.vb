Imports System.Runtime.InteropServices, System.Text.RegularExpressions

Partial Public NotInheritable Class Player

#Region "Variables"

    Private _value As String
    Private _existsFile As Boolean
    Private _type As SourceKind
    Private _icon As Icon = Nothing
    Private _programName As String
    Private _setupName As String

    <DllImport("shell32.dll", EntryPoint:="ExtractAssociatedIcon")>
    Private Shared Function ExtractAssociatedIcon(hInst As IntPtr, iconPath As Text.StringBuilder, ByRef iconIndex As UShort) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="DestroyIcon")>
    Private Shared Function DestroyIcon(hIcon As IntPtr) As Boolean
    End Function
#End Region
#Region "Functions"
    ''' <summary>
    ''' Constructor for the built-in kinds. Any other kind leaves every field unset. A failed icon
    ''' lookup leaves the icon Nothing.
    ''' </summary>
    Sub New(ByVal type As SourceKind)
        _type = type
        Select Case type
            Case SourceKind.DefaultPlayer
                Try
                    _icon = extractFile(Application.ExecutablePath)
                Catch
                End Try
                _programName = TextResources.aug(-352494786)
                _setupName = TextResources.aug(-352494841)

            Case SourceKind.InstalledPlayer
                Dim exePa As String
                Try
                    Using ytbKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(TextResources.aug(-352494755))
                        If ytbKey IsNot Nothing Then
                            Try
                                ' ExplicitCapture keeps only named groups. A value that doesn't
                                ' match yields an empty path, not the fallback below.
                                exePa = Regex.Match(CType(ytbKey.GetValue(Nothing), String), TextResources.aug(-352494657), RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture).Groups(TextResources.aug(-352494720)).Value
                            Catch

                                exePa = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), TextResources.aug(-352494705), TextResources.aug(-352494617))
                            End Try
                        Else
                            exePa = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), TextResources.aug(-352494705), TextResources.aug(-352494617))
                        End If
                    End Using
                Catch ex As Exception
                    ' Used when the registry key, its value or registry access fails.
                    exePa = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), TextResources.aug(-352494705), TextResources.aug(-352494617))
                End Try
                Try
                    _icon = extractFile(exePa)
                Catch
                End Try
                _programName = TextResources.aug(-352494630)
                _setupName = TextResources.aug(-352494651)

        End Select

    End Sub

    ''' <summary>
    ''' Manual player built from a path. The file's existence is checked only once, here.
    ''' </summary>
    Sub New(ByVal val As String)
        _value = val
        _existsFile = IO.File.Exists(_value)
        _type = SourceKind.ManualPlayer
        Try
            _icon = extractFile(_value)
        Catch
        End Try
        Try
            ' Name fallbacks: file description, then the version-info file name, then the path
            ' itself.
            _programName = FileVersionInfo.GetVersionInfo(_value).FileDescription
        Catch
        End Try
        If String.IsNullOrEmpty(_programName) Then
            Try
                _programName = IO.Path.GetFileNameWithoutExtension(FileVersionInfo.GetVersionInfo(_value).FileName)
            Catch
            End Try
            If String.IsNullOrEmpty(_programName) Then
                Try
                    _programName = IO.Path.GetFileNameWithoutExtension(_value)
                Catch
                End Try
            End If
        End If
        _setupName = _value
    End Sub

    ''' <summary>
    ''' Indicates whether the player is available
    ''' </summary>
    ''' <returns>Boolean to indicate if the player is available</returns>
    Protected Friend Function IsAvailable() As Boolean
        ' Built-in kinds are always available; a manual player is available only if its file
        ' existed when it was created.
        Return _type = SourceKind.DefaultPlayer OrElse _type = SourceKind.InstalledPlayer OrElse _existsFile
    End Function

    ''' <summary>
    ''' Indicates the player type
    ''' </summary>
    ''' <returns>The player type</returns>
    Protected Friend Function GetKind() As SourceKind
        Return _type
    End Function

    ''' <summary>
    ''' Get the player icon
    ''' </summary>
    ''' <returns>Icon of the player</returns>
    Protected Friend Function GetIcon() As Icon
        Return _icon
    End Function

    ''' <summary>
    ''' Get the player name
    ''' </summary>
    ''' <returns>Name of the player</returns>
    Protected Friend Function GetDisplayName() As String
        Return _programName
    End Function

    ''' <summary>
    ''' Returns the name of the player
    ''' </summary>
    ''' <param name="f">Shows the friendly name</param>
    ''' <returns>A string as the player name</returns>
    Protected Friend Function GetDescription(ByVal f As Boolean) As String
        Select Case _type
            Case SourceKind.DefaultPlayer
                If f Then
                    Return TextResources.aug(-352494990)
                Else
                    Return TextResources.aug(-352495034)
                End If
            Case SourceKind.InstalledPlayer
                If f Then
                    Return TextResources.aug(-352494959)
                Else
                    Return TextResources.aug(-352494892)
                End If
            Case Else
                If f Then
                    Return TextResources.aug(-352496339) & _programName
                Else
                    Return _programName
                End If
        End Select
    End Function

    ''' <summary>
    ''' Get the player setup name
    ''' </summary>
    ''' <returns>Setup name Or setup path</returns>
    ''' <remarks>When the player is a manual player the setup path is returned</remarks>
    Protected Friend Function GetKeyName() As String
        Return _setupName
    End Function

    ''' <summary>
    ''' Get the player location
    ''' </summary>
    ''' <returns>A fixed location for the built-in players
    ''' or the path for a manual player</returns>
    Protected Friend Function GetLocation() As String
        Select Case _type
            Case SourceKind.DefaultPlayer
                Return TextResources.aug(-352486893)
            Case SourceKind.InstalledPlayer
                Return TextResources.aug(-352486883)
            Case Else
                Return _value
        End Select
    End Function

    ''' <summary>
    ''' Get the player file name without extension
    ''' </summary>
    ''' <returns>File name without extension</returns>
    Protected Friend Function GetBaseName() As String
        ' For built-in kinds _value is Nothing, so this returns Nothing.
        Return IO.Path.GetFileNameWithoutExtension(_value)
    End Function

    ''' <summary>
    ''' Get the player path with its parameters
    ''' </summary>
    ''' <returns>The player path and its parameters</returns>
    Protected Friend Function GetDescriptor() As String
        Dim p, s As String
        s = IO.Path.GetFileName(_value)
        Try
            p = TextResources.aug(-352566937) & _value & TextResources.aug(-352496359) & Functions.cgm(s) & TextResources.aug(-352530500)
        Catch
            ' Used when cgm fails: the path is kept with a different ending.
            p = TextResources.aug(-352566937) & _value & TextResources.aug(-352496378)
        End Try
        Return p
    End Function

    ''' <summary>
    ''' Get the parameters to start the player with
    ''' </summary>
    ''' <param name="w">Indicates whether the trailing parameter is added</param>
    ''' <param name="s">The path of the file to open</param>
    ''' <returns>The player parameters</returns>
    Protected Friend Function BuildArguments(w As Boolean, s As String) As String
        Dim p, t As String
        t = IO.Path.GetFileName(_value)
        ' Requires a player built from a path; otherwise t is Nothing and EndsWith throws. The
        ' file path goes first only for matching names.
        If t.EndsWith(TextResources.aug(-352577448)) AndAlso s IsNot Nothing Then
            p = TextResources.aug(-352496372) & s & TextResources.aug(-352572549)
        End If
        Try
            ' A Nothing value in p concatenates as empty.
            p = p & Functions.cgm(t) & If(w, TextResources.aug(-352530500), Nothing)
        Catch
            ' This replaces p completely, so any file part built above is dropped.
            p = If(w, TextResources.aug(-352551626), Nothing)
        End Try
        Return p
    End Function
    Private Function extractFile(ByVal fnm As String) As Drawing.Icon
        Dim a As UInt16
        Dim b As New Text.StringBuilder(fnm, 260)
        ' A zero handle makes Icon.FromHandle throw; every caller catches this and leaves the icon
        ' Nothing.
        Dim h As IntPtr = ExtractAssociatedIcon(IntPtr.Zero, b, a)
        Try
            Return CType(Drawing.Icon.FromHandle(h).Clone(), Drawing.Icon)
        Finally
            If h <> IntPtr.Zero Then DestroyIcon(h)
        End Try
    End Function
#End Region

End Class
