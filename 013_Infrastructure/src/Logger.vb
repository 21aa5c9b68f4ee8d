Namespace Infrastructure

    ''' <summary>
    ''' The application log. Each line is appended, with its time, to FrontEnd.log in the Logs folder
    ''' beside the program (beside this assembly); a failure to write is swallowed so that logging never stops a screen.
    ''' </summary>
    Public Module Logger

        Private ReadOnly mobjLock As New Object

        Public ReadOnly Property LogFilePath() As String
            Get
                Return Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "Logs", "FrontEnd.log")
            End Get
        End Property

        Public Sub WriteLog(ByVal pstrMessage As String)
            Try
                SyncLock mobjLock
                    Directory.CreateDirectory(Path.GetDirectoryName(LogFilePath))
                    File.AppendAllText(LogFilePath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & pstrMessage & Environment.NewLine)
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub

    End Module

End Namespace
