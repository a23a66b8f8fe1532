Imports System.IO
Imports System.Management

''' <summary>
''' Finds how processes are related.
''' </summary>
Public NotInheritable Class ProcessLookup
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The parent of the process with the given id. Throws when either process is gone.
    ''' </summary>
    Public Shared Function bjg(ByVal pid As Integer) As Process
        Return Process.GetProcessById(GetParentId(pid))
    End Function

    Private Shared Function GetParentId(ByVal pid As Integer) As Integer
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Using searcher As New ManagementObjectSearcher("SELECT ParentProcessId FROM Win32_Process WHERE ProcessId = " & pid.ToString(Globalization.CultureInfo.InvariantCulture))
                For Each found As ManagementObject In searcher.Get()
                    Return CInt(CUInt(found("ParentProcessId")))
                Next
            End Using
            Throw New ArgumentException("No process with this id.", NameOf(pid))
        End If
        ' /proc/<pid>/stat reads "pid (name) state ppid ..."; the name may hold spaces and
        ' parentheses, so the fields are counted after the last ")".
        Dim stat As String = File.ReadAllText("/proc/" & pid.ToString(Globalization.CultureInfo.InvariantCulture) & "/stat")
        Dim fields As String() = stat.Substring(stat.LastIndexOf(")"c) + 1).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Return Integer.Parse(fields(1), Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
