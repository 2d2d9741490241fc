' Runs one typed console command against the simulated device. statementpath_check clears the
' per-command state and copies jconfig_tmp.jcf to jconfig_buf.jcf as a snapshot. It then splits
' the text into tokens and hands them to check_commandinfirstlevel, reading the outcome from
' cmd_status. An empty status sends the tokens to procto_checkthecomandtyped, which logs the
' echoed line and picks the first matching table-update and save routine. Any other status makes
' procto_readwrite_totextfile1 copy the snapshot back, so a rejected command leaves the config
' files as they were. update_pcipv4table is one dispatch target; it stores a host's address, mask
' and gateway in the OleDb tables.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

  
    ''' <summary>
    ''' Returns True only when the first-level check leaves cmd_status empty. Every early exit
    ''' returns the default False.
    ''' </summary>
    Private Function statementpath_check(ByVal cmd_typed As String) As Boolean
        Dim chk As Boolean
        Dim cmd_buf2, cmd_buf2c As String
        Dim devmap_new() As String
        Dim tmpdevmap As String = ""
        Dim cmd_listtmp As String
        Dim fileno As Integer
        Dim fileopp1 As Integer
        Dim fileopp2 As Integer
        fileno = FreeFile()
        Dim tmp_line As String = ""
        ' In "cm" mode, a command of three or more space-separated words is refused. UBound
        ' greater than 1 means at least three tokens.
        If modsim.mode = "cm" Then
            If UBound(Split(cmd_typed, " ")) > 1 Then
                MsgBox("You must have full version to run this Command")
                ' Under Mono the box gives the keyboard back to no control.
                txtconsole.Focus()
                Exit Function
            End If
        End If
        ' Opening config_stmt.txt for Output and closing it at once leaves the file empty.
        FileOpen(fileno, modsim.App_path & "\config_stmt.txt", OpenMode.Output)
        FileClose(fileno)

        ReDim cmds_show(0)
        cmds_show(0) = ""

        ' Copies the working config line by line into jconfig_buf.jcf.
        ' procto_readwrite_totextfile1 reads this copy to undo a rejected command, so the copy
        ' must be made before any dispatch routine changes files.
        fileopp1 = FreeFile()
        FileOpen(fileopp1, modsim.App_path & "\jconfig_tmp.jcf", OpenMode.Input)
        fileopp2 = FreeFile()
        FileOpen(fileopp2, modsim.App_path & "\jconfig_buf.jcf", OpenMode.Output)
        Do Until EOF(fileopp1)
            tmp_line = LineInput(fileopp1)
            PrintLine(fileopp2, tmp_line)
        Loop
        FileClose(fileopp1)
        FileClose(fileopp2)
        cmd_response = ""
        ' Blanks the 26 slots (0 to 25) of each per-token array. Without this, tokens from the
        ' previous command would still match the fixed-index tests in procto_checkthecomandtyped.
        Dim [cint] As Integer
        For [cint] = 0 To 25
            commands([cint]) = ""
        Next
        For [cint] = 0 To 25
            cmdindex([cint]) = 0
        Next
        For [cint] = 0 To 25
            cmd_smae_hier([cint]) = False
        Next
        For [cint] = 0 To 25
            blnLeafStmt([cint]) = False
        Next
        ' Doubles each single quote, the form SQL string literals take.
        cmd_typed = Replace(cmd_typed, "'", "''")
        If modsim.mode = "om" Then
            cmd_typed = "omcmd " & cmd_typed
        End If
        cmd_buf2c = cmd_typed
        cmd_buf2 = cmd_typed
        ' This is a plain substring test, so "poe" anywhere in the text triggers it. For the
        ' listed models the command stops here with a status message and returns False.
        If InStr(cmd_buf2, "poe") > 0 Then
            If modsim.device_cat = "EX2200-24T-4G" Or modsim.device_cat = "EX8200-48T" Or modsim.device_cat = "EX8200-48T-ES" Or modsim.device_cat = "EX8200-48F" Or modsim.device_cat = "EX8200-48F-ES" Or modsim.device_cat = "EX8200-48PL" Or modsim.device_cat = "EX8200-48TL" Then
                cmd_status = "POE command is not supported for this device"
                Exit Function
            End If
        End If
        ' Only the first bracket pair is handled: its inner spaces become "SPACE" so it stays one
        ' token. For example, "set description [my link]" splits into "set description " and "my
        ' link]", then into "my link" and "", and after RTrim gives "set description mySPACElink",
        ' which is three tokens. With no closing bracket, the brackets are simply removed.
        If InStr(cmd_buf2c, "[") <> 0 Then
            Dim buf_str1() As String
            buf_str1 = Split(cmd_typed, "[")
            If InStr(cmd_buf2c, "]") <> 0 Then
                Dim buf_str2() As String
                buf_str2 = Split(buf_str1(1), "]")
                Dim devname_txt1 As String
                devname_txt1 = Replace(buf_str2(0), " ", "SPACE")
                cmd_buf2c = buf_str1(0) & devname_txt1 & " " & buf_str2(1)
                cmd_buf2c = RTrim(cmd_buf2c)
            Else
                cmd_buf2c = Replace(cmd_buf2c, "[", "")
                cmd_buf2c = Replace(cmd_buf2c, "]", "")
            End If
            devmap_new = Split(cmd_buf2c, " ")
            cmd_typed_split = Split(cmd_buf2c, " ")
        Else
            devmap_new = Split(cmd_typed, " ")
            cmd_typed_split = Split(cmd_typed, " ")
        End If
        ' check_commandinfirstlevel reports through cmd_status, not only through its return value.
        ' An empty status means accepted.
        statementpathcheck = check_commandinfirstlevel()
        If cmd_status = "" Then
            chk = True
            statementpathcheck = True
            ' Passes the last token on, which procto_store_usertypedcommand uses to keep an EUI-64
            ' suffix.
            tmpdevmap = devmap_new(UBound(devmap_new))
            procto_checkthecomandtyped(tmpdevmap)
        ElseIf cmd_status = "Incomplete Command" Then
            procto_readwrite_totextfile1()
        Else
            procto_readwrite_totextfile1()
        End If

        ' Rebuilds the show command from commands(0) up to commands(9), stopping at the first
        ' empty slot.
        If commands(0) = "show" And cmd_status = "" Then
            cmd_listtmp = commands(0)
            For i = 1 To 9
                If commands(i) = "" Then
                    Exit For
                End If
                cmd_listtmp = cmd_listtmp & " " & commands(i)
            Next
            show_cmd(cmd_listtmp)
        End If

        ' configured is raised elsewhere. The current config is regenerated once per accepted
        ' command, and the flag is cleared so the next command does not repeat the work.
        If chk = True And configured = True Then
            create_current_config()
            configured = False
        End If

        Return chk

    End Function
    
    ''' <summary>
    ''' Reads jconfig_buf.jcf into one string, adding CRLF after each line. It then overwrites
    ''' jconfig_tmp.jcf and jconfig_tmp1.jcf, but only the ones that already exist. If the buffer
    ''' file is missing, the string stays empty and the existing targets are truncated.
    ''' </summary>
    Private Sub procto_readwrite_totextfile1()
        Dim fs_filename As String = modsim.App_path & "\jconfig_buf.jcf"
        Dim writeline2 As String = ""
        Dim fs_filename1 As String
        Dim fs_filename2 As String

        If File.Exists(fs_filename) Then
            Dim objReader1 As New System.IO.StreamReader(fs_filename)
            Do While objReader1.Peek <> -1
                writeline2 = writeline2 & objReader1.ReadLine() & vbCrLf
            Loop
            objReader1.Close()

        End If

        fs_filename1 = modsim.App_path & "\jconfig_tmp.jcf"
        If File.Exists(fs_filename1) Then
            Dim re2 As New System.IO.StreamWriter(fs_filename1)
            re2.Write(writeline2)
            re2.Close()
        End If

        fs_filename2 = modsim.App_path & "\jconfig_tmp1.jcf"
        If File.Exists(fs_filename2) Then
            Dim re3 As New System.IO.StreamWriter(fs_filename2)
            re3.Write(writeline2)
            re3.Close()
        End If

    End Sub

    ''' <summary>
    ''' Joins tokens up to the first empty slot and records them in the console log. It then walks a
    ''' first-match ElseIf chain over fixed token positions, so the order of branches decides which
    ''' handler wins; for example, any command whose second token is "host-name" goes to the
    ''' host-name handler whatever follows.
    ''' </summary>
    Private Sub procto_checkthecomandtyped(ByVal tmpdevmap As String)
        Dim temp_str As String

        temp_str = commands(0)
        For i = 1 To UBound(commands)
            If commands(i) = "" Then
                Exit For
            End If
            temp_str = temp_str & " " & commands(i)
        Next
        procto_store_usertypedcommand(temp_str, tmpdevmap)

        If commands(1) = "host-name" Then
            condto_assignhostname(tmpdevmap)
        ElseIf commands(0) = "routing-options" And commands(4) = "next-hop" Then
            staticroute_add(commands(3), commands(5))
            save_staticroutedettofile()
        ElseIf commands(0) = "routing-options" And commands(1) = "rib" And commands(6) = "next-hop" Then
            ipv6staticroute_add(commands(7))
            save_ipv6staticroute_tofile()
        ElseIf commands(0) = "routing-options" And (commands(1) = "router-id" Or commands(1) = "autonomous-system") Then
            BGP_table_add(commands(1), commands(2))
            save_routingoption_asnumtofile()
        ElseIf commands(0) = "protocols" And commands(1) = "bgp" Then
            BGP_table_addneighborinfo()
            save_bgptabledettofile()
        ElseIf commands(0) = "clear" And commands(1) = "bgp" Then
            procto_clearbgptable()
        ElseIf commands(0) = "clear" And commands(1) = "firewall" Then
            procto_clear_firewalltable()
        ElseIf commands(6) = "address" Then
            ip_add(commands(1), commands(7))
        ElseIf commands(0) = "ping" Then
            condto_check_pingcommand()
        ElseIf commands(0) = "traceroute" Then
            condto_check_traceroutecommand()
        ElseIf commands(0) = "vlans" And (commands(2) = "vlan-id" Or commands(2) = "description" Or commands(2) = "l3-interface" Or commands(2) = "mac-table-aging-time" Or commands(2) = "primary-vlan" Or commands(2) = "vlan-range") Then
            procto_insert_vlandet()
        ElseIf commands(0) = "interfaces" And commands(5) <> "mpls" And commands(6) <> "filter" And commands(6) <> "dhcp" Then
            update_vlan_detailstable()
        ElseIf commands(0) = "poe" Then
            update_poetable()
        ElseIf commands(1) = "stp" Then
            update_stptable()
        ElseIf commands(1) = "vstp" Then
            update_vstptable()
        ElseIf commands(0) = "telnet" Then
            condto_check_telnetcommand()
        ElseIf commands(2) = "disable" Then
            int_det_mod(temp_str)
        ElseIf commands(2) = "hold-time" Then
            config_modify_exception_cmds(temp_str, "interfaces " & commands(1), "hold-time")
        ElseIf commands(4) = "export" Then
            add_export_policy(commands(3), commands(5))
        ElseIf commands(6) = "import" Then
            add_import_policy(commands(5), commands(7))
            add_group_name(commands(3), commands(5))
            save_ripdettofile()

        ElseIf commands(5) = "from" And commands(6) <> "" And commands(6) <> "zone" And commands(6) <> "interface" Then
            add_from_match_cond(commands(2), commands(4), commands(6) & " " & commands(7))
        ElseIf commands(5) = "to" And commands(6) <> "" And commands(6) <> "zone" Then
            add_to_match_cond(commands(2), commands(4), commands(6) & " " & commands(7))
        ElseIf commands(5) = "then" And commands(6) <> "" Then
            ' Only the "then" action triggers a save of the policy statements, so from/to
            ' conditions are written out together with the next action.
            add_then_action(commands(2), commands(4), commands(6))
            store_policystatement_tofile()

        ElseIf commands(4) = "neighbor" Then
            add_group_name(commands(3), commands(5))

        ElseIf commands(2) = "area" And commands(4) = "interface" And commands(6) <> "neighbor" Then
            insert_area_number(commands(3))
            insert_ospf_interfaces(commands(3), commands(5))
            proctostore_ospfdettofile()
        ElseIf commands(2) = "area" And commands(4) = "interface" And commands(6) = "neighbor" Then
            insert_area_number(commands(3))
            insert_ospf_interfaces(commands(3), commands(5))
            insert_ospf_neighbors(commands(3), commands(5), commands(7))
            proctostore_ospfdettofile()
        ElseIf commands(2) = "area" And commands(4) = "stub" Then
            insert_area_number(commands(3))
            ' "no-summaries" creates the stub area with "T", any other form with "S". A non-empty
            ' status from CreateStubArea clears statementpathcheck; the caller's chk has already
            ' been set to True.
            If commands(5) = "no-summaries" Then
                cmd_status = CreateStubArea(commands(3), "T")
            Else
                cmd_status = CreateStubArea(commands(3), "S")
            End If
            If cmd_status <> "" Then
                statementpathcheck = False
            End If
        ElseIf commands(2) = "area" And commands(4) = "virtual-link" Then
            insert_area_number(commands(3))
            ' The virtual link takes commands(8) and commands(6) in that order, and a failure
            ' again clears statementpathcheck.
            cmd_status = CreateVirtualLink(commands(8), commands(6))
            If cmd_status <> "" Then
                statementpathcheck = False
            End If
        ElseIf commands(5) = "ethernet-switching" Then
            update_vlan_detailstable()
        ElseIf commands(4) = "family" And commands(5) = "mpls" Then
            procto_update_mplstbl(commands(1), commands(4))
        ElseIf commands(1) = "mpls" And commands(2) = "interface" And commands(0) = "protocols" Then
            procto_update_mplstbl(commands(3), commands(0))
        ElseIf commands(1) = "ldp" And commands(2) = "interface" And commands(0) = "protocols" Then
            procto_update_mplstbl(commands(3), commands(0))
        ElseIf commands(0) = "firewall" Then
            procto_update_acltable()
            save_acldet_tofile()
        ElseIf commands(6) = "filter" Then
            procto_update_firewallinterfacedet()
        ElseIf commands(0) = "security" And commands(1) = "nat" And commands(2) = "source" Then
            update_sourcenat_table()
            save_sourcenatdet_file()
        ElseIf commands(0) = "security" And commands(1) = "nat" And commands(2) = "destination" Then
            update_destinationnat_table()
            save_destnationnatdet_file()
        ElseIf commands(0) = "security" And commands(1) = "nat" And commands(2) = "static" Then
            update_staticnat_table()
            save_staticnatdet_file()
        ElseIf commands(0) = "security" And commands(1) = "address-book" Then
            update_address_bookdet()
            save_addressbook_dettofile()
        ElseIf commands(0) = "security" And commands(1) = "ike" And commands(2) = "proposal" Then
            update_ike_proposals_det()
            save_ike_proposal_dettofile()
        ElseIf commands(0) = "security" And commands(1) = "ike" And commands(2) = "policy" Then
            update_ike_policy_det()
            save_ike_policy_dettofile()
        ElseIf commands(0) = "security" And commands(1) = "ike" And commands(2) = "gateway" Then
            update_ike_gateway_det()
            save_ike_gateway_dettofile()
        ElseIf commands(0) = "security" And commands(1) = "ipsec" And commands(2) = "proposal" Then
            update_ipsec_proposals_det()
            save_ipsec_proposal_dettofile()
        ElseIf commands(0) = "security" And commands(1) = "ipsec" And commands(2) = "policy" Then
            update_ipsec_policy_det()
            save_ipsec_policy_dettofile()
        ElseIf commands(0) = "security" And commands(1) = "ipsec" And commands(2) = "vpn" Then
            update_ipsec_vpn_det()
            save_ipsec_vpn_dettofile()
        ElseIf commands(0) = "security" And commands(1) = "policies" Then
            update_ipsec_policybased_det()
            save_ipsec_policybased_dettofile()
        ElseIf commands(2) = "dhcp" And commands(3) = "pool" Then
            update_dhcp_table()
            save_dhcpinfo_tofile()
        ElseIf commands(0) = "security" And commands(1) = "zones" Then
            update_dhcp_table()

        ElseIf commands(6) = "dhcp" Then
            proctogenerate_ipaddressfor_client()
        ElseIf commands(0) = "ip" And commands(1) <> "dhcp" And dev_used_ind = 3 Then
            update_pcipv4table()
        ElseIf commands(0) = "ip" And commands(1) = "dhcp" And dev_used_ind = 3 Then
            proctogenerate_ipaddressfor_client()
        End If

    End Sub
  
    ''' <summary>
    ''' Appends a prompt-style line ("user@" plus the device name, the prompt and the command) to
    ''' strconsoleres1, with CRLF in front. Empty text adds nothing. If the last typed token is
    ''' EUI-64 in any letter case, it is appended as typed.
    ''' </summary>
    Private Sub procto_store_usertypedcommand(ByVal strconsoleres As String, ByVal tmpdevmap As String)
        If strconsoleres <> "" Then
            strconsoleres = Trim(strconsoleres)
            strconsoleres = "user@" & system_device & modsim.prompt & strconsoleres
            If UCase(tmpdevmap) = "EUI-64" Then
                strconsoleres1 = strconsoleres1 & vbCrLf & strconsoleres & " " & tmpdevmap
            Else
                strconsoleres1 = strconsoleres1 & vbCrLf & strconsoleres
            End If
        End If

    End Sub
 
    ''' <summary>
    ''' Looks up the device number by name and builds a MAC address from a fixed prefix plus
    ''' CreateMacAddr. It then stores the address from commands(1) and the gateway from commands(2)
    ''' for the host's Ethernet0.
    ''' </summary>
    Private Sub update_pcipv4table()
        Dim cmd_obj As OleDbCommand
        Dim cmd_obj2 As OleDbDataReader
        Dim devnum As Integer
        Dim strmacadd As String
        Dim strip_mask() As String
        Dim strip, strmask As String
        Dim cltinterface As String = "Ethernet0"

        cmd_obj = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("@dev_name", system_device)
        cmd_obj2 = cmd_obj.ExecuteReader()
        cmd_obj2.Read()
        devnum = cmd_obj2(0)
        cmd_obj2.Close()
        strmacadd = "00A0.c914."
        strmacadd = strmacadd & CreateMacAddr()
        strip_mask = Split(commands(1), "/")
        If UBound(strip_mask) > 0 Then
            strip = strip_mask(0)
            strmask = strip_mask(1)
            Dim strgateway As String = commands(2)


            ' Any row holding the same IP on a different interface name or a different device
            ' counts as a conflict. The method then stops with a status message before anything is
            ' updated.
            cmd_obj = New OleDbCommand("select * from interface_details_temp where interface_ip = ? and (interface_name <> ? or dev_num <> " & devnum & ") ", con)
            cmd_obj.Parameters.AddWithValue("@interface_ip", strip)
            cmd_obj.Parameters.AddWithValue("@interface_name", cltinterface)
            cmd_obj2 = cmd_obj.ExecuteReader()
            If cmd_obj2.HasRows Then
                cmd_obj2.Read()
                cmd_status = "This Address has already been assigned,please Choose another address"
                cmd_obj2.Close()
                Exit Sub
            End If
            cmd_obj2.Close()
            ' Sets the address on every interface_details_temp row of this device. The next
            ' statement updates the rows that list this device's Ethernet0 as their neighbour end,
            ' so both ends of each link show the new address.
            cmd_obj = New OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ? ,interface_mask  = ? where  dev_num = " & devnum, con)
            cmd_obj.Parameters.AddWithValue("@interface_ip", strip)
            cmd_obj.Parameters.AddWithValue("@interface_mask", strmask)
            cmd_obj.ExecuteNonQuery()
            cmd_obj = New OleDbCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ,next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", con)
            cmd_obj.Parameters.AddWithValue("@next_interface_ip", strip)
            cmd_obj.Parameters.AddWithValue("@next_interface_mask", strmask)
            cmd_obj.Parameters.AddWithValue("@next_interface_name", cltinterface)
            cmd_obj.Parameters.AddWithValue("@next_dev", system_device)
            cmd_obj.ExecuteNonQuery()

            ' Upsert on pcipv4prop keyed by host name: existing rows are updated where the
            ' interface type also matches, otherwise one Ethernet0 row is inserted.
            cmd_obj = New OleDbCommand("select * from pcipv4prop where hostname=?", con)
            cmd_obj.Parameters.AddWithValue("@hostname", system_device)
            cmd_obj2 = cmd_obj.ExecuteReader()
            If cmd_obj2.HasRows Then
                cmd_obj2.Close()
                cmd_obj = New OleDbCommand("update pcipv4prop set ipadd=?,maskadd=?, macaddr=?,defgateway=? where hostname=? and interfacetype=?", con)
                cmd_obj.Parameters.AddWithValue("@ipadd", strip)
                cmd_obj.Parameters.AddWithValue("@maskadd", strmask)
                cmd_obj.Parameters.AddWithValue("@macaddr", strmacadd)
                cmd_obj.Parameters.AddWithValue("@defgateway", strgateway)
                cmd_obj.Parameters.AddWithValue("@hostname", system_device)
                cmd_obj.Parameters.AddWithValue("@interfacetype", cltinterface)
                cmd_obj.ExecuteNonQuery()
            Else
                cmd_obj2.Close()
                cmd_obj = New OleDbCommand("insert into pcipv4prop(interfacetype,ipadd,maskadd,hostname,macaddr,defgateway) values(?,?,?,?,?,?)", con)
                cmd_obj.Parameters.AddWithValue("@interfacetype", cltinterface)
                cmd_obj.Parameters.AddWithValue("@ipadd", strip)
                cmd_obj.Parameters.AddWithValue("@maskadd", strmask)
                cmd_obj.Parameters.AddWithValue("@hostname", system_device)
                cmd_obj.Parameters.AddWithValue("@macaddr", strmacadd)
                cmd_obj.Parameters.AddWithValue("@defgateway", strgateway)
                cmd_obj.ExecuteNonQuery()
            End If
            ' Runs after both tables have been written, so the check sees the new address.
            pcipv4_commit_check()
        End If

    End Sub

   
End Class
