' Validates configuration commands typed at the device prompt against the commands1 and commands2
' tables, and writes the VLAN and VSTP settings they describe into temporary OLE DB tables and
' text files. check_commandinfirstlevel matches the first word after the verb in commands1 for the
' current mode and device. When more words follow, it calls check_commandinsecondlevel, which
' matches the next word among the commands2 children of that row and then passes control to the
' third-level or end-command checks. Both levels share form-wide state: cmd_status holds the
' result message, while commands, cmd_smae_hier, blnLeafStmt and cmdindex record what matched at
' each level. routvbles is cleared and refilled before every config_modify or config_rename_check
' call, and the VLAN and VSTP helpers expect system_device and commands to be filled first.
Imports System.Threading
Imports System.Globalization.Calendar
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmroutsim
    Inherits Form

    '----------------------------------------------------------------------------
    '*****To Update_VSTPallinterfacestable******
    '----------------------------------------------------------------------------
    Private Sub update_vstpallinterfacetable()
        ' commands(5) is the interface name, commands(6) is the keyword that picks the column to
        ' change, and commands(7) is the value. Each update matches on dev_name only, so every row
        ' of the current device gets the same int_name and value. A keyword that matches no branch
        ' writes nothing.
        Dim cmd As OleDbCommand
        ' The keyword is compared exactly as written, trailing space included. Inside this branch
        ' only "block" and "log" in commands(7) cause an update.
        If commands(6) = "bpdu-timeout-action " Then
            If commands(7) = "block" Then
                ' OLE DB binds '?' placeholders by position, so the AddWithValue calls must follow
                ' the order of the placeholders in the SQL; the parameter names are not used for
                ' matching.
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where dev_name=?", con)
                cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
                cmd.Parameters.AddWithValue("@block", commands(7))
                cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd.ExecuteNonQuery()
            ElseIf commands(7) = "log" Then
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where dev_name=?", con)
                cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
                cmd.Parameters.AddWithValue("@log", commands(7))
                cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "cost" Then
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@cost", If(commands(7), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "disable" Then
            ' int_status is set to the literal 1 rather than a typed value, so only two
            ' placeholders are bound here.
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "edge" Then
            ' The keyword itself (commands(6)) is stored as the edge value, so the column holds
            ' the word "edge" once this branch has run.
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@edge", commands(6))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "mode" Then
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@mode", If(commands(7), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "no=root-port" Then
            ' As with edge, the keyword text is what gets stored in norootport.
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@norootport", commands(6))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "priority" Then
            cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("@int_name", If(commands(5), ""))
            cmd.Parameters.AddWithValue("@port_priority", If(commands(7), ""))
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.ExecuteNonQuery()
        End If
    End Sub
    '----------------------------------------
    '***To select required vlan details and then insert into vlan_vstp
    '-------------------------------------------
    Private Sub insertvlandet_tovstptable()
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim devnum As Integer
        ' No wildcard is added, so LIKE acts as equality unless system_device itself contains one.
        ' The first matching row's dev_num is used; with no match, reading Item(0) throws.
        command = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        command.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        reader = command.ExecuteReader
        reader.Read()
        devnum = reader.Item(0)
        reader.Close()
        ' commands(3) is the VLAN id looked up within this device's rows of vlan_details_temp.
        command = New OleDbCommand("select vlan_id,vlan_name from vlan_details_temp where dev_ref=? and vlan_id=?", con)
        command.Parameters.AddWithValue("@dev_ref", devnum)
        command.Parameters.AddWithValue("@vlan_id", If(commands(3), ""))
        reader = command.ExecuteReader
        reader.Read()
        ' The open reader's current row supplies vlan_id and vlan_name for both inserts, so it
        ' stays open until the second insert has run. Each table gets one row with the same four
        ' values.
        command = New OleDbCommand("insert into vstp_details_temp(dev_num,dev_name,vlan_id,vlan_name) values(?,?,?,?)", con)
        command.Parameters.AddWithValue("@dev_num", devnum)
        command.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        command.Parameters.AddWithValue("@vlan_id", reader.Item(0))
        command.Parameters.AddWithValue("@vlan_name", reader.Item(1))
        command.ExecuteNonQuery()
        ' This row carries only the device and VLAN columns; its interface columns are the ones
        ' update_vstpallinterfacetable fills by dev_name.
        command = New OleDbCommand("insert into vstp_interfacedet_temp(dev_num,dev_name,vlan_id,vlan_name) values(?,?,?,?)", con)
        command.Parameters.AddWithValue("@dev_num", devnum)
        command.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        command.Parameters.AddWithValue("@vlan_id", reader.Item(0))
        command.Parameters.AddWithValue("@vlan_name", reader.Item(1))
        command.ExecuteNonQuery()
        reader.Close()
    End Sub
    '---------------------------------------------------------------
    '**** To find the Interface IPsmm of a particular Host
    '------------------------------------------------------------------------------------------------
    Private Function find_host_ips(ByVal hostname As String) As String()
        ' Slot 0 always holds an empty string and addresses start at index 1, so a host with no
        ' usable interface returns a one-element array and callers must skip index 0.
        Dim strip() As String
        ReDim Preserve strip(0)
        strip(0) = ""
        Dim intip As Integer = 1
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip" & _
                                " FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num" & _
                                " where dev_names.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(hostname, ""))
        reader = cmd.ExecuteReader
        While (reader.Read())
            ' Rows whose interface_ip is "UA" or "NA" are left out of the result.
            If reader(1) <> "UA" And reader(1) <> "NA" Then
                ' ReDim Preserve grows the array by one for each kept address. For example, three
                ' usable rows give indices 0 to 3, with 1 to 3 holding the addresses.
                ReDim Preserve strip(intip)
                strip(intip) = reader(1)
                intip = intip + 1
            End If
        End While
        reader.Close()
        Return strip
    End Function
    ''' <summary>
    ''' Uses the same layout as find_host_ips (empty slot 0, addresses from 1), but reads ip_fulladd
    ''' from IPV6_Info_pmt joined through its ref column, and filters out only "UA".
    ''' </summary>
    Private Function find_host_ipv6ips(ByVal hostname As String) As String()
        Dim strip() As String
        ReDim Preserve strip(0)
        strip(0) = ""
        Dim intip As Integer = 1
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        cmd = New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd" & _
                                " FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref" & _
                                " where dev_names.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(hostname, ""))
        reader = cmd.ExecuteReader
        While (reader.Read())
            If reader(1) <> "UA" Then
                ReDim Preserve strip(intip)
                strip(intip) = reader(1)
                intip = intip + 1
            End If
        End While
        reader.Close()
        Return strip
    End Function
    '------------------------------------------------------------------------------------------
    '--------------------------------------------------------------
    '**********To update vlan_det table statments
    'The vlan id address is stored in member**********
    '**************************************
    Private Sub updatevlan_dettable()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        ' strsplit starts as a one-element array, so strsplit(0) exists even when the address
        ' branch does not run. In that case it is Nothing when passed to the file writer.
        Dim devnum As Integer, strsplit() As String
        ReDim strsplit(0)
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rdr = cmd.ExecuteReader()
        rdr.Read()
        devnum = rdr.Item(0)
        rdr.Close()
        If commands(6) = "address" Then
            strsplit = Split(commands(7), "/")
            ' commands(3) fills both logical_interface_number and the vlan_id filter, so the unit
            ' number and the VLAN id are the same value.
            cmd = New OleDbCommand("update vlan_details_temp set logical_interface_number = ?, address=? where dev_ref=? and vlan_id=?", con)
            cmd.Parameters.AddWithValue("@logical_interface_number", If(commands(3), ""))
            cmd.Parameters.AddWithValue("@address", If(strsplit(0), ""))
            cmd.Parameters.AddWithValue("@dev_ref", devnum)
            cmd.Parameters.AddWithValue("@vlan_id", If(commands(3), ""))
            cmd.ExecuteNonQuery()
        End If
        ' The file is written whatever commands(6) is, not only after an address update.
        save_vlans_logicalinterfacenumber_tofile(strsplit(0))
    End Sub
    Private Sub save_vlans_logicalinterfacenumber_tofile(ByVal straddr As String)
        ' FreeFile returns a file number not currently in use by the VB file functions.
        Dim fileNumber As Integer = FreeFile()
        Dim intdevnum As Integer
        Dim str_vlan_stmt As String = ""
        intdevnum = function_toretdevicenumber(system_device)
        ' Builds a nested vlan / unit / family inet block, indented five spaces per level. For
        ' example, commands(3) = "10" produces the line "unit 10{".
        str_vlan_stmt = Space(5) & "vlan {" & vbNewLine _
                    & Space(10) & "unit " & commands(3) & "{" & vbNewLine _
                    & Space(15) & "family inet {" & vbNewLine _
                    & Space(20) & "address = " & straddr & vbNewLine _
                    & Space(15) & "}" & vbNewLine _
                    & Space(10) & "}" & vbNewLine _
                    & Space(5) & "}"

        ' OpenMode.Output truncates the file, so config_stmt.txt holds only the most recent
        ' statement.
        FileOpen(fileNumber, App_path() & "\" & "config_stmt.txt", OpenMode.Output)
        PrintLine(fileNumber, str_vlan_stmt)
        FileClose(fileNumber)

    End Sub
    Private Sub procto_readwrite_totextfile()
        'Reads the temporary configuration file and writes its content back to it

        Dim filepathread As String = App_path() & "\" & "jconfig_tmp.jcf"
        Dim content As String = ""
        Dim filepathwrite As String

        'To read from text
        If File.Exists(filepathread) Then
            Dim objReader As System.IO.StreamReader
            objReader = New System.IO.StreamReader(filepathread)
            ' Peek returns -1 at end of file. Each line gets vbNewLine appended, so the rebuilt
            ' content ends with a newline even if the file did not.
            Do While objReader.Peek() <> -1
                content = content & objReader.ReadLine() & vbNewLine
            Loop
            objReader.Close()
        End If

        'To write the content back to the text file
        filepathwrite = App_path() & "\" & "jconfig_buf.jcf"
        ' The content is written back to filepathread, the same file it was read from.
        If File.Exists(filepathread) Then
            Dim objwriter As StreamWriter
            objwriter = New StreamWriter(filepathread)
            objwriter.Write(content)
            objwriter.Close()
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------

    Private Function check_commandinfirstlevel() As Boolean
        Dim dr, dr2 As OleDbDataReader
        Dim cmd, cmd2 As OleDbCommand
        ' cmd_typed_split(0) is the verb and index 1 is the first statement word. Quotes are
        ' doubled to fit the SQL literal, and the trailing % makes this a prefix match, so an
        ' abbreviation matches every command that starts with it.
        Dim cmd_entered As String = Replace(cmd_typed_split(1), "'", "''") + "%"
        Dim command_end As String = "end_cmd"
        ' This exact text is passed to find_rout_vbles later, so it must stay identical to the
        ' query that selected the row.
        Dim commandexecute As String = "SELECT * From commands1 WHERE command like '" & cmd_entered & "' and commandmode = '" & mode & "' and ref=" & dev_used_ind
        Dim intNoOfCmd As Integer
        cmd = New OleDbCommand(commandexecute, con)
        dr = cmd.ExecuteReader()

        ' Rows are counted first: zero means no such statement, two or more means the prefix is
        ' ambiguous, and exactly one continues. Paths that leave without setting the return value
        ' return False.
        intNoOfCmd = 0
        While dr.Read()
            intNoOfCmd = intNoOfCmd + 1
        End While

        dr.Close()
        If intNoOfCmd = 0 Then
            cmd_status = "syntax error, expecting <Statement>." 'Command Isn't in database i.e no valid command is framed
        ElseIf intNoOfCmd >= 2 Then
            cmd_status = "Ambigiuos Command"
        ElseIf intNoOfCmd = 1 Then
            Dim strmode As String
            ' The query is run again because the counting loop used up the first reader.
            cmd = New OleDbCommand("SELECT * From commands1 WHERE command like '" & cmd_entered & "' and commandmode = '" & mode & "' and ref=" & dev_used_ind, con)
            dr = cmd.ExecuteReader()
            dr.Read()
            cmd_status = ""
            ' Item(3) is the fourth column of commands1; its text becomes the level-0 entry in
            ' commands.
            commands(0) = dr.Item(3)
            cmd_smae_hier(0) = dr("nextcmd_same_hierarchy")
            blnLeafStmt(0) = dr("leaf_stmt")
            cmdindex(1) = dr("cmd_index")
            ' routvbles is cleared before find_rout_vbles refills it, so values from an earlier
            ' command cannot carry over into config_modify.
            For i As Integer = 0 To UBound(routvbles)
                routvbles(i) = ""
            Next i
            find_rout_vbles(commandexecute)
            strmode = ""
            ' rename and annotate go through config_rename_check, which can stop the whole check.
            ' The early exit returns False and closes the reader first.
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, strmode, cmd_typed_split(1)) = False Then
                    statementpathcheck = False
                    dr.Close()
                    Exit Function
                End If
            Else
                config_modify(routvbles, strmode, cmd_typed_split(1))
            End If
            ' The branch depends on whether this command has children (nextlevel) and how many
            ' words were typed. UBound > 1 means a second statement word exists; for example, "set
            ' a b" has UBound 2.
            If dr.Item("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                cmdindex(1) = dr.Item(0)
                ' The error is set before descending; check_commandinsecondlevel overwrites
                ' cmd_status when it finds a match.
                cmd_status = "syntax error, expecting <Statement>."
                ' Using edit on a leaf statement does not descend.
                If dr.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                    check_commandinsecondlevel()
                End If
            ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 2 Then
                cmd_status = "Command Not Found"
            ElseIf dr.Item("nextlevel") = False And UBound(cmd_typed_split) = 1 Then
                ' edit cannot move into a leaf statement, so the hierarchy-change error is given.
                If cmd_typed_split(0) = "edit" And dr.Item("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                Else
                    cmd_status = ""
                    For i As Integer = 0 To UBound(routvbles)
                        routvbles(i) = ""
                    Next i
                    find_rout_vbles(commandexecute)
                    strmode = ""
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, strmode, cmd_typed_split(1)) = False Then
                            statementpathcheck = False
                            dr.Close()
                            Exit Function
                        End If
                    Else
                        config_modify(routvbles, strmode, cmd_typed_split(1))
                    End If
                End If
            ElseIf dr.Item("nextlevel") = True And UBound(cmd_typed_split) <= 1 Then
                ' The command needs children but none were typed. It is accepted only if commands2
                ' has an "end_cmd" child under this cmd_index, which marks it as able to stand
                ' alone.
                cmd_status = "Incomplete Command"
                cmd2 = New OleDbCommand("SELECT * From commands2 WHERE commands2.command like '" & command_end _
                 & "' and ref in(SELECT commands1.cmd_index  From commands1 WHERE commands1.cmd_index like '" & cmdindex(1) _
                 & "') ", con)
                dr2 = cmd2.ExecuteReader()
                If dr2.HasRows Then
                    cmd_status = ""
                    For i As Integer = 0 To UBound(routvbles)
                        routvbles(i) = ""
                    Next i
                    find_rout_vbles(commandexecute)
                    strmode = ""
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        ' With no further word, an empty string is passed as the typed value.
                        If config_rename_check(routvbles, strmode, "") = False Then
                            statementpathcheck = False
                            dr2.Close()
                            dr.Close()
                            Exit Function
                        End If
                    Else
                        config_modify(routvbles, strmode, "")

                    End If
                ElseIf cmd_typed_split(0) = "edit" And dr.Item("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                ElseIf dr.Item("nextcmd_same_hierarchy") = False And cmd_typed_split(0) <> "set" Then
                    cmd_status = ""
                End If
                dr2.Close()
            End If
            dr.Close()
            ' The result comes from statementpathcheck, which the lower-level checks and the
            ' rename branches may have set.
            check_commandinfirstlevel = statementpathcheck
        End If
    End Function
    Private Sub check_commandinsecondlevel()
        Dim intnocmds2 As Integer, strsmehier As Boolean
        ' Index 2 is the second statement word; the raw text is kept for the rip/ospf test, and
        ' the escaped prefix pattern is used for the query.
        Dim strcmd2search As String = cmd_typed_split(2)
        Dim strcmd2lookup As String = Replace(cmd_typed_split(2), "'", "''") + "%"
        ' Candidates are limited to commands2 rows whose ref is the level-1 cmd_index saved in
        ' cmdindex(1). The LIKE on cmd_index has no wildcard, so it acts as equality.
        Dim cmd2cmp As String = "SELECT * From commands2 WHERE commands2.command like '" & strcmd2lookup _
                            & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        Dim command2 As OleDbCommand = New OleDbCommand(cmd2cmp, con)
        Dim reader2 As OleDbDataReader = command2.ExecuteReader
        intnocmds2 = 0
        While reader2.Read()
            intnocmds2 = intnocmds2 + 1
        End While
        reader2.Close()
        ' No child matched by prefix, so the word is handed to the angle-bracket check, where it
        ' may be a value rather than a keyword.
        If intnocmds2 = 0 Then
            checkfor_anglebracfor_seclevel()
        ElseIf intnocmds2 >= 2 Then
            ' Several matches for "rip" or "ospf" are resolved by a separate routine instead of
            ' being reported as ambiguous.
            If strcmd2search = "rip" Or strcmd2search = "ospf" Then
                condcheckfor_ambiguscommand_seclevel()
            Else
                cmd_status = "Ambigiuos Command"
            End If
        ElseIf intnocmds2 = 1 Then
            Dim strmode As String, blnnextLvl As Boolean
            Dim strActcommand1, strActcommand2 As String
            Dim commandexecute As String = cmd2cmp
            command2 = New OleDbCommand(commandexecute, con)
            reader2 = command2.ExecuteReader
            reader2.Read()
            cmd_status = ""
            ' Level-1 results go into index 1 of commands, cmd_smae_hier and blnLeafStmt, and the
            ' row's own index goes into cmdindex(2) for the next level's lookup.
            commands(1) = reader2("command")
            cmd_smae_hier(1) = reader2("nextcmd_same_hierarchy")
            blnLeafStmt(1) = reader2("leaf_stmt")
            cmdindex(2) = reader2("cmd_index")
            ' The hierarchy check runs as soon as the row is read, before routvbles is rebuilt.
            ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1)
            For i As Integer = 0 To UBound(routvbles)
                routvbles(i) = ""
            Next i
            find_rout_vbles(cmd2cmp)
            strmode = ""
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, strmode, cmd_typed_split(2)) = False Then
                    statementpathcheck = False
                    reader2.Close()
                    Exit Sub
                End If
            Else
                config_modify(routvbles, strmode, cmd_typed_split(2))
            End If
            ' UBound > 2 means a third word exists, so the leaf flag is passed down and matching
            ' continues at level three.
            If reader2.Item("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                cmdindex(2) = reader2("cmd_index")
                blnnextLvl = reader2.Item("leaf_stmt")
                check_commandinthirdlevel(blnnextLvl)
            ElseIf reader2.Item("nextlevel") = False And UBound(cmd_typed_split) >= 3 Then
                cmd_status = "Command Not Found"
            ElseIf reader2.Item("nextlevel") = False And UBound(cmd_typed_split) = 2 Then
                If cmd_typed_split(0) = "edit" And reader2.Item("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                Else
                    cmd_status = ""
                    ' When the statement ends at level two, the text saved with AddStatement
                    ' depends on the level-0 flags. For example, commands(0) = "vlans" and
                    ' commands(1) = "v10" save "vlans v10" when the level-0 command is not a leaf
                    ' and has a same-hierarchy follow-up. With no follow-up, only "vlans" is
                    ' saved, and a leaf level-0 saves nothing.
                    If cmd_smae_hier(0) = True And blnLeafStmt(0) = False Then
                        strActcommand1 = ""
                        strActcommand2 = commands(0) & " " & commands(1)
                        AddStatement(strActcommand1, strActcommand2)
                    ElseIf cmd_smae_hier(0) = False And blnLeafStmt(0) = False Then
                        strActcommand1 = ""
                        strActcommand2 = commands(0)
                        AddStatement(strActcommand1, strActcommand2)
                    End If
                    For i As Integer = 0 To UBound(routvbles)
                        routvbles(i) = ""
                    Next i
                    ' commandexecute holds the same text as cmd2cmp, so find_rout_vbles sees the
                    ' query that produced this row.
                    find_rout_vbles(commandexecute)
                    strmode = ""
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, strmode, cmd_typed_split(2)) = False Then
                            statementpathcheck = False
                            reader2.Close()
                            Exit Sub
                        End If
                    Else
                        config_modify(routvbles, strmode, cmd_typed_split(2))
                    End If
                End If
            ElseIf reader2.Item("nextlevel") = True And UBound(cmd_typed_split) = 2 Then
                blnnextLvl = reader2.Item("leaf_stmt")
                strsmehier = reader2.Item("nextcmd_same_hierarchy")
                checkfor_endcommandin_thirdlevel(blnnextLvl, strsmehier)
            End If
            reader2.Close()
        End If
    End Sub
End Class
