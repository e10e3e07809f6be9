''' <summary>Receives what AvcLevelFile reports while it opens, scans, changes and restores a file.</summary>
Public Interface uFileTracker
    Sub InfoLog(ByVal format As String, ByVal ParamArray args() As Object)
    Sub WarnLog(ByVal format As String, ByVal ParamArray args() As Object)
    Sub ErrorLog(ByVal format As String, ByVal ParamArray args() As Object)
    Sub LogException(ByVal ex As Exception)
End Interface
