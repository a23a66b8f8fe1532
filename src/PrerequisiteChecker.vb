' Decides whether the program may proceed, showing dialogs and possibly changing settings along
' the way. CheckPrerequisites returns True at once when AppConfig.IsTrial is set. Otherwise it
' checks a COM component's reported version, probes the registry only to choose the wording of a
' missing-component prompt, then reads a per-user policy key. With the user's consent it copies
' template policies into the internet zone through ZoneManagerWrapper. The version and
' missing-component failures offer OpenDownloadPage before returning False.
Imports Microsoft.Win32.Registry

Module PrerequisiteChecker

    ''' <summary>
    ''' Determines whether the required component is installed and allowed to run.
    ''' </summary>
    Public Function CheckPrerequisites() As Boolean
        Dim isSuiteInstalled As Boolean
        Dim isComponentInstalled As Boolean
        Dim isAllowed As Boolean

        If AppConfig.IsTrial Then Return True

        ' The COM type is looked up only on Windows NT platforms; elsewhere componentType is
        ' Nothing and the code goes straight to the registry probe.
        Dim componentType As Type = If(Environment.OSVersion.Platform = PlatformID.Win32NT, Type.GetTypeFromProgID(StringTable.aug(-352573503)), Nothing)
        If componentType IsNot Nothing Then
            ' Any exception while creating or querying the component, including a Nothing or
            ' unparsable version string, is swallowed and leaves isComponentInstalled False, so
            ' the missing-component prompt follows.
            Try
                Dim componentHandle As Object = Activator.CreateInstance(componentType)
                Dim componentVersion As String = TryCast(componentHandle.GetType().InvokeMember(StringTable.aug(-352573915), System.Reflection.BindingFlags.InvokeMethod, Nothing, componentHandle, New Object() {StringTable.aug(-352573925)}), String)
                Runtime.InteropServices.Marshal.ReleaseComObject(componentHandle)
                Dim expectedVersion As New Version(14, 0)
                Dim installedVersion As New Version(componentVersion.Substring(4).Replace(","c, "."c))
                If installedVersion < expectedVersion Then
                    If DialogResult.Yes = MessageBox.Show(StringTable.aug(-352573942) & installedVersion.ToString() & StringTable.aug(-352573864), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) Then OpenDownloadPage()
                    Return False
                Else
                    isComponentInstalled = True
                End If
            Catch
            End Try
        End If

        If Not isComponentInstalled Then
            ' A missing key makes OpenSubKey return Nothing, GetValue then throws, and the Catch
            ' leaves isSuiteInstalled False, choosing the second message variant.
            Dim registryPath As String = IIf(Environment.Is64BitOperatingSystem, StringTable.aug(-352573750), StringTable.aug(-352575230))
            Try
                Using suiteKey As Microsoft.Win32.RegistryKey = LocalMachine.OpenSubKey(registryPath)
                    isSuiteInstalled = suiteKey.GetValue(StringTable.aug(-352575122)) IsNot Nothing
                End Using
            Catch
            End Try
        End If
        ' Without a confirmed component this always returns False, whether or not the user opens
        ' the download page.
        If Not isComponentInstalled Then
            Dim promptMessage As String = StringTable.aug(-352575144)
            If isSuiteInstalled Then
                promptMessage &= StringTable.aug(-352575379) & Application.ProductName & StringTable.aug(-352575250)
            Else
                promptMessage &= StringTable.aug(-352575287) & Application.ProductName & StringTable.aug(-352574556)
            End If
            If DialogResult.Yes = MessageBox.Show(promptMessage, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) Then OpenDownloadPage()
            Return False
        End If

        Try
            Using policyKey As Microsoft.Win32.RegistryKey = CurrentUser.OpenSubKey(StringTable.aug(-352574499))
                ' Allowed only when the first value equals 0 and the second value is absent or 0;
                ' a missing key throws and leaves isAllowed False.
                isAllowed = policyKey.GetValue(StringTable.aug(-352574965)) = 0 AndAlso (Not policyKey.GetValueNames().Contains(StringTable.aug(-352574858)) OrElse policyKey.GetValue(StringTable.aug(-352574858)) = 0)
            End Using
        Catch
        End Try
        If Not isAllowed Then
            If DialogResult.Yes = MessageBox.Show(StringTable.aug(-352574851) & Application.ProductName & StringTable.aug(-352576441), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) Then
                Using zoneManager As New ZoneManagerWrapper
                    ' Failures from CopyPolicies are ignored, so accepting the prompt reaches the
                    ' True result even if the zone was not changed.
                    Try : zoneManager.CopyPolicies(URLTEMPLATE.URLTEMPLATE_MEDHIGH, ZONEID.URLZONE_INTERNET) : Catch : End Try
                End Using
            Else
                Return False
            End If
        End If

        ' Setting this flag makes every later call return True at the top without repeating the
        ' checks.
        AppConfig.IsTrial = True
        Return True
    End Function

    ''' <summary>
    ''' Opens the download page of the required component.
    ''' </summary>
    Public Sub OpenDownloadPage()
        Captvty.Functions.ejn(StringTable.aug(-352576342))
    End Sub

End Module
