Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the first column of the matching Device row (1 router, 2 switch, 3 PC), or 0 when
    ''' no row matches.
    ''' </summary>
    Private Function fetchdeviceindex(ByVal strtempdevname As String) As Integer
        Dim dr As OleDbDataReader = build_command("select * from Device where Device_Name = ?", strtempdevname).ExecuteReader()
        Dim intcat As Integer
        If dr.Read() Then intcat = dr.Item(0)
        dr.Close()
        Return intcat
    End Function

    ''' <summary>
    ''' True when every interface on the first path found (all_paths from all_paths_ind(0) to the
    ''' start of the next path) has MPLS enabled on its device.
    ''' </summary>
    Private Function mplsenabled_forallpaths() As Boolean
        Dim intpathend As Integer = UBound(all_paths)
        If UBound(all_paths_ind) > 0 Then intpathend = all_paths_ind(1) - 1
        For i As Integer = all_paths_ind(0) To intpathend
            If all_paths(i) <> "" Then
                Dim dr As OleDbDataReader = build_command("select interface_name,dev_num from interface_details_pmt where interface_ip=?", all_paths(i)).ExecuteReader()
                Dim strintname As String = ""
                Dim intdevnum As Integer
                If dr.Read() Then
                    strintname = dr(0)
                    intdevnum = dr(1)
                End If
                dr.Close()
                If checkmplsenabledonthedevice(intdevnum, strintname) = False Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Decides a ping that ended on an address without a path search. True unless the address
    ''' des_ip sits behind an EX switch (index 2) that system_device does not reach through a port
    ''' of the same VLAN.
    ''' </summary>
    Private Function check_samevlan() As Boolean
        Dim strswitch As String = ""
        Dim strdesport As String = ""
        Dim dr As OleDbDataReader = build_command("select next_dev,next_interface_name from interface_details_pmt where interface_ip=?", des_ip).ExecuteReader()
        If dr.Read() Then
            strswitch = dr(0)
            strdesport = dr(1)
        End If
        dr.Close()
        If fetchdeviceindex(strswitch) <> 2 Then Return True
        Dim intswitchnum As Integer = function_toretdevicenumber(strswitch)
        Dim blnsamevlan As Boolean = False
        dr = build_command("select next_interface_name from interface_details_pmt where dev_num=? and next_dev=?", function_toretdevicenumber(system_device), strswitch).ExecuteReader()
        While dr.Read()
            If fetch_vlannameofthe_interface(intswitchnum, dr(0)) = fetch_vlannameofthe_interface(intswitchnum, strdesport) Then blnsamevlan = True
        End While
        dr.Close()
        Return blnsamevlan
    End Function

    ''' <summary>
    ''' IPv6 form of path_find_dynamic: from each IPv6 address of system_device it follows the
    ''' stored next hop and searches on through the IPv6 helpers until des_ip is reached; a route
    ''' found is stored by calculate_path.
    ''' </summary>
    Sub path_find_dynamic_foripv6()
        Dim i, j As Integer
        Dim strnexthopip As String
        Dim strnexthopdev As String = ""
        Dim strnextintname As String = ""
        ReDim path(0)
        ReDim used_ip(0)
        If functo_ret_srcipv6address() <= 0 Then
            cmd_status = "Configuration is not committed to the database"
            Exit Sub
        End If
        For Each src_ip As String In src_ipaddress
            If Array.IndexOf(used_ip, src_ip) < 0 Then
                ReDim Preserve used_ip(i)
                used_ip(i) = src_ip
                j = 0
                ReDim path(j)
                path(j) = src_ip
                strnexthopip = ""
                Dim dr As OleDbDataReader = build_command("select next_hopip,next_hop_dev,next_hop_intname from IPV6_Info_pmt where ip_fulladd=?", src_ip).ExecuteReader()
                If dr.Read() Then
                    strnexthopip = dr(0)
                    strnexthopdev = dr(1)
                    strnextintname = dr(2)
                End If
                dr.Close()
                ' As in the IPv4 search, a hop back to one of the device's own addresses is refused.
                If strnexthopip <> "UA" And strnexthopip <> "" And strnexthopip <> "NA" AndAlso Array.IndexOf(src_ipaddress, strnexthopip) < 0 AndAlso route_subnetcal_foripv6(strnexthopip) Then
                    i = i + 1
                    j = j + 1
                    ReDim Preserve used_ip(i)
                    ReDim Preserve path(j)
                    used_ip(i) = strnexthopip
                    path(j) = strnexthopip
                    If strnexthopip = des_ip OrElse fetch_otheripv6det(strnexthopdev, strnexthopip, strnextintname) Then
                        calculate_path()
                        Exit Sub
                    End If
                    ' condforipv6_l sizes its stack from this count, so it uses the same filter.
                    dr = build_command("SELECT count(*) FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ? and IPV6_Info_pmt.ip_fulladd not in (?,'UA','','Unassigned')", strnexthopdev, strnexthopip).ExecuteReader()
                    dr.Read()
                    Dim intcount As Integer = dr(0)
                    dr.Close()
                    condforipv6_l(strnexthopdev, strnexthopip, strnextintname, intcount, j, i)
                End If
            End If
        Next
    End Sub

    Private Function functo_rowexists(ByVal strsql As String, ByVal ParamArray values() As Object) As Boolean
        Dim dr As OleDbDataReader = build_command(strsql, values).ExecuteReader()
        functo_rowexists = dr.HasRows
        dr.Close()
    End Function

    ''' <summary>
    ''' One "key value;" line at the given depth, or "" when the value is unset (null, "UA", "" or
    ''' 0).
    ''' </summary>
    Private Function functoret_confline(ByVal intdepth As Integer, ByVal strkey As String, ByVal objvalue As Object) As String
        If IsDBNull(objvalue) OrElse CStr(objvalue) = "UA" OrElse CStr(objvalue) = "" OrElse CStr(objvalue) = "0" Then Return ""
        Return Space(intdepth * 5) & Trim(strkey & " " & objvalue) & ";" & vbCrLf
    End Function

    ''' <summary>
    ''' "head {" at the given depth, the inner lines and the closing brace; "" when there are no
    ''' inner lines.
    ''' </summary>
    Private Function functoret_confblock(ByVal intdepth As Integer, ByVal strhead As String, ByVal strinner As String) As String
        If strinner = "" Then Return ""
        Return Space(intdepth * 5) & strhead & " {" & vbCrLf & strinner & Space(intdepth * 5) & "}" & vbCrLf
    End Function

    ''' <summary>
    ''' Replaces config_stmt.txt, the text the configuration-mode show prints, with strconf.
    ''' </summary>
    Private Sub save_conftext_tofile(ByVal strconf As String)
        Dim filenum As Integer = FreeFile()
        FileOpen(filenum, App_path() & "\config_stmt.txt", OpenMode.Output)
        Print(filenum, strconf)
        FileClose(filenum)
    End Sub

    ''' <summary>
    ''' The device's static routes whose destination is like strfamily ("%.%" IPv4, "%:%" IPv6),
    ''' one "route d/m next-hop n;" line each.
    ''' </summary>
    Private Function functoret_staticroutes_temp(ByVal strfamily As String, ByVal intdepth As Integer) As String
        Dim strroutes As String = ""
        Dim dr As OleDbDataReader = build_command("select dest_ip,dest_mask,nexthop_ip from static_routes_temp where dev_num=? and dest_ip like ?", function_toretdevicenumber(system_device), strfamily).ExecuteReader()
        While dr.Read()
            strroutes = strroutes & functoret_confline(intdepth, "route " & dr(0) & "/" & dr(1) & " next-hop", dr(2))
        End While
        dr.Close()
        Return strroutes
    End Function

    Private Sub save_staticroutedettofile()
        save_conftext_tofile(functoret_confblock(0, "routing-options", functoret_confblock(1, "static", functoret_staticroutes_temp("%.%", 2))))
    End Sub

    Private Sub save_ipv6staticroute_tofile()
        save_conftext_tofile(functoret_confblock(0, "routing-options", functoret_confblock(1, "rib inet6.0", functoret_confblock(2, "static", functoret_staticroutes_temp("%:%", 3)))))
    End Sub

    Private Sub save_routingoption_asnumtofile()
        Dim strconf As String = ""
        Dim dr As OleDbDataReader = build_command("select as_number,router_id from BGP_details_temp where dev_num=?", function_toretdevicenumber(system_device)).ExecuteReader()
        If dr.Read() Then strconf = functoret_confline(1, "autonomous-system", dr(0)) & functoret_confline(1, "router-id", dr(1))
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "routing-options", strconf))
    End Sub

    ''' <summary>
    ''' Writes the BGP group named in commands(3): its own settings, then each neighbor row.
    ''' </summary>
    Private Sub save_bgptabledettofile()
        Dim strgroup As String = ""
        Dim dr As OleDbDataReader = build_command("select type_name,hold_time,peer_address,peer_as from BGP_negdetails_temp where dev_num=? and group_name=?", function_toretdevicenumber(system_device), commands(3)).ExecuteReader()
        While dr.Read()
            If dr(2) = "UA" Then
                strgroup = strgroup & functoret_confline(3, "type", dr(0)) & functoret_confline(3, "hold-time", dr(1)) & functoret_confline(3, "peer-as", dr(3))
            ElseIf dr(3) = 0 Then
                strgroup = strgroup & functoret_confline(3, "neighbor", dr(2))
            Else
                strgroup = strgroup & functoret_confblock(3, "neighbor " & dr(2), functoret_confline(4, "peer-as", dr(3)))
            End If
        End While
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "protocols", functoret_confblock(1, "bgp", functoret_confblock(2, "group " & commands(3), strgroup))))
    End Sub

    ''' <summary>
    ''' Writes the RIP group named in commands(3): its export policies, then each interface of the
    ''' group as a neighbor with its import policies.
    ''' </summary>
    Private Sub save_ripdettofile()
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)
        Dim strgroup As String = ""
        Dim dr As OleDbDataReader = build_command("select export_policy from gropus_temp where dev_num=? and group_name=?", intdevnum, commands(3)).ExecuteReader()
        While dr.Read()
            strgroup = strgroup & functoret_confline(3, "export", dr(0))
        End While
        dr.Close()
        dr = build_command("select interface_name from interface_details_temp where dev_num=? and interface_group=?", intdevnum, commands(3)).ExecuteReader()
        While dr.Read()
            Dim strimport As String = ""
            Dim dr1 As OleDbDataReader = build_command("select import_policy from neighbors_temp where dev_num=? and neighbor_name=?", intdevnum, dr(0)).ExecuteReader()
            While dr1.Read()
                strimport = strimport & functoret_confline(4, "import", dr1(0))
            End While
            dr1.Close()
            strgroup = strgroup & IIf(strimport = "", functoret_confline(3, "neighbor", dr(0)), functoret_confblock(3, "neighbor " & dr(0), strimport))
        End While
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "protocols", functoret_confblock(1, commands(1), functoret_confblock(2, "group " & commands(3), strgroup))))
    End Sub

    ''' <summary>
    ''' Writes the policy-statement named in commands(2), one term per stored then action with its
    ''' from and to conditions.
    ''' </summary>
    Private Sub store_policystatement_tofile()
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)
        Dim strpolicy As String = ""
        Dim dr As OleDbDataReader = build_command("select term_name,flowcontrol_action from then_actions_temp where dev_num=? and policy_name=?", intdevnum, commands(2)).ExecuteReader()
        While dr.Read()
            Dim strfrom As String = ""
            Dim strto As String = ""
            Dim dr1 As OleDbDataReader = build_command("select protocol,prefix_list from from_matchconditions_temp where dev_num=? and policy_name=? and term_name=?", intdevnum, commands(2), dr(0)).ExecuteReader()
            While dr1.Read()
                strfrom = strfrom & functoret_confline(4, "protocol", dr1(0)) & functoret_confline(4, "prefix-list", dr1(1))
            End While
            dr1.Close()
            dr1 = build_command("select protocol from to_matchconditions_temp where dev_num=? and policy_name=? and term_name=?", intdevnum, commands(2), dr(0)).ExecuteReader()
            While dr1.Read()
                strto = strto & functoret_confline(4, "protocol", dr1(0))
            End While
            dr1.Close()
            strpolicy = strpolicy & functoret_confblock(2, "term " & dr(0), functoret_confblock(3, "from", strfrom) & functoret_confblock(3, "to", strto) & functoret_confline(3, "then", dr(1)))
        End While
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "policy-options", functoret_confblock(1, "policy-statement " & commands(2), strpolicy)))
    End Sub

    ''' <summary>
    ''' Writes the device's OSPF (or OSPF3, from commands(1)) areas with their interfaces.
    ''' </summary>
    Private Sub proctostore_ospfdettofile()
        Dim strareas As String = ""
        Dim dr As OleDbDataReader = build_command("select area_index,area_num from area_temp where dev_num=?", function_toretdevicenumber(system_device)).ExecuteReader()
        While dr.Read()
            Dim strintnames As String = ""
            Dim dr1 As OleDbDataReader = build_command("select interface_name from ospf_interfaces_temp where ref=?", dr(0)).ExecuteReader()
            While dr1.Read()
                strintnames = strintnames & functoret_confline(3, "interface", dr1(0))
            End While
            dr1.Close()
            strareas = strareas & functoret_confblock(2, "area " & dr(1), strintnames)
        End While
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "protocols", functoret_confblock(1, commands(1), strareas)))
    End Sub

    ''' <summary>
    ''' Writes the settings of the VLAN named in commands(1).
    ''' </summary>
    Private Sub proctosave_vlandet_tofile()
        Dim strnames() As String = {"vlan-id", "description", "l3-interface", "mac-table-aging-time", "primary-vlan", "vlan-range"}
        Dim strvlan As String = ""
        Dim dr As OleDbDataReader = build_command("select vlan_id,description,l3interface,mac_table_aging,primary_vlanname,vlan_range from vlan_details_temp where dev_ref=? and vlan_name=?", function_toretdevicenumber(system_device), commands(1)).ExecuteReader()
        If dr.Read() Then
            For i As Integer = 0 To UBound(strnames)
                strvlan = strvlan & functoret_confline(2, strnames(i), dr(i))
            Next
        End If
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "vlans", functoret_confblock(1, commands(1), strvlan)))
    End Sub

    ''' <summary>
    ''' Writes the PoE guard band and management, and the interface named in commands(2) (every
    ''' interface for "all").
    ''' </summary>
    Private Sub save_poedetailsto_conffile()
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)
        Dim strpoe As String = ""
        Dim dr As OleDbDataReader = build_command("select poe_guardband,poe_management from poe_details_temp where dev_ref=?", intdevnum).ExecuteReader()
        If dr.Read() Then strpoe = functoret_confline(1, "guard-band", dr(0)) & functoret_confline(1, "management", dr(1))
        dr.Close()
        dr = build_command("select int_name,int_status,max_power,priority from poe_intdetails_temp where dev_num=? and (int_name=? or ?='all')", intdevnum, commands(2), commands(2)).ExecuteReader()
        While dr.Read()
            strpoe = strpoe & functoret_confblock(1, "interface " & dr(0), IIf(dr(1), "", Space(10) & "disable;" & vbCrLf) & functoret_confline(2, "maximum-power", dr(2)) & functoret_confline(2, "priority", dr(3)))
        End While
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "poe", strpoe))
    End Sub

    ''' <summary>
    ''' Writes the device's STP settings and the interface named in commands(3) (every interface
    ''' row for "all").
    ''' </summary>
    Private Sub save_stptable_dettoconffile()
        Dim strstp As String = ""
        Dim dr As OleDbDataReader = build_command("select bridge_priority,forward_delay,hello_time,max_age,stp_status from stp_details_temp where dev_name=?", system_device).ExecuteReader()
        If dr.Read() Then strstp = functoret_confline(2, "bridge-priority", dr(0)) & functoret_confline(2, "forward-delay", dr(1)) & functoret_confline(2, "hello-time", dr(2)) & functoret_confline(2, "max-age", dr(3)) & IIf(dr(4), Space(10) & "disable;" & vbCrLf, "")
        dr.Close()
        dr = build_command("select int_name,edge,mode,norootport,port_priority from stp_interfacedet_temp where dev_num=? and (int_name=? or ?='all')", function_toretdevicenumber(system_device), commands(3), commands(3)).ExecuteReader()
        While dr.Read()
            strstp = strstp & functoret_confblock(2, "interface " & dr(0), functoret_confline(3, "", dr(1)) & functoret_confline(3, "mode", dr(2)) & IIf(dr(3), Space(15) & "no-root-port;" & vbCrLf, "") & functoret_confline(3, "priority", dr(4)))
        End While
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "protocols", functoret_confblock(1, "stp", strstp)))
    End Sub

    ''' <summary>
    ''' Stores a "security address-book" statement for the device: the book in commands(2), and
    ''' either "address &lt;name&gt; &lt;prefix&gt;" or "address-set &lt;set&gt; address
    ''' &lt;name&gt;". A set member is a copy of the address row carrying the set name.
    ''' </summary>
    Private Sub update_address_bookdet()
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)
        If Not functo_rowexists("select * from Address_Book where add_bookname=? and ref=?", commands(2), intdevnum) Then
            build_command("insert into Address_Book(add_bookname,ref) values(?,?)", commands(2), intdevnum).ExecuteNonQuery()
        End If
        If commands(3) = "address" Then
            If functo_rowexists("select * from Address_Book_Address where add_bookname=? and address_name=? and ref=?", commands(2), commands(4), intdevnum) Then
                build_command("update Address_Book_Address set address_prefix=? where add_bookname=? and address_name=? and ref=?", commands(5), commands(2), commands(4), intdevnum).ExecuteNonQuery()
            Else
                build_command("insert into Address_Book_Address(add_bookname,address_name,address_prefix,address_setname,ref) values(?,?,?,'',?)", commands(2), commands(4), commands(5), intdevnum).ExecuteNonQuery()
            End If
        ElseIf commands(3) = "address-set" Then
            If Not functo_rowexists("select * from Address_Book_AddressSet where address_setname=? and add_bookname=? and ref=?", commands(4), commands(2), intdevnum) Then
                build_command("insert into Address_Book_AddressSet(address_setname,add_bookname,ref) values(?,?,?)", commands(4), commands(2), intdevnum).ExecuteNonQuery()
            End If
            If Not functo_rowexists("select * from Address_Book_Address where add_bookname=? and address_name=? and address_setname=? and ref=?", commands(2), commands(6), commands(4), intdevnum) Then
                build_command("insert into Address_Book_Address(add_bookname,address_name,address_prefix,address_setname,ref) select add_bookname,address_name,address_prefix,?,ref from Address_Book_Address where add_bookname=? and address_name=? and address_setname='' and ref=?", commands(4), commands(2), commands(6), intdevnum).ExecuteNonQuery()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the address book named in commands(2): its addresses, then its address-sets.
    ''' </summary>
    Private Sub save_addressbook_dettofile()
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)
        Dim strbook As String = ""
        Dim dr As OleDbDataReader = build_command("select address_name,address_prefix from Address_Book_Address where ref=? and add_bookname=? and address_setname=''", intdevnum, commands(2)).ExecuteReader()
        While dr.Read()
            strbook = strbook & functoret_confline(2, "address " & dr(0), dr(1))
        End While
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "security", functoret_confblock(1, "address-book " & commands(2), strbook & fetch_addressset_details_foraddressbook(commands(2), intdevnum))))
    End Sub

    ''' <summary>
    ''' Writes the policy stored for the from-zone in commands(3), with its match conditions and
    ''' its then action and tunnel.
    ''' </summary>
    Private Sub save_ipsec_policybased_dettofile()
        Dim strzone As String = ""
        Dim dr As OleDbDataReader = build_command("select * from ipsec_policybasedvpn_temp where ref=? and from_zone_name=?", function_toretdevicenumber(system_device), commands(3)).ExecuteReader()
        If dr.Read() Then
            Dim strtunnel As String = functoret_confblock(6, "tunnel", functoret_confline(7, "ipsec-vpn", dr(7)) & functoret_confline(7, "pair-policy", dr(8)))
            Dim strthen As String = IIf(strtunnel = "", functoret_confline(5, "", dr(6)), functoret_confblock(5, dr(6), strtunnel))
            strzone = functoret_confblock(2, "from-zone " & dr(0) & " to-zone " & dr(1), functoret_confblock(3, "policy " & dr(2), functoret_confblock(4, "match", functoret_confline(5, "source-address", dr(3)) & functoret_confline(5, "destination-address", dr(4)) & functoret_confline(5, "application", dr(5))) & functoret_confblock(4, "then", strthen)))
        End If
        dr.Close()
        save_conftext_tofile(functoret_confblock(0, "security", functoret_confblock(1, "policies", strzone)))
    End Sub

    ''' <summary>
    ''' Puts the hierarchy of the MPLS statement just stored into cmds_show and writes it through
    ''' create_current_config1: "interfaces &lt;if&gt; unit &lt;n&gt; family mpls" for tmpcmd
    ''' "family", else "protocols mpls|ldp interface &lt;if&gt;".
    ''' </summary>
    Private Sub proctostorethecurrentconf_incmds_show_formpls(ByVal tmpintname As String, ByVal tmpdev_num As Integer, ByVal tmpcmd As String)
        If tmpcmd = "family" Then
            cmds_show = New String() {"", "interfaces", tmpintname, "unit " & commands(3), "family mpls"}
        Else
            cmds_show = New String() {"", "protocols", commands(1), "interface " & tmpintname}
        End If
        create_current_config1()
    End Sub
End Class
