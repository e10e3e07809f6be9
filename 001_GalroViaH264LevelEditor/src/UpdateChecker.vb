Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

''' <summary>
''' Classe gérant la recherche de mises à jour disponibles.
''' </summary>
Partial Public NotInheritable Class UpdateChecker

#Region "Constructeurs"

  ''' <summary>
  ''' Initialise une instance de <see cref="UpdateChecker"/>.
  ''' </summary>
  ''' <param name="URLCheck">Adresse du site ou rechercher si de nouvelles versions sont dispnibles.</param>
  ''' <param name="IdSoft">Id du logiciel.</param>
  ''' <param name="Version">Version du logiciel.</param>
  Public Sub New(URLCheck As String, IdSoft As String, Version As System.Version)
    _URLCheck = URLCheck
    _idSoft = IdSoft
    _version = Version
  End Sub

#End Region

#Region "Enumérations"

  ''' <summary>
  ''' Fréquence de vérification de mise à jour.
  ''' </summary>
  Public Enum CheckFrequencyEnum As Integer
    ''' <summary>
    ''' Vérification désactivée.
    ''' </summary>
    <ComponentModel.Description("Disabled")> _
    DDisabled = 0
    ''' <summary>
    ''' Vérification tous les 7 jours.
    ''' </summary>
    <ComponentModel.Description("Each 7 days")> _
    Days7 = 7
    ''' <summary>
    ''' Vérification tous les 14 jours.
    ''' </summary>
    <ComponentModel.Description("Each 14 days")> _
    Days14 = 14
    ''' <summary>
    ''' Vérification tous les 30 jours.
    ''' </summary>
    <ComponentModel.Description("Each 30 days")> _
    Days30 = 30
    ''' <summary>
    ''' Vérification tous les 60 jours.
    ''' </summary>
    <ComponentModel.Description("Each 60 days")> _
    Days60 = 60
  End Enum

#End Region

#Region "Class"

  ''' <summary>
  ''' Classe gérant l'event arg de fin de vérification.
  ''' </summary>
  Public NotInheritable Class UpdateCheckedEventArgs
    Inherits EventArgs

#Region "Attributes"

    ''' <summary>
    ''' Vérification manuelle ?
    ''' </summary>
    Public ManualCheck As Boolean

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Initialise une instance de la classe <see cref="UpdateCheckedEventArgs"/>.
    ''' </summary>
    ''' <param name="ManualCheck">Vérification manuelle ?</param>
    Public Sub New(ManualCheck As Boolean)
      Me.ManualCheck = ManualCheck
    End Sub

#End Region

  End Class

  ''' <summary>
  ''' Délégué utilisé pour déclencher la fin de vérification sur le bon thread.
  ''' </summary>
  ''' <param name="Forced">Indique si la vérification est forcée.</param>
  Public Delegate Sub CheckCompletedHandler(Forced As Boolean)

#End Region

#Region "Attributes"

  ''' <summary>
  ''' Adresse du site ou rechercher si de nouvelles versions sont dispnibles.
  ''' </summary>
  Private _URLCheck As String
  ''' <summary>
  ''' Id du logiciel.
  ''' </summary>
  Private _idSoft As String
  ''' <summary>
  ''' Version du logiciel.
  ''' </summary>
  Private _version As Version = New Version
  ''' <summary>
  ''' Etat de la dernière vérification.
  ''' </summary>
  Private _validCheck As UpdateStatus = UpdateStatus.DValidVersionFound
  ''' <summary>
  ''' If present, informe of the last occurred error
  ''' </summary>
  Private _lastErrorOccured As String = String.Empty
  ''' <summary>
  ''' Synchronization object.
  ''' </summary>
  Private _invoke As System.ComponentModel.ISynchronizeInvoke

#End Region

#Region "Méthodes"

  ''' <summary>
  ''' Retourne l'état de la dernière vérification.
  ''' </summary>
  ''' <returns>L'état de la dernière vérification.</returns>
  Public Function GetStatus() As UpdateStatus
    ' Before any check this returns DValidVersionFound, the field's initial value.
    Return _validCheck
  End Function
  ''' <summary>
  ''' Retourne la dernière version trouvée.
  ''' </summary>
  ''' <returns>
  ''' La dernière version trouvée.
  ''' </returns>
  Public Function GetLatestVersion() As Version
    Try
      ' Version throws on an empty or malformed setting; any failure returns 0.0.
      Return New Version(My.Settings.LastVersionFound)
    Catch
      Return New Version
    End Try
  End Function
  ''' <summary>
  ''' Configure la dernière version trouvée.
  ''' </summary>
  ''' <param name="Valeur">
  ''' La dernière version trouvée.
  ''' </param>
  Public Sub SetLatestVersion(Valeur As Version)
    My.Settings.LastVersionFound = Valeur.ToString
  End Sub

  ''' <summary>
  ''' Retourne l'adresse où trouver la dernière version.
  ''' </summary>
  ''' <returns>
  ''' L'adresse où trouver la dernière version.
  ''' </returns>
  Public Function GetLatestVersionUrl() As String
    Return My.Settings.LastVersionURL
  End Function
  ''' <summary>
  ''' Configure l'adresse où trouver la dernière version.
  ''' </summary>
  ''' <param name="Valeur">L'adresse où trouver la dernière version.</param>
  Public Sub SetLatestVersionUrl(Valeur As String)
    My.Settings.LastVersionURL = Valeur
  End Sub

  ''' <summary>
  ''' Retourne la fréquence de check.
  ''' </summary>
  ''' <returns>La fréquence de check.</returns>
  Public Function GetCheckFrequency() As UpdateChecker.CheckFrequencyEnum
    Return My.Settings.CheckFrequency
  End Function
  ''' <summary>
  ''' Configure la fréquence de vérification.
  ''' </summary>
  ''' <param name="Valeur">La fréquence de vérification.</param>
  Public Sub SetCheckFrequency(Valeur As UpdateChecker.CheckFrequencyEnum)
    ' Negative values become Disabled; undefined positive values pass through unchanged.
    If Valeur < CheckFrequencyEnum.DDisabled Then Valeur = CheckFrequencyEnum.DDisabled
    If Valeur = CheckFrequencyEnum.DDisabled Then
      ' Disabling clears the stored version, URL and last check date.
      ResetSettings()
    End If
    My.Settings.CheckFrequency = Valeur
  End Sub

  ''' <summary>
  ''' Retourne le 'LastCheck', date de dernière vérification.
  ''' </summary>
  ''' <returns>
  ''' Le 'LastCheck', date de dernière vérification.
  ''' </returns>
  Public Function GetLastCheck() As Date
    Return My.Settings.LastCheck
  End Function
  ''' <summary>
  ''' Configure le 'LastCheck', date de dernière vérification.
  ''' </summary>
  ''' <param name="Valeur">
  ''' Le 'LastCheck', date de dernière vérification.
  ''' </param>
  Public Sub SetLastCheck(Valeur As Date)
    My.Settings.LastCheck = Valeur
  End Sub

  ''' <summary>
  ''' Retourne la valeur indiquant si le programme recherche les mises à jour.
  ''' </summary>
  ''' <returns>
  ''' True si le programme recherche les mises à jour. False autrement.
  ''' </returns>
  Public Function IsCheckEnabled() As Boolean
    Return GetCheckFrequency() <> CheckFrequencyEnum.DDisabled
  End Function
  ''' <summary>
  ''' Retourne le message de la dernière erreur.
  ''' </summary>
  ''' <returns>Le message de la dernière erreur.</returns>
  Public Function GetStatusMessage() As String
    Return _lastErrorOccured
  End Function

  ''' <summary>
  ''' Ajoute un handler de l'event de fin de vérification.
  ''' </summary>
  ''' <param name="Value">Handler à ajouter.</param>
  <MethodImpl(MethodImplOptions.Synchronized)> _
  Public Sub AddUpdateChecked(Value As EventHandler(Of UpdateCheckedEventArgs))
    ' Synchronized locks on the instance, so concurrent add and remove calls do not lose handlers.
    _updateChecked = DirectCast([Delegate].Combine(_updateChecked, Value), EventHandler(Of UpdateCheckedEventArgs))
  End Sub

  ''' <summary>
  ''' Retire un handler de l'event de fin de vérification.
  ''' </summary>
  ''' <param name="Value">Handler à retirer.</param>
  <MethodImpl(MethodImplOptions.Synchronized)> _
  Public Sub RemoveUpdateChecked(Value As EventHandler(Of UpdateCheckedEventArgs))
    _updateChecked = DirectCast([Delegate].Remove(_updateChecked, Value), EventHandler(Of UpdateCheckedEventArgs))
  End Sub

  Private _updateChecked As EventHandler(Of UpdateCheckedEventArgs)

  ''' <summary>
  ''' Lance en arrière-plan la vérification de nouvelles versions.
  ''' </summary>
  ''' <param name="Invoke">Object to use to invoke</param>
  ''' <returns>
  ''' L'état par défaut ; le résultat est transmis par l'event de fin de vérification.
  ''' </returns>
  Public Function CheckAsync(Invoke As System.ComponentModel.ISynchronizeInvoke) As UpdateStatus
    _invoke = Invoke
    Dim thread As Threading.Thread
    Dim dlg As Threading.ThreadStart

    ' The lambda passes False, so the enabled setting and schedule still apply.
    dlg = New Threading.ThreadStart(Sub() PerformCheck(False))
    thread = New Threading.Thread(dlg)
    thread.Priority = Threading.ThreadPriority.Lowest
    thread.Start()
  End Function

  ''' <summary>
  ''' Vérification sans thread la présence de mise à jour.
  ''' </summary>
  ''' <param name="Forced">Forcer la vérification ?</param>
  ''' <returns>
  ''' L'état de la vérification.
  ''' </returns>
  Public Function PerformCheck(Forced As Boolean) As UpdateStatus
    Try
      Dim response As String = String.Empty
      _lastErrorOccured = String.Empty

      If Not Forced Then
        If Not IsCheckEnabled() Then
          ' The event is not raised on this path, so listeners hear nothing while checking is
          ' disabled.
          Return 0
        End If
      End If

      ' AndAlso binds tighter than OrElse, so a forced check always downloads, while a scheduled
      ' one downloads only when overdue and no newer version is already recorded. A recorded newer
      ' release suppresses further downloads until it is installed or reset.
      If Forced OrElse IsCheckOverdue() AndAlso GetLatestVersion() <= _version Then
        _validCheck = UpdateStatus.DChecking
        ' Stored values are cleared before downloading, so a failed or partial download cannot
        ' leave a stale version or URL. LastCheck also falls to Date.MinValue, which keeps the
        ' next scheduled check overdue.
        ResetSettings()
        Dim requestUrl, key As String, client As WebClient
        requestUrl = String.Format(L.hn(281145894), _URLCheck, _idSoft, _version.ToString)
        client = New WebClient
        response = client.DownloadString(requestUrl)

        ' Lines whose key is neither of the two known values are ignored. If a key repeats, the
        ' last match wins.
        For Each m As Match In Regex.Matches(response, L.hn(281145862), RegexOptions.Multiline)
          If m.Success Then
            ' The key is lowercased, so its case in the response does not matter.
            key = m.Groups(L.hn(281145954)).Value.ToLower
            If key = L.hn(281145976) Then
              ' A malformed version string throws and lands in the general Catch, marking the
              ' check invalid.
              SetLatestVersion(New Version(m.Groups(L.hn(281145926)).Value))
            ElseIf key = L.hn(281145946) Then
              SetLatestVersionUrl(m.Groups(L.hn(281145926)).Value)
            End If
          End If
        Next m

        ' Storing the date without time measures the interval from midnight. For example, with
        ' Days7 and a check stored at day D 00:00, the next check becomes overdue on day D+7.
        SetLastCheck(Now.Date)
      End If
      ' A check is valid only if both a version other than this reference string and a non-empty
      ' URL were recorded.
      If GetLatestVersion().ToString <> L.hn(281146026) AndAlso GetLatestVersionUrl().Length > 0 Then
        _validCheck = UpdateStatus.DValidVersionFound
      Else
        _validCheck = UpdateStatus.DInvalidVersionFound
        _lastErrorOccured = L.hn(281146044) & response
        ' New Date(0) equals Date.MinValue, so the next enabled scheduled check is overdue at
        ' once.
        SetLastCheck(New Date(0))
      End If
    Catch ex As Net.WebException
      ' Only network failures leave a message. Other exceptions are traced with an empty message,
      ' so HandleUpdateChecked shows no error box for them.
      _lastErrorOccured = ex.Status.ToString
      _validCheck = UpdateStatus.DInvalidVersionFound
    Catch ex As Exception
      _validCheck = UpdateStatus.DInvalidVersionFound
      Trace.WriteException(ex)
    End Try
    OnUpdateChecked(Forced)
    Return _validCheck
  End Function

  ''' <summary>
  ''' Indique si le délai avant la prochaine vérification est écoulé.
  ''' </summary>
  ''' <returns>
  ''' True si on peut vérifier la version, False autrement.
  ''' </returns>
  Public Function IsCheckOverdue() As Boolean
    Return IsCheckEnabled() AndAlso _
           (Now - GetLastCheck()).TotalDays > CInt(GetCheckFrequency())
  End Function

  ''' <summary>
  ''' Indique si une version plus récente a été trouvée.
  ''' </summary>
  ''' <returns>True si une mise à jour a été trouvée.</returns>
  Public Function IsNewerVersionAvailable() As Boolean
    Return GetLatestVersion() > _version
  End Function

  ''' <summary>
  ''' Reset the latest infos.
  ''' </summary>
  Public Sub ResetSettings()
    SetLatestVersion(New Version)
    SetLatestVersionUrl(String.Empty)
    SetLastCheck(New Date)
  End Sub
  ''' <summary>
  ''' Déclenche l'event de fin de vérification.
  ''' </summary>
  ''' <param name="Forced">Indique de la vérification est une vérification forcée ou non.</param>
  Protected Sub OnUpdateChecked(Forced As Boolean)
    ' ISynchronizeInvoke.Invoke is synchronous: the worker thread waits until the handlers finish
    ' on the owner's thread. The re-entered call then sees InvokeRequired false and raises the
    ' event there.
    If _invoke IsNot Nothing AndAlso _invoke.InvokeRequired Then
      Dim d As New CheckCompletedHandler(AddressOf OnUpdateChecked)
      _invoke.Invoke(d, New Object() {Forced})
    Else
      _updateChecked?.Invoke(Me, New UpdateCheckedEventArgs(Forced))
    End If
  End Sub

  ''' <summary>
  ''' Affiche le résultat de la vérification.
  ''' </summary>
  ''' <param name="sender">Sender.</param>
  ''' <param name="e">EventArgs.</param>
  Public Sub HandleUpdateChecked(sender As Object, e As UpdateCheckedEventArgs)
    ' Errors are shown only for manual checks; scheduled failures stay silent.
    If _lastErrorOccured.Length > 0 AndAlso e.ManualCheck Then
      MsgBox(L.hn(281146013) & _lastErrorOccured & L.hn(281146098), MsgBoxStyle.Critical)
    ElseIf IsNewerVersionAvailable() Then
      Dim msg = String.Format(L.hn(281146114), L.hn(281142195), FAF.GetLatestVersion())
      If MsgBox(msg, MsgBoxStyle.OkCancel Or MsgBoxStyle.Information) = MsgBoxResult.Ok Then
        Dim url As String = FAF.GetLatestVersionUrl()
        Dim target As Uri = Nothing
        ' Only absolute http or https addresses are opened; any other stored URL is silently
        ' ignored.
        If Uri.TryCreate(url, UriKind.Absolute, target) AndAlso (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) Then
          System.Diagnostics.Process.Start(url)
        End If
      End If
    End If
  End Sub

#End Region

End Class
