''' <summary>
''' The program's own My: the main window (the default instance that the start shows) and the
''' computer, under the names each part of the program uses.
''' </summary>
Friend Module AppHost

    Public ReadOnly Instance As New MainFormAccess()

    Public ReadOnly Property Computer As Microsoft.VisualBasic.Devices.Computer
        Get
            Return My.Computer
        End Get
    End Property

    Public Function GetMainForm() As Main
        Return My.Forms.Main
    End Function

    Public Function GetMainWindow() As Main
        Return My.Forms.Main
    End Function

    Public Function Current() As MainFormAccess
        Return Instance
    End Function

    Public Function GetForms() As MainFormAccess
        Return Instance
    End Function

    Public NotInheritable Class MainFormAccess

        Public ReadOnly Property MainWindow As Main
            Get
                Return My.Forms.Main
            End Get
        End Property

        Public Function MainForm() As Main
            Return My.Forms.Main
        End Function

        Public Function GetMainForm() As Main
            Return My.Forms.Main
        End Function

    End Class

End Module
