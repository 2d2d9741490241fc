Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Run on every key and before every output: records the lab steps typed so far, fills the bar
    ''' of a device whose steps are all done and, once every device is done, the whole progress,
    ''' saving the completed lab as frmroutsim_Activated does.
    ''' </summary>
    Private Sub condition_progressbarcheckfor_consolelab()
        Dim blnlabsuccess As Boolean
        If gintlabind = 0 Then Exit Sub
        blnlabsuccess = checkfor_labcompletion()
        If gblnlabsuccess Then
            procto_increment_labprogresstext_forlabsuccess1()
            gblnlabsuccess = False
        End If
        If blnlabsuccess And gintlabcomplete = 1 Then
            ProgressBar1.Value = ProgressBar1.Maximum
            procto_increment_labprogresstext_forcompletion()
            save_labcompleted()
            strconsoleres1 = ""
            intlabattemptedcnt = 0
        End If
    End Sub

    ''' <summary>
    ''' Resumes a saved lab attempt: strfname is the .jcf in user_conf that save_labcompleted wrote,
    ''' with its .tbl and the .txt of the commands answered. Only files, tables and module state are
    ''' changed, so the console on screen shows the lab when it is next activated.
    ''' </summary>
    Public Sub lastattempted_configfile(ByVal strfname As String)
        Dim strfilepath, strtblname As String
        strfilepath = App_path() & "\user_conf\" & strfname
        For Each strname As String In New String() {"pmt", "tmp", "tmp1"}
            FileCopy(strfilepath, App_path() & "\jconfig_" & strname & ".jcf")
        Next
        net_des = ""
        ' The saved .tbl ends with the lab's diagram path, so strjfilepath becomes the lab's .tbl.
        strtblname = functoret_filefor_tableentries(strfilepath)
        load_tables1(strtblname)
        fetch_devicenames()
        fetch_deviceused_index()
        user_host = "user@" & user_device
        prompt = ">"
        cli_prompt = user_host & prompt
        mode = "om"
        cmd_banner = ""
        load_usertypedcommands(Strings.Left(strtblname, Len(strtblname) - 3) & "txt")
        prev_strjfilepath = strjfilepath
        gstrprevlabname = lab_name
    End Sub

    ''' <summary>
    ''' Puts the console back on the default configuration, tables and prompt as frmroutsim_Load
    ''' does, for the loaded lab after it was reset; its steps count again from zero.
    ''' </summary>
    Public Sub proctoreset_defvalues()
        Dim intfilenumber As Integer
        ReDim modsim.user_System_devices_map(1, 0)
        procto_copydeftotempandpermanent()
        procto_loaddevnametableswith_defvalue()
        delete_table_entry()
        intfilenumber = FreeFile()
        FileOpen(intfilenumber, App_path() & "\config_stmt.txt", OpenMode.Output)
        FileClose(intfilenumber)
        user_devicenames_find()
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(1, 0)
        fetch_devicedet()
        add_interfaceinfo_ipv6table()
        add_interfaceinfo_dhcptable()
        user_host = "user@" & user_device
        prompt = ">"
        cli_prompt = user_host & prompt
        mode = "om"
        cmd_banner = ""
        gintlabcomplete = 0
        gblnlabsuccess = False
        intlabattemptedcnt = 0
        strtmpuserconsolecommands = ""
        proctoset_defvalues_labprogresstext()
        frm_load_labs = True
        proctoset_txtcontents()
    End Sub

End Class
