Imports System.IO

Public Class frmMain

    Private originalProfile As AVCProfilesEnum = AVCProfilesEnum.Unknown
    Private originalLevel As AVCLevelsEnum = AVCLevelsEnum.Unknown

    ''' <summary>
    ''' A value of -1 means no level byte was located. Replace is enabled only when this is 0 or
    ''' more.
    ''' </summary>
    Private levelOffset As Int64 = -1

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            With My.Application.Info

                ' Imposta il titolo del form
                Text = String.Format(My.Resources.FormCaption, .Title, .Version.ToString(3))

            End With

            ' Imposta il filtro del dialog
            FileSelectorLabel1.SetDialogFilter(String.Format(My.Resources.DialogFilter, My.Resources.DialogFilterDescription))

            ' Legge le ultime impostazioni
            With My.Settings

                FileSelectorLabel1.Filename = .Filename
                ' A saved index outside the list makes the ComboBox throw. The catch below then
                ' ends the application.
                cmbNewLevel.SelectedIndex = .NewLevel

            End With

            lblOriginalProfileLevel.Text = String.Empty

            ' Aggiorna lo stato
            UpdateStatus()

        Catch ex As Exception

            ' Any failure while loading shows the error and then terminates the program.
            ErrorDialog.ShowException(ex)

            End

        End Try


    End Sub

    ''' <summary>
    ''' Cancel keeps the form open and skips saving. Yes opens the help page and then closes. No
    ''' just closes. Both Yes and No save the settings.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Controlla come uscire
        Select Case ShowMessageBox(
            String.Format(My.Resources.GenericMessage, DialogTitle),
            MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Information
        )

            Case Microsoft.VisualBasic.MsgBoxResult.Cancel
                e.Cancel = True
                Exit Sub

            Case Microsoft.VisualBasic.MsgBoxResult.Yes
                Process.Start(String.Format(My.Resources.MSDNSiteUrl, "McsEngl.Multimedia", "H.264", My.Application.Info.Version.ToString(3)))

        End Select

        ' Salva l'ultimo file e le impostazioni
        With My.Settings

            .Filename = FileSelectorLabel1.Filename
            .NewLevel = cmbNewLevel.SelectedIndex
            .Save()

        End With

    End Sub

    Private Sub FileSelectorLabel1_FileSelected(sender As Object, e As EventArgs) Handles FileSelectorLabel1.FilenameChanged

        Try

            logger.AddLine(My.Resources.FileLoadedMessage, FileSelectorLabel1.Filename)

            ' A missing file is only logged here. ReadProfileLevel repeats the check and shows its
            ' own message.
            If Not File.Exists(FileSelectorLabel1.Filename) Then

                logger.AddError(My.Resources.FileNotFoundMessage)

            End If

            ' Legge le informazioni dal nuovo file
            ReadProfileLevel()


        Catch ex As Exception

            ' Segnala l'errore
            ErrorDialog.ShowException(ex)

        End Try


    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        ' Chiude la finestra
        Close()

    End Sub

    Private Sub CleanStatus()

        ' Annulla le modifiche in corso
        originalProfile = AVCProfilesEnum.Unknown
        originalLevel = AVCLevelsEnum.Unknown

        levelOffset = -1

        ' Aggiorna lo stato
        UpdateStatus()

    End Sub

    Private Sub ReadProfileLevel()

        Dim profilesByte As Byte()
        Dim readBuffer As Byte()

        Try

            ' Se il file non è specificato, inutile proseguire
            If FileSelectorLabel1.Filename.Length = 0 Then

                ShowMessageBox(My.Resources.SpecifyAFileMessage, MsgBoxStyle.Critical)
                Exit Sub

            End If

            If Not File.Exists(FileSelectorLabel1.Filename) Then

                ' Il file non è più disponibile
                ShowMessageBox(My.Resources.FileNotAvailableMessage & FileSelectorLabel1.Filename, MsgBoxStyle.Critical)
                Exit Sub

            End If

            ' Imposta i valori originali
            CleanStatus()

            ' Disabilita il cmdReplace e cmbNewLevel
            cmdReplace.Enabled = False
            cmbNewLevel.Enabled = False


            ' Legge i primi byte del file
            Using rf As New FileStream(FileSelectorLabel1.Filename, FileMode.Open, FileAccess.Read, FileShare.Read)

                ' Alloca lo spazio
                Dim readLength As Integer
                ' At most the first 20000 bytes are searched, so CInt cannot overflow. An empty
                ' file gives an empty buffer, no match, and the load error in the log.
                Dim maxReadLength As Integer = CInt(Math.Min(20000L, rf.Length))
                ReDim readBuffer(0 To maxReadLength - 1)

                ' Legge il blocco iniziale
                rf.Seek(0, SeekOrigin.Begin)
                readLength = rf.Read(readBuffer, 0, maxReadLength)

                For k As Integer = 0 To readLength - 1 - 3

                    ' Se il valore non corrisponde a uno dei primi 2 realtivi ai primi livelli inutile continuare
                    If Array.IndexOf(AvcProfileTable._spsNalHeader, readBuffer(k)) >= 0 Then

                        ' Controlla il valore del livello e profilo
                        For Each avcProfile As AVCProfilesEnum In [Enum].GetValues(GetType(AVCProfilesEnum))

                            If avcProfile <> AVCProfilesEnum.Unknown Then

                                ' E' un possibile profilo, controlla la sequenza
                                For Each profilesByte In AvcProfileTable.GetProfileData(avcProfile)

                                ' A profile match is the two bytes right after the candidate byte,
                                ' and the level is the third. The scan returns the first such
                                ' triple in the file, even if a later one is the real header.
                                If readBuffer(k + 1) = profilesByte(0) AndAlso
                                    readBuffer(k + 2) = profilesByte(1) Then

                                    ' E' il profilo, controlla il numero di livello.
                                    originalProfile = avcProfile

                                    ' AVCLevelsEnum must have Byte as its underlying type, because
                                    ' Enum.IsDefined throws when the value's type differs from it.
                                    ' Only a byte that matches a defined level counts as a find.
                                    If [Enum].IsDefined(GetType(AVCLevelsEnum), readBuffer(k + 3)) Then

                                        ' Ha trovato il livello
                                        originalLevel = CType(readBuffer(k + 3), AVCLevelsEnum)
                                        ' The read starts at position 0, so k is also the absolute
                                        ' file position that the replace step later overwrites.
                                        levelOffset = k + 3
                                        ' This leaves only the pair loop. The outer scan stops
                                        ' on the levelOffset check below.
                                        Exit For
                                    Else

                                        ' Non c'è il livello
                                        originalLevel = AVCLevelsEnum.Unknown

                                    End If

                                End If

                                Next

                            End If

                        Next

                    End If

                    ' Se ha trovato il livello ha finito
                    If levelOffset >= 0 Then Exit For

                Next


                rf.Close()

            End Using

            ' Se non ha trovat oil livello è un errore
            If levelOffset >= 0 Then

                ' Visualizza il livello caricato
                UpdateStatus()

            Else

                ' Non ha trovato livelli
                logger.AddError(My.Resources.LoadLevelErrorMessage)

            End If


        Catch ex As Exception

            ' Segnala l'errore
            ErrorDialog.ShowException(ex)

        End Try

    End Sub

    Private Sub UpdateStatus()

        ' Se non ho nessun codice visualizza NA
        If originalProfile = AVCProfilesEnum.Unknown OrElse originalLevel = AVCLevelsEnum.Unknown Then

            lblOriginalProfileLevel.Text = My.Resources.NaLevelCode

        Else

            ' Preme il risultato
            lblOriginalProfileLevel.Text = AvcProfileTable.ProfileName(originalProfile) + My.Resources.LevelFormatSeparator + AvcProfileTable.LevelName(originalLevel)

        End If


        ' Abilita o meno il cmdReplace
        cmdReplace.Enabled = (levelOffset >= 0)
        ' The level list is usable only together with Replace.
        cmbNewLevel.Enabled = cmdReplace.Enabled

    End Sub

    ' Sostituisce tutti i codici target
    Private Sub cmdReplace_Click(sender As Object, e As EventArgs) Handles cmdReplace.Click

        Try

            ' Controlla che il file esista (per sicurezza)
            If FileSelectorLabel1.Filename.Length = 0 Then

                ShowMessageBox(My.Resources.SpecifyAFileMessage, MsgBoxStyle.Critical)
                Exit Sub

            End If

            If Not File.Exists(FileSelectorLabel1.Filename) Then

                ' Il file non è più disponibile
                ShowMessageBox(My.Resources.FileNotAvailableMessage & FileSelectorLabel1.Filename, MsgBoxStyle.Critical)
                Exit Sub

            End If

            ' Controlla che sia selezionato un livello valido
            If cmbNewLevel.SelectedIndex < 0 Then

                ShowMessageBox(My.Resources.SpecifyNewLevel, MsgBoxStyle.Critical)
                cmbNewLevel.Focus()
                Exit Sub

            End If

            ' This rejects a rewrite that would leave the byte as it already is.
            If originalLevel = cmbNewLevel.SelectedValue Then

                ShowMessageBox(My.Resources.NewLevelSameAsOriginalMessage, MsgBoxStyle.Critical)
                cmbNewLevel.Focus()
                Exit Sub

            End If

            ' Segnala che sta modificando il file e chiede conferma prima di modificare i dati
            If ShowMessageBox(
                My.Resources.ModifyFileQuestion,
                MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation) <> Microsoft.VisualBasic.MsgBoxResult.Yes Then

                ' Annullata l'operazione
                Exit Sub

            End If


            ' Apre il file in scrittura e lo modifica
            Using wf As New FileStream(FileSelectorLabel1.Filename, FileMode.Open, FileAccess.Write, FileShare.None)

                ' Sovrascive il byte con il nuovo codice
                wf.Position = levelOffset
                ' Only the single level byte changes. The file length and all other bytes stay as
                ' they were.
                wf.WriteByte(CType(cmbNewLevel.SelectedValue, Byte))

                wf.Close()

                ' Il nuovo valore diventa l'originale
                originalLevel = CType(cmbNewLevel.SelectedValue, AVCLevelsEnum)

            End Using

            ' Aggiorna lo stato
            UpdateStatus()

            ' Visualizza il messaggio dell'avvenuta conversione
            logger.AddLine(My.Resources.StatusInfoMessage + lblOriginalProfileLevel.Text)

        Catch ex As Exception

            ' Segnala l'errore
            ErrorDialog.ShowException(ex)
            ' The error is both shown and logged, so the log keeps a record of failed writes.
            logger.AddError(ex.Message)

        End Try

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        ' Mostra il file di aiuto
        Process.Start(String.Format(My.Resources.MSDNSiteUrl, "McsEngl.Multimedia", "H.264", My.Application.Info.Version.ToString(3)))

    End Sub

    Private Sub cmdDonate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDonate.Click

        Process.Start(My.Resources.GalroViaPaypalSite)

    End Sub

    ''' <summary>The program's title, on the message boxes and in the closing question.</summary>
    Private ReadOnly Property DialogTitle() As String
        Get
            Return My.Application.Info.Title
        End Get
    End Property

    Private Function ShowMessageBox(ByVal message As String) As MsgBoxResult

        ' Mostra una message box
        Return MsgBox(message, MsgBoxStyle.OkOnly, DialogTitle)

    End Function

    Private Function ShowMessageBox(ByVal message As String, ByVal style As MsgBoxStyle) As MsgBoxResult

        ' Mostra una message box
        Return MsgBox(message, style, DialogTitle)

    End Function

End Class
