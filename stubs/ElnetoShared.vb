' Stand-in for the host engine's shared library: the settings title, message boxes and the log.

Namespace ElnetoShared

    Public Class CYSUtil

        ''' <summary>
        ''' The engine's fixed title, under which the modules keep their settings.
        ''' </summary>
        Public Shared Function YSUtil_GetAppTitle() As String
            Return "HostEngine"
        End Function

        ''' <summary>
        ''' The stand-in host is a console program, so the message goes to standard error.
        ''' </summary>
        Public Shared Sub YSUtil_MsgBox(ByVal prompt As String, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As String = "")
            Console.Error.WriteLine(title & ": " & prompt)
        End Sub

        ''' <summary>
        ''' No volume licence is installed here, so there is no user name to give.
        ''' </summary>
        Public Shared Function YSUtil_GetUserNameFromVolumeLicenses() As String
            Return ""
        End Function
    End Class

    Public Class CLog

        Public Sub SaveMessage(ByVal section As String, ByVal functionName As String, ByVal message As String)
            IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetTempPath(), CYSUtil.YSUtil_GetAppTitle() & ".log"),
                               Now.ToString("yyyy-MM-dd HH:mm:ss") & " [" & section & "] " & functionName & ": " & message & Environment.NewLine)
        End Sub
    End Class

End Namespace
