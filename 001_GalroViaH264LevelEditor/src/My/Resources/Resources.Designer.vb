Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GalroVia.H264LevelEditor.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a File not found: .
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property File_not_found() As String
            Get
                Return Resources.ResourceManager.GetString("File_not_found", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Invalid line: Empty.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Invalid_line_Empty() As String
            Get
                Return Resources.ResourceManager.GetString("Invalid_line_Empty", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a The byte sequence has already been patched to the required value.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bAVCParser_InvertLevelPatch_Level_is_the_same() As String
            Get
                Return Resources.ResourceManager.GetString("bAVCParser_InvertLevelPatch_Level_is_the_same", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a File path not specified.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadByteSequencies_File_path_not_specified_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadByteSequencies_File_path_not_specified_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a _patched.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadByteSequencies__patched_file_suffix_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadByteSequencies__patched_file_suffix_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Byte sequencies search done.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadCISList_Byte_Sequencies_search_done_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadCISList_Byte_Sequencies_search_done_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a At least two CIS show different AVC levels - Please check before proceeding.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadCISList_At_least_two_CIS_show_different_AVC_levels___Please_check_before_proceeding_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadCISList_At_least_two_CIS_show_different_AVC_levels___Please" & _
                        "_check_before_proceeding_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Are you sure that file is a video AVC video file?.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadCISList_Are_you_sure_that_file_is_a_video_AVC_video_file_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadCISList_Are_you_sure_that_file_is_a_video_AVC_video_file_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a File path not specified.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadCISList_File_path_not_specified_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadCISList_File_path_not_specified_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a No byte sequence found.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadCISList_No_byte_sequence_found_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadCISList_No_byte_sequence_found_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Searching for {0} Byte Sequencies inside a {1} bytes file....
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadCISList_Searching_for__0__Byte_Sequencies_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadCISList_Searching_for__0__Byte_Sequencies_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a {0} found at offset {1} -- {2} profile.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadCISList__0__found_at_offset_0_____1__profile() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadCISList__0__found_at_offset_0_____1__profile", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Level {0}: {1} bytes patched successfully.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_LoadCISList__Level_0__bytes_patched_successfully_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_LoadCISList__Level_0__bytes_patched_successfully_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a CIS list file {0} created.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_WriteCISList_CIS_list_file__0__created_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_WriteCISList_CIS_list_file__0__created_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Level is already {0}.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_WritePatchedFile_Level_is_already_0_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_WritePatchedFile_Level_is_already_0_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a No patched file found.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_ResotePatchedFile_No_patched_file_found_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_ResotePatchedFile_No_patched_file_found_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Impossible to restore file {0}. Please check whether the file is readonly.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_ResotePatchedFile_Impossible_to_restore_file__0__Please_check_whether_the_file_is_readonly_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_ResotePatchedFile_Impossible_to_restore_file__0__Please_check_whet" & _
                        "her_the_file_is_readonly_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a The patch has been created; you can delete the _patched file.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_ApplyPatchedFile__patch_created_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_ApplyPatchedFile__patch_created_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a The _patched file has been deleted.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_ApplyPatchedFile__patch_deleted_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_ApplyPatchedFile__patch_deleted_", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_ApplyPatchedFile_Question() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_ApplyPatchedFile_Question", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Invalid count.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Invalid_count() As String
            Get
                Return Resources.ResourceManager.GetString("Invalid_count", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a You should specify a destination level different from Unknown!.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_WritePatchedFile_You_should_specify_a_destination_level_different_from_Unknown_() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_WritePatchedFile_You_should_specify_a_destination_level_different_" & _
                        "from_Unknown_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Unable to create file "{0}"..
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property bCisElementList_WritePatchedFile_Unable_to_create_file__0__() As String
            Get
                Return Resources.ResourceManager.GetString("bCisElementList_WritePatchedFile_Unable_to_create_file__0__", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Util.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Util_LoadFile_Util() As String
            Get
                Return Resources.ResourceManager.GetString("Util_LoadFile_Util", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Message:.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Util__Load_Message_label_text() As String
            Get
                Return Resources.ResourceManager.GetString("Util__Load_Message_label_text", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Text copied to the clipboard.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Util_CopyToClipboardText_text_copied_to_the_clipboard() As String
            Get
                Return Resources.ResourceManager.GetString("Util_CopyToClipboardText_text_copied_to_the_clipboard", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Save to.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Util_SaveToTxtFile_Save_To() As String
            Get
                Return Resources.ResourceManager.GetString("Util_SaveToTxtFile_Save_To", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a Text File (*.txt)|*.txt.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Util_SaveToTxtFile_TXT_File() As String
            Get
                Return Resources.ResourceManager.GetString("Util_SaveToTxtFile_TXT_File", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a log_.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Util_SaveToTxtFile_log_() As String
            Get
                Return Resources.ResourceManager.GetString("Util_SaveToTxtFile_log_", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Cerca una stringa localizzata simile a {0} - Version {1}.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property Util_GetTitle_0__Version__1_3() As String
            Get
                Return Resources.ResourceManager.GetString("Util_GetTitle_0__Version__1_3", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property FormCaption() As String
            Get
                Return Resources.ResourceManager.GetString("FormCaption", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property DialogFilter() As String
            Get
                Return Resources.ResourceManager.GetString("DialogFilter", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property DialogFilterDescription() As String
            Get
                Return Resources.ResourceManager.GetString("DialogFilterDescription", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property GenericMessage() As String
            Get
                Return Resources.ResourceManager.GetString("GenericMessage", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property MSDNSiteUrl() As String
            Get
                Return Resources.ResourceManager.GetString("MSDNSiteUrl", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property FileLoadedMessage() As String
            Get
                Return Resources.ResourceManager.GetString("FileLoadedMessage", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property FileNotFoundMessage() As String
            Get
                Return Resources.ResourceManager.GetString("FileNotFoundMessage", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property SpecifyAFileMessage() As String
            Get
                Return Resources.ResourceManager.GetString("SpecifyAFileMessage", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property FileNotAvailableMessage() As String
            Get
                Return Resources.ResourceManager.GetString("FileNotAvailableMessage", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property LoadLevelErrorMessage() As String
            Get
                Return Resources.ResourceManager.GetString("LoadLevelErrorMessage", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property NaLevelCode() As String
            Get
                Return Resources.ResourceManager.GetString("NaLevelCode", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property LevelFormatSeparator() As String
            Get
                Return Resources.ResourceManager.GetString("LevelFormatSeparator", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property SpecifyNewLevel() As String
            Get
                Return Resources.ResourceManager.GetString("SpecifyNewLevel", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property NewLevelSameAsOriginalMessage() As String
            Get
                Return Resources.ResourceManager.GetString("NewLevelSameAsOriginalMessage", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ModifyFileQuestion() As String
            Get
                Return Resources.ResourceManager.GetString("ModifyFileQuestion", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property StatusInfoMessage() As String
            Get
                Return Resources.ResourceManager.GetString("StatusInfoMessage", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property GalroViaPaypalSite() As String
            Get
                Return Resources.ResourceManager.GetString("GalroViaPaypalSite", resourceCulture)
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property paypal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = Resources.ResourceManager.GetObject("paypal", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
