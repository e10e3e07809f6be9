' Checks a remote address for a newer release of the product and keeps the latest version,
' download URL and last check date in the shared SettingsStore settings, so results carry over
' between runs. StartBackgroundCheck records a synchronizing object and runs an automatic,
' unforced CheckForUpdates on a low-priority thread. CheckForUpdates parses the response and then
' raises the completion handlers through RaiseCheckCompleted. RaiseCheckCompleted marshals onto
' the synchronizing object's thread when needed, and HandleCheckCompleted can be attached there to
' tell the user and open the download page.
Imports System.Threading
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Partial Public NotInheritable Class UpdateChecker

#Region " Private variables "
  Private productName As String
  Private checkUrl As String
  ''' <summary>
  ''' Stays 0.0 until the constructor replaces it with the running version.
  ''' </summary>
  Private currentVersion As Version = New Version
  Private lastResult As CheckResult = CheckResult.Success
  Private errorMessage As String = String.Empty
  ''' <summary>
  ''' Set by StartBackgroundCheck and read by RaiseCheckCompleted to get back onto the owner's
  ''' thread.
  ''' </summary>
  Private syncObject As ISynchronizeInvoke
  Private checkCompletedHandler As EventHandler(Of UpdateEventArgs)
#End Region

#Region " Enums "
  ''' <summary>
  ''' Each value is the number of days IsCheckOverdue compares against, and 0 turns automatic checks
  ''' off.
  ''' </summary>
  Public Enum CheckFrequencyEnum
    <Description("Disabled")> DDisabled = 0
    <Description("Each 7 days")> Days7 = 7
    <Description("Each 14 days")> Days14 = 14
    <Description("Each 30 days")> Days30 = 30
    <Description("Each 60 days")> Days60 = 60
  End Enum

  ''' <summary>
  ''' Matches RaiseCheckCompleted's signature so that method can re-invoke itself through
  ''' ISynchronizeInvoke.
  ''' </summary>
  Public Delegate Sub RaiseEventDelegate(ByVal InvokedByUser As Boolean)

  Public NotInheritable Class UpdateEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Carries the ForceCheck flag, so it is True only for checks the user asked for.
    ''' </summary>
    Public IsMandatory As Boolean

    Public Sub New(ByVal value As Boolean)
      IsMandatory = value
    End Sub
  End Class
#End Region

#Region " Constructors "
  Public Sub New(ByVal name As String, ByVal url As String, ByVal ActualVersion As Version)
    productName = name
    checkUrl = url
    currentVersion = ActualVersion
  End Sub
#End Region

#Region " Properties "
  Public Function GetLastResult() As CheckResult
    Return lastResult
  End Function

  ''' <summary>
  ''' A missing or malformed stored value yields 0.0, which never counts as newer than the current
  ''' version.
  ''' </summary>
  Public Function GetLatestVersion() As Version
    Try
      Return New Version(SettingsStore.GetSettings().LastVersionFound)
    Catch
      Return New Version
    End Try
  End Function

  Public Sub SetLatestVersion(ByVal value As Version)
    SettingsStore.GetSettings().LastVersionFound = value.ToString()
  End Sub

  Public Function GetDownloadUrl() As String
    Return SettingsStore.GetSettings().LastVersionURL
  End Function

  Public Sub SetDownloadUrl(ByVal value As String)
    SettingsStore.GetSettings().LastVersionURL = value
  End Sub

  Public Function GetCheckFrequency() As CheckFrequencyEnum
    Return SettingsStore.GetSettings().CheckFrequency
  End Function

  ''' <summary>
  ''' Negative values are treated as disabled, and disabling also clears the cached version, URL and
  ''' last check date.
  ''' </summary>
  Public Sub SetCheckFrequency(ByVal value As CheckFrequencyEnum)
    If value < 0 Then
      value = CheckFrequencyEnum.DDisabled
    End If
    If value = CheckFrequencyEnum.DDisabled Then ResetSettings()
    SettingsStore.GetSettings().CheckFrequency = value
  End Sub

  Public Function GetLastCheck() As DateTime
    Return SettingsStore.GetSettings().LastCheck
  End Function

  Public Sub SetLastCheck(ByVal value As DateTime)
    SettingsStore.GetSettings().LastCheck = value
  End Sub

  Public Function IsCheckEnabled() As Boolean
    Return GetCheckFrequency() <> CheckFrequencyEnum.DDisabled
  End Function

  Public Function GetLastError() As String
    Return errorMessage
  End Function
#End Region

#Region " Methods "
#Region " Public Methods "
  ''' <summary>
  ''' Synchronized locks the instance, so concurrent add and remove calls cannot lose each other's
  ''' delegates.
  ''' </summary>
  <MethodImpl(MethodImplOptions.Synchronized)> Public Sub AddCheckCompletedHandler(ByVal handler As EventHandler(Of UpdateEventArgs))
    checkCompletedHandler = CType([Delegate].Combine(checkCompletedHandler, handler), EventHandler(Of UpdateEventArgs))
  End Sub

  <MethodImpl(MethodImplOptions.Synchronized)> Public Sub RemoveCheckCompletedHandler(ByVal handler As EventHandler(Of UpdateEventArgs))
    checkCompletedHandler = CType([Delegate].Remove(checkCompletedHandler, handler), EventHandler(Of UpdateEventArgs))
  End Sub

  ''' <summary>
  ''' The sync object is stored before the thread starts, so the completion event is already
  ''' marshalled when the check finishes.
  ''' </summary>
  Public Function StartBackgroundCheck(ByVal SynchronizationObject As ISynchronizeInvoke) As CheckResult
    syncObject = SynchronizationObject
    Dim t As New Thread(AddressOf RunBackgroundCheck)
    t.Priority = ThreadPriority.Lowest
    t.Start()
  End Function

  Public Function CheckForUpdates(ByVal ForceCheck As Boolean) As CheckResult
    Try
      Dim response As String = String.Empty
      errorMessage = String.Empty
      If ForceCheck = True OrElse IsCheckEnabled() Then
        ' An automatic check hits the network only when it is overdue and no newer version is
        ' cached. For example, with 2.0 cached and 1.5 running, it skips ahead and reports success
        ' from the cache.
        If ForceCheck = True OrElse (IsCheckOverdue() AndAlso GetLatestVersion() <= currentVersion) Then
          lastResult = CheckResult.Checking
          ' Clears the cache first so values from an earlier response cannot outlive a response
          ' that lacks them.
          ResetSettings()
          Dim requestUrl As String = String.Format(StringTable.GetString(908875631), productName, checkUrl, currentVersion.ToString())
          Dim client As New WebClient
          response = client.DownloadString(requestUrl)
          For Each entry As Match In Regex.Matches(response, StringTable.GetString(908875535), RegexOptions.Multiline)
            If entry.Success Then
              ' Lowercasing the named key group makes the key match case-insensitive.
              Dim key As String = entry.Groups(StringTable.GetString(908875555)).Value.ToLower()
              Select Case key
                Case StringTable.GetString(908875581)
                  ' A malformed version text throws here and ends in the general exception
                  ' handler.
                  SetLatestVersion(New Version(entry.Groups(StringTable.GetString(908875727)).Value))
                Case StringTable.GetString(908875739)
                  SetDownloadUrl(entry.Groups(StringTable.GetString(908875727)).Value)
              End Select
            End If
          Next
          ' Only the date is stored, so overdue time is counted from midnight of the check day.
          SetLastCheck(Now.Date)
        End If
        If GetLatestVersion().ToString() <> StringTable.GetString(908875755) AndAlso GetDownloadUrl().Length > 0 Then
          lastResult = CheckResult.Success
        Else
          lastResult = CheckResult.Failed
          errorMessage = StringTable.GetString(908875769) & response
          ' Resetting to DateTime(0) makes the next automatic check overdue at once.
          SetLastCheck(New DateTime(0))
        End If
      Else
        Return CheckResult.Success
      End If
    Catch wex As WebException
      ' Network failures keep the status name for the user and are not logged. Other exceptions
      ' are logged and leave errorMessage empty.
      errorMessage = wex.Status.ToString()
      lastResult = CheckResult.Failed
    Catch ex As Exception
      lastResult = CheckResult.Failed
      ErrorLogger.LogException(ex)
    End Try
    ' Reached after both successful and failed checks, but not by the early return for disabled
    ' checks.
    RaiseCheckCompleted(ForceCheck)
    Return lastResult
  End Function

  Public Function IsCheckOverdue() As Boolean
    ' With Days7 and a last check 8 days ago, 8 > 7 gives True; at exactly 7 days it gives False.
    ' A reset date of DateTime(0) always counts as overdue.
    Return IsCheckEnabled() AndAlso (Now - GetLastCheck()).TotalDays > CInt(GetCheckFrequency())
  End Function

  Public Function IsUpdateAvailable() As Boolean
    Return GetLatestVersion() > currentVersion
  End Function

  Public Sub ResetSettings()
    SetLatestVersion(New Version)
    SetDownloadUrl(String.Empty)
    SetLastCheck(New DateTime(0))
  End Sub

  Protected Sub RaiseCheckCompleted(ByVal InvokedByUser As Boolean)
    ' When called from a worker thread, this calls itself on the owner's thread through Invoke and
    ' waits for it to finish.
    If syncObject IsNot Nothing AndAlso syncObject.InvokeRequired Then
      syncObject.Invoke(New RaiseEventDelegate(AddressOf RaiseCheckCompleted), New Object() {InvokedByUser})
    Else
      ' Copies the handler chain first so a concurrent removal cannot null it between the check
      ' and the call.
      Dim handler As EventHandler(Of UpdateEventArgs) = checkCompletedHandler
      If handler IsNot Nothing Then
        handler.Invoke(Me, New UpdateEventArgs(InvokedByUser))
      End If
    End If
  End Sub

  Public Sub HandleCheckCompleted(ByVal sender As Object, ByVal e As UpdateEventArgs)
    ' Error boxes appear only for user-forced checks, so automatic failures stay silent.
    If errorMessage.Length > 0 AndAlso e.IsMandatory = True Then
      MsgBox(StringTable.GetString(908875672) & errorMessage & StringTable.GetString(908875699), MsgBoxStyle.Critical)
    ElseIf IsUpdateAvailable() Then
      Dim message As String = String.Format(StringTable.GetString(908875267), StringTable.GetString(908871136), UpdateCheckerHost.Checker.GetLatestVersion())
      If MsgBox(message, MsgBoxStyle.OkCancel Or MsgBoxStyle.Information) = MsgBoxResult.Ok Then
        Dim downloadUrl As String = UpdateCheckerHost.Checker.GetDownloadUrl()
        Dim target As Uri = Nothing
        ' Only absolute http or https addresses from the response are handed to Process.Start.
        If Uri.TryCreate(downloadUrl, UriKind.Absolute, target) AndAlso (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) Then
          Process.Start(target.AbsoluteUri)
        End If
      End If
    End If
  End Sub
#End Region

#Region " Private Methods "
  ''' <summary>
  ''' Entry point of the background thread, which always runs an automatic check rather than a
  ''' forced one.
  ''' </summary>
  <DebuggerStepThrough()> Private Sub RunBackgroundCheck()
    CheckForUpdates(False)
  End Sub
#End Region
#End Region
End Class
