''' <summary>
''' The tool's log: each line goes to the console (errors to the error stream) and is kept, so that
''' Save can write them all to the log file that SetLogFile names.
''' </summary>
Friend NotInheritable Class Logger
    Implements uFileTracker

    Private ReadOnly m_lines As New Text.StringBuilder
    Private m_logFile As String = String.Empty

    ''' <summary>Names the log file that Save writes.</summary>
    Public Sub SetLogFile(ByVal logFile As String)
        m_logFile = logFile
    End Sub

    Public Sub LogOutput(ByVal msg As String, ByVal ParamArray fmtArgs() As Object) Implements uFileTracker.InfoLog
        Write(Console.Out, msg, fmtArgs)
    End Sub

    Public Sub LogWarning(ByVal msg As String, ByVal ParamArray fmtArgs() As Object) Implements uFileTracker.WarnLog
        Write(Console.Out, msg, fmtArgs)
    End Sub

    Public Sub LogError(ByVal msg As String, ByVal ParamArray fmtArgs() As Object) Implements uFileTracker.ErrorLog
        Write(Console.Error, msg, fmtArgs)
    End Sub

    Public Sub LogException(ByVal ex As Exception) Implements uFileTracker.LogException
        LogError(ex.ToString())
    End Sub

    Private Sub Write(ByVal console As IO.TextWriter, ByVal msg As String, ByVal fmtArgs() As Object)
        Dim line As String = If(fmtArgs.Length = 0, msg, String.Format(msg, fmtArgs))
        console.WriteLine(line)
        m_lines.AppendLine(line)
    End Sub

    ''' <summary>Writes every line so far to the log file, when one is named.</summary>
    Public Sub Save()
        If Not String.IsNullOrEmpty(m_logFile) Then IO.File.WriteAllText(m_logFile, m_lines.ToString())
    End Sub
End Class
