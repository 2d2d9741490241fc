' Carries out the console's delete command for the simulated device: the typed command is checked
' and a yes/no prompt is placed in cmd_status, then the configuration text is rewritten and the
' matching database tables are reset. delete_config reads the working file jconfig_tmp1.jcf and
' the defaults file jconfig_def.jcf in lockstep, writes the merged result to jconfig_tmp.jcf,
' copies it back over jconfig_tmp1.jcf and empties config_stmt.txt. Before that copy it hands the
' same search string and banner to a dispatcher, which picks one table-reset helper by keyword and
' edit level. Every helper works on rows of the device named by the shared system_device, found
' through function_toretdevicenumber, on the shared OleDb connection con, and some branch on
' dev_used_ind.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' checks if a command in the console has a keyword that if present would require further input
    ''' </summary>
    ''' <param name="cmd_typed">The command typed into the command console.</param>
    Private Sub delete_check(ByVal cmd_typed As String)

        Dim cmd_tokens() As String

        ' Splitting on single spaces means any extra word, or even a trailing space, gives an
        ' upper bound above zero; for example "a" has UBound 0 and reaches the prompt, while "a b"
        ' has UBound 1 and is rejected.
        cmd_tokens = Split(cmd_typed, " ")

        If UBound(cmd_tokens) > 0 Then
            cmd_status = "Command not found"
            Exit Sub
        End If

        ' Only the prompt text is stored in cmd_status; the yes/no answer is not read here.
        cmd_status = "Delete everything under this level? [yes/no] (no) "

    End Sub

    ''' <summary>
    ''' modifies the configuration file(s) to eliminate an unwanted configuration and set it to default(nill) value
    ''' </summary>
    ''' <param name="search_string">The line searched in the configuration files and deleted.</param>
    ''' <param name="banner">The banner based on which the deletion takes place.</param>
    Private Sub delete_config(ByVal search_string As String, ByVal banner As String)

        Dim search_tokens() As String
        Dim sysbanner As String
        Dim line1 As String
        Dim line2 As String
        Dim config_match As String = ""
        Dim conf_tokens() As String
        Dim configline As String
        Dim indx As Integer
        Dim match_ind As Integer
        Dim begin_ind As Integer
        Dim end_ind As Integer
        Dim config_handle As Integer
        Dim config_handle1 As Integer
        Dim config_handle2 As Integer

        search_tokens = Split(search_string, " ")

        ' The device block in the configuration file opens with "Begin " plus the device name, so
        ' a device named R1 gives the header "Begin R1".
        sysbanner = modsim.system_device

        sysbanner = "Begin " & sysbanner

        ' Three files stay open together, each under its own FreeFile number: the defaults as
        ' config_handle, the working copy as config_handle1 and the output as config_handle2.
        ' FreeFile is called after each open so the numbers differ.
        config_handle = FreeFile()
        FileOpen(config_handle, App_path() & "\jconfig_def.jcf", OpenMode.Input)

        config_handle1 = FreeFile()
        FileOpen(config_handle1, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)

        config_handle2 = FreeFile()
        FileOpen(config_handle2, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)

        Try
        ' The "[edit]" level resets the whole device block; any other banner resets only the block
        ' whose path equals search_string.
        If banner = "[edit]" Then

            Do While Not EOF(config_handle1)

                ' One line is read from each input per step, so both files must keep the same line
                ' layout: the default line at the same position is what replaces the working line.
                line2 = LineInput(config_handle1)
                line1 = LineInput(config_handle)

                If line2 = sysbanner Then
                    config_modified = True
                    ' begin_ind counts Begin lines entered and end_ind counts End lines passed;
                    ' the block is finished when a later Begin or End arrives with the two equal.
                    begin_ind = begin_ind + 1
                    PrintLine(config_handle2, line2)
                    Do
                        If EOF(config_handle1) = True Or EOF(config_handle) = True Then
                            Exit Do
                        End If
                        line2 = LineInput(config_handle1)
                        line1 = LineInput(config_handle)
                        ' Begin lines are copied from the working file, so block headers survive
                        ' while the lines inside take their default text.
                        If InStr(line2, "Begin") <> 0 Then

                            ' Trace: device header gives 1/0, "Begin interfaces" gives 2/0, its
                            ' End gives 2/1, the device End gives 2/2, so the next device's Begin
                            ' line is written and the inner loop stops.
                            If begin_ind = end_ind Then

                                PrintLine(config_handle2, line2)
                                Exit Do
                            Else
                                PrintLine(config_handle2, line2)
                                begin_ind = begin_ind + 1
                            End If
                        ElseIf InStr(line2, "End") <> 0 Then

                            If begin_ind = end_ind Then
                                ' End lines and plain lines come from the defaults file at the
                                ' same position.
                                PrintLine(config_handle2, line1)
                                Exit Do
                            Else
                                PrintLine(config_handle2, line1)
                                end_ind = end_ind + 1
                            End If
                        ElseIf InStr(line2, "Begin") = 0 And InStr(line2, "End") = 0 Then
                            PrintLine(config_handle2, line1)
                        End If
                    Loop
                Else
                    ' Lines outside the current device's block are copied unchanged.
                    PrintLine(config_handle2, line2)
                End If

            Loop
            ' The table reset runs only after the whole file has been written to the output.
            Call procto_removetablecontent_fordeletestatement1()

        Else

            Do While Not EOF(config_handle1)

                line2 = LineInput(config_handle1)
                line1 = LineInput(config_handle)

                If line2 = sysbanner Then

                    PrintLine(config_handle2, line2)
                    ' The inner loop runs to the end of the working file, so every line after the
                    ' device header passes through it.
                    Do While Not EOF(config_handle1)
                        line2 = LineInput(config_handle1)
                        line1 = LineInput(config_handle)
                        If InStr(line2, "Begin") <> 0 Then
                            ' configline is built as a path: with nothing matched yet, "Begin
                            ' protocols" gives "protocols"; once config_match is "protocols",
                            ' "Begin ospf" gives "protocols ospf".
                            conf_tokens = Split(Trim(line2), " ")
                            If config_match = "" Then
                                configline = conf_tokens(1)
                                For indx = 2 To UBound(conf_tokens)
                                    configline = configline & " " & conf_tokens(indx)
                                Next
                            Else
                                configline = config_match
                                For indx = 1 To UBound(conf_tokens)
                                    configline = configline & " " & conf_tokens(indx)
                                Next
                            End If

                            ' A header counts only when its path is contained in search_string and
                            ' no unmatched block is open; match_ind is the depth of unmatched
                            ' blocks, so nothing nested in them can match.
                            If InStr(search_string, configline) <> 0 And match_ind = 0 Then
                                config_match = configline
                                ' StrComp with CompareMethod.Text ignores case, so only an exact
                                ' path such as "protocols ospf" resets the block; a shorter prefix
                                ' such as "protocols" just records config_match and keeps
                                ' descending.
                                If StrComp(search_string, configline, CompareMethod.Text) = 0 Then
                                    begin_ind = begin_ind + 1
                                    PrintLine(config_handle2, line2)
                                    ' This reset loop uses the same counter rule as the "[edit]"
                                    ' branch, but a Begin line reached with balanced counters is
                                    ' written from the defaults file here.
                                    Do
                                        line2 = LineInput(config_handle1)
                                        line1 = LineInput(config_handle)
                                        If InStr(line2, "Begin") <> 0 Then

                                            If begin_ind = end_ind Then

                                                PrintLine(config_handle2, line1)
                                                Exit Do
                                            Else
                                                PrintLine(config_handle2, line2)
                                                begin_ind = begin_ind + 1
                                            End If
                                        ElseIf InStr(line2, "End") <> 0 Then

                                            If begin_ind = end_ind Then
                                                PrintLine(config_handle2, line1)
                                                Exit Do
                                            Else
                                                PrintLine(config_handle2, line1)
                                                end_ind = end_ind + 1
                                            End If
                                        ElseIf InStr(line2, "Begin") = 0 And InStr(line2, "End") = 0 Then
                                            PrintLine(config_handle2, line1)
                                        End If
                                    Loop
                                Else
                                    ' Prefix match: the header is kept and the search continues
                                    ' inside this block.
                                    PrintLine(config_handle2, line2)
                                End If


                            Else
                                ' An unmatched block raises match_ind; its End line lowers it
                                ' again, e.g. "Begin interfaces" under search "protocols ospf"
                                ' gives 1, then 0 at its End.
                                PrintLine(config_handle2, line2)
                                match_ind = match_ind + 1
                            End If
                        ElseIf InStr(line2, "End") <> 0 Then
                            match_ind = match_ind - 1
                            PrintLine(config_handle2, line2)

                        Else
                            PrintLine(config_handle2, line2)
                        End If
                    Loop
                Else
                    PrintLine(config_handle2, line2)
                End If

            Loop
            ' The table reset receives the same search_string and banner that selected the block.
            Call procto_removetablecontent_fordeletestatement(search_string, banner)

        End If

        Finally
            ' The files are opened before Try, so the Finally closes all three even when reading
            ' or a database call throws.
            FileClose(config_handle1)
            FileClose(config_handle2)
            FileClose(config_handle)
        End Try

        ' The closed handle numbers are reused to copy the merged output back over the working
        ' file, which the next delete will read.
        FileOpen(config_handle1, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        FileOpen(config_handle2, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)

        Do While Not EOF(config_handle1)
            line2 = LineInput(config_handle1)
            PrintLine(config_handle2, line2)
        Loop

        FileClose(config_handle1)
        FileClose(config_handle2)
        ' Opening for Output and closing at once leaves config_stmt.txt empty.
        FileOpen(config_handle1, App_path() & "\config_stmt.txt", OpenMode.Output)
        FileClose(config_handle1)

    End Sub


    ''' <summary>
    ''' Sets the corresponding tables of the command to default values
    ''' </summary>
    ''' <param name="search_string">The line searched in the configuration files and deleted.</param>
    ''' <param name="banner">The banner based on which the deletion takes place.</param>
    Private Sub procto_removetablecontent_fordeletestatement(ByVal search_string As String, ByVal banner As String)

        ' Branches are tested in order and the first match wins; "system", "protocols",
        ' "security", "vlans" and "poe" must equal search_string and come with their own banner,
        ' "policy-options" must equal it under any banner.
        If search_string = "system" And banner = "[edit system]" Then
            Call procto_setdefdeviceconf()

        ElseIf InStr(search_string, "interfaces") > 0 Then

            Call procto_setinterfaceconftodef(search_string, banner)

        ElseIf search_string = "policy-options" Then

            Call procto_setpolicyoptionstodef()

        ElseIf search_string = "protocols" And banner = "[edit protocols]" Then

            ' Value 1 resets the routing-protocol tables and value 2 the spanning-tree tables; any
            ' other value resets nothing.
            If dev_used_ind = 1 Then
                Call procto_setrouterprotocolstodef()
            ElseIf dev_used_ind = 2 Then
                Call procto_setswitchprotocolstodef()
            End If
        ElseIf InStr(search_string, "firewall") > 0 Then

            Call procto_setacltodefvalues()
        ElseIf search_string = "security" And banner = "[edit security]" Then

            Call procto_setnattablestodef()
        ElseIf search_string = "vlans" And banner = "[edit vlans]" Then

            Call procto_setvlantablestodef()
        ElseIf search_string = "poe" And banner = "[edit poe]" Then

            Call procto_setpoetablestodef()
        Else
            ' Deeper paths such as "protocols ospf" fall through to the keyword match.
            Call procto_settableto_defconf(search_string)
        End If

    End Sub

    ''' <summary>
    ''' Sets the corresponding tables of the command to default values
    ''' </summary>
    ''' <param name="search_string">The line searched in the configuration files and deleted.</param>
    Private Sub procto_settableto_defconf(ByVal search_string As String)

        Dim dev_num As Integer
        Dim cmd As OleDbCommand


        ' dev_num is an Integer, so it is concatenated into the SQL text as a number.
        dev_num = function_toretdevicenumber(system_device)

        ' Keywords are tested by substring in this order and only the first match acts; e.g.
        ' "protocols ospf" skips rip and bgp and clears the two OSPF tables.
        If InStr(search_string, "rip") > 0 Then
            cmd = New OleDbCommand("delete * from gropus_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from neighbors_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
        ElseIf InStr(search_string, "bgp") > 0 Then
            cmd = New OleDbCommand("delete * from BGP_details_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
        ElseIf InStr(search_string, "ospf") > 0 Then

            cmd = New OleDbCommand("delete * from OSPF_interfaces_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from OSPF_neighbors_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
        ElseIf InStr(search_string, "mpls") > 0 Or InStr(search_string, "ldp") > 0 Then

            cmd = New OleDbCommand("delete * from MPLS_det_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
        ElseIf InStr(search_string, "destination") > 0 Then

            ' The NAT tables are keyed by ref rather than dev_num.
            cmd = New OleDbCommand("delete * from destnatpool_temp where ref=" & dev_num, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from destnat_temp where ref=" & dev_num, con)
            cmd.ExecuteNonQuery()

        ElseIf InStr(search_string, "source") > 0 Then

            cmd = New OleDbCommand("delete * from sourcenat_temp where ref=" & dev_num, con)
            cmd.ExecuteNonQuery()
        ElseIf InStr(search_string, "static") > 0 Then
            cmd = New OleDbCommand("delete * from staticnat_temp where ref=" & dev_num, con)
            cmd.ExecuteNonQuery()
        ElseIf InStr(search_string, "stp") > 0 And InStr(search_string, "vstp") = 0 Then

            ' STP details are reset in place rather than deleted, leaving the device's row with
            ' zero timers, priority 32768 and STP off.
            cmd = New OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, max_age=0, bridge_priority=32768, root_switch=false, stp_status=false where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from stp_interfacedet_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
        ElseIf InStr(search_string, "vstp") > 0 Then

            cmd = New OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, con)
            cmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Sets the vlan tables to default values.
    ''' </summary>
    Private Sub procto_setvlantablestodef()

        Dim dev_num As Integer
        Dim cmd As OleDbCommand

        dev_num = function_toretdevicenumber(system_device)

        ' VLAN tables are keyed by dev_ref; the VSTP rows, keyed by dev_num, are cleared with
        ' them.
        cmd = New OleDbCommand("delete * from vlan_details_temp where dev_ref=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from vlan_interfacedet_temp where dev_ref=" & dev_num, con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Sets the poe tables to default values.
    ''' </summary>
    Private Sub procto_setpoetablestodef()

        Dim dev_num As Integer
        Dim cmd As OleDbCommand

        dev_num = function_toretdevicenumber(system_device)

        cmd = New OleDbCommand("delete * from poe_details_temp where dev_ref=" & dev_num, con)
        cmd.ExecuteNonQuery()
        ' Interface PoE rows are kept and reset: status true, max_power 0 and priority 'UA'.
        cmd = New OleDbCommand("update poe_intdetails_temp set int_satus=true, max_power=0, priority='UA' where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Set the nat table to default values.
    ''' </summary>
    Private Sub procto_setnattablestodef()

        Dim dev_num As Integer
        Dim cmd As OleDbCommand

        dev_num = function_toretdevicenumber(system_device)

        ' All five NAT tables are cleared, pools included, unlike the single-table source,
        ' destination and static branches.
        cmd = New OleDbCommand("delete * from sourcenatpool_temp where ref=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from sourcenat_temp where ref=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from destnatpool_temp where ref=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from destnat_temp where ref=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from staticnat_temp where ref=" & dev_num, con)
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Set the acl table to default values.
    ''' </summary>
    Private Sub procto_setacltodefvalues()

        Dim dev_num As Integer
        Dim cmd As OleDbCommand

        dev_num = function_toretdevicenumber(system_device)

        ' Both ACL tables are keyed by ref.
        cmd = New OleDbCommand("delete * from ACL_temp where ref=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from ACLfilterinout_temp where ref=" & dev_num, con)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Sets the router protocol tables to default values.
    ''' </summary>
    Private Sub procto_setrouterprotocolstodef()

        Dim dev_num As Integer
        Dim cmd As OleDbCommand

        dev_num = function_toretdevicenumber(system_device)

        ' Clears the RIP, OSPF, BGP and MPLS tables together, plus area_temp, which no single
        ' keyword branch touches.
        cmd = New OleDbCommand("delete * from gropus_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from neighbors_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from area_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from OSPF_interfaces_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from OSPF_neighbors_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from BGP_details_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from MPLS_det_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Sets the switch protocol tables to default values.
    ''' </summary>
    Private Sub procto_setswitchprotocolstodef()

        Dim dev_num As Integer
        Dim cmd As OleDbCommand

        dev_num = function_toretdevicenumber(system_device)

        ' Same STP reset as the "stp" keyword branch, with the VSTP tables cleared as well.
        cmd = New OleDbCommand("delete * from stp_interfacedet_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, max_age=0, bridge_priority=32768, root_switch=false, stp_status=false where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Sets the policy options tables to default values.
    ''' </summary>
    Private Sub procto_setpolicyoptionstodef()

        Dim dev_num As Integer
        Dim cmd As OleDbCommand

        dev_num = function_toretdevicenumber(system_device)

        cmd = New OleDbCommand("delete * from from_matchconditions_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from to_matchconditions_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()
        ' "delete from" without the star is also accepted by Access SQL, so this clears rows just
        ' like the two statements above.
        cmd = New OleDbCommand("delete  from then_actions_temp where dev_num=" & dev_num, con)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Sets the interface details of the device to default values.
    ''' </summary>
    ''' <param name="search_string">The line searched in the configuration files and deleted.</param>
    ''' <param name="banner">The banner based on which the deletion takes place.</param>
    Private Sub procto_setinterfaceconftodef(ByVal search_string As String, ByVal banner As String)

        Dim search_tokens() As String
        Dim dev_num As Integer
        Dim cmd As OleDbCommand

        search_tokens = Split(search_string, " ")

        dev_num = function_toretdevicenumber(system_device)

        ' A second word names one interface, e.g. "interfaces ge-0/0/1" resets only ge-0/0/1; any
        ' words after the second are ignored.
        If UBound(search_tokens) > 0 Then

            If dev_used_ind = 1 Then

                ' OleDb placeholders are bound by position, so the values must be added in the
                ' order the ? marks appear.
                cmd = New OleDbCommand("update interface_details_temp set interface_ip='UA' , interface_mask='UA' where dev_num=" & dev_num & " and interface_name=?", con)
                cmd.Parameters.AddWithValue("?", search_tokens(1))
                cmd.ExecuteNonQuery()
                ' The peer side is also reset: rows whose next_dev is this device and whose
                ' next_interface_name is the same interface get 'UA' peer address and mask.
                cmd = New OleDbCommand("update interface_details_temp set next_interface_ip='UA' , next_interface_mask='UA' where next_dev=? and next_interface_name=?", con)
                cmd.Parameters.AddWithValue("?", modsim.system_device)
                cmd.Parameters.AddWithValue("?", search_tokens(1))
                cmd.ExecuteNonQuery()
            ElseIf dev_used_ind = 2 Then
                ' With dev_used_ind 2 the device's own address and mask become 'NA' instead of
                ' 'UA', while the peer columns still become 'UA'.
                cmd = New OleDbCommand("update interface_details_temp set interface_ip='NA' , interface_mask='NA' where dev_num=" & dev_num & " and interface_name=?", con)
                cmd.Parameters.AddWithValue("?", search_tokens(1))
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("update interface_details_temp set next_interface_ip='UA' , next_interface_mask='UA' where next_dev=? and next_interface_name=?", con)
                cmd.Parameters.AddWithValue("?", modsim.system_device)
                cmd.Parameters.AddWithValue("?", search_tokens(1))
                cmd.ExecuteNonQuery()

            End If

            Exit Sub

        Else

            ' Without an interface name every interface of the device is reset; peer columns in
            ' other rows are left unchanged.
            If dev_used_ind = 1 Then

                cmd = New OleDbCommand("update interface_details_temp set interface_ip='UA' , interface_mask='UA' where dev_num=" & dev_num, con)
                cmd.ExecuteNonQuery()

            ElseIf dev_used_ind = 2 Then
                cmd = New OleDbCommand("update interface_details_temp set interface_ip='NA' , interface_mask='NA' where dev_num=" & dev_num, con)
                cmd.ExecuteNonQuery()

            End If

        End If


    End Sub

    ''' <summary>
    ''' Sets the system(device) configuration to default values.
    ''' </summary>
    Private Sub procto_setdefdeviceconf()

        Dim cmd As OleDbCommand
        Dim datarider As OleDbDataReader
        Dim indx As Integer

        ' Row 0 and row 1 of the map are blanked column by column before the reload.
        For indx = 0 To user_System_devices_map.GetUpperBound(1) - 1

            user_System_devices_map(0, indx) = ""
            user_System_devices_map(1, indx) = ""

        Next

        ' Each row of dev_names fills the next column, so the map needs at least as many columns
        ' as the table has rows.
        cmd = New OleDbCommand("select * from dev_names", con)
        datarider = cmd.ExecuteReader

        indx = 0
        Do While datarider.Read()

            ' Field 1 of each row is written into both map rows, so system and user names start
            ' out equal.
            user_System_devices_map(0, indx) = datarider.Item(1)
            user_System_devices_map(1, indx) = datarider.Item(1)
            indx = indx + 1

        Loop
        datarider.Close()

        ' The first device becomes current; if dev_names is empty both names stay as the blank
        ' values set above.
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(1, 0)


    End Sub


End Class
