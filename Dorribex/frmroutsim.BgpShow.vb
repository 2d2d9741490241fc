' Builds text that imitates router configuration and show-command output for the device named in
' system_device, reading from tables over the OLE DB connection con. Each top-level builder first
' resolves the device name to a dev_num through dev_names. It then queries per-device tables for
' interfaces, STP, VLANs and BGP neighbors, and joins fixed-width lines with vbCrLf. Small helpers
' return single values such as the local AS, counts, and the local address or interface facing a
' peer. A stored zero for a timer or priority is replaced by a default, and the text "UA" marks an
' unassigned field.
Imports System.Data.OleDb

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces a nested protocols/stp block: global bridge settings first, then one interface
    ''' block per interface of the device. Interfaces are listed from interface_details_pmt by
    ''' dev_num, but their STP settings are looked up in stp_interfacedet_pmt by device name and
    ''' interface name.
    ''' </summary>
    Private Function functoret_stpprotocoldet() As String
        Dim str_final As String = ""
        Dim rdr As OleDbDataReader
        Dim proto_com As OleDbCommand
        Dim int_dev_num As Integer
        proto_com = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        proto_com.Parameters.AddWithValue("?", system_device)
        rdr = proto_com.ExecuteReader()
        ' Only the first row matching the LIKE pattern is used to pick the device number.
        rdr.Read()
        int_dev_num = rdr("dev_num")
        rdr.Close()
        ' int_dev_num is an Integer, so concatenating it puts a plain numeric literal into the SQL
        ' text.
        proto_com = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & int_dev_num, con)
        Dim rdr_props As OleDbDataReader = proto_com.ExecuteReader()
        Dim i_int_name, i_edge, i_int_mode, i_root_port As String
        Dim i_priority As Long
        While rdr_props.Read
            i_int_name = rdr_props(0)
            ' A new command is built for each interface; the positional ? parameters bind in the
            ' order they are added, so the device name goes first and the interface name second.
            proto_com = New OleDbCommand("select * from stp_interfacedet_pmt where dev_name=? and int_name=?", con)
            proto_com.Parameters.AddWithValue("?", system_device)
            proto_com.Parameters.AddWithValue("?", i_int_name)

            Dim rdr_int As OleDbDataReader = proto_com.ExecuteReader()
            ' Columns are read by ordinal: 1 is edge, 2 is mode, 3 is the no-root-port flag and 4
            ' is the priority; the stored text "UA" is printed as "unassigned".
            If rdr_int.HasRows Then
                rdr_int.Read()
                i_edge = rdr_int(1)
                i_int_mode = rdr_int(2)
                If i_edge = "UA" Then
                    i_edge = "unassigned"
                End If
                If i_int_mode = "UA" Then
                    i_int_mode = "unassigned"
                End If

                ' A true flag prints "no-root-port" and any other value prints "unassigned".
                If rdr_int(3) = True Then
                    i_root_port = "no-root-port"
                Else
                    i_root_port = "unassigned"
                End If
                ' A priority of 0 means not set and falls back to 128. For example, a stored 0
                ' prints "priority = 128" and a stored 64 prints "priority = 64".
                If rdr_int(4) = 0 Then
                    i_priority = 128
                Else
                    i_priority = rdr_int(4)
                End If
            ElseIf Not (rdr_int.HasRows) Then
                'If the other code returned no rows, then provide results for "all" interface configuration.
                Dim comstp_all As OleDbCommand
                ' When the interface has no row of its own, the row whose int_name is the literal
                ' 'all' supplies device-wide settings. If that row is also missing, the Else
                ' branch below marks every field "unassigned" with priority 128.
                comstp_all = New OleDbCommand("select * from stp_interfacedet_pmt where dev_name=? and int_name = '" & "all" & "'", con)
                comstp_all.Parameters.AddWithValue("?", system_device)

                Dim rdr_int1 As OleDbDataReader = comstp_all.ExecuteReader()
                If rdr_int1.HasRows Then
                    rdr_int1.Read()
                    i_edge = rdr_int1(1)
                    i_int_mode = rdr_int1(2)
                    If i_edge = "UA" Then
                        i_edge = "unassigned"
                    End If
                    If i_int_mode = "UA" Then
                        i_int_mode = "unassigned"
                    End If
                    If rdr_int1(3) = True Then
                        i_root_port = "no-root-port"
                    Else
                        i_root_port = "unassigned"
                    End If
                    If rdr_int1(4) = 0 Then
                        i_priority = 128
                    Else
                        i_priority = rdr_int1(4)
                    End If
                Else
                    i_edge = "unassigned"
                    i_int_mode = "unassigned"
                    i_root_port = "unassigned"
                    i_priority = 128
                End If
                rdr_int1.Close()
            End If
            ' The per-interface reader is closed on every pass, before the next iteration builds
            ' another command.
            rdr_int.Close()
            ' Each interface adds a block opened at 15 spaces of indent, with its four fields at
            ' 20 spaces.
            str_final += Space(15) & " interface " & i_int_name & "{" & vbCrLf & Space(20) &
                "edge = " & i_edge & vbCrLf & Space(20) &
                "mode = " & i_int_mode & vbCrLf & Space(20) &
                "no-root-port = " & i_root_port & vbCrLf & Space(20) &
                "priority = " & i_priority & vbCrLf & Space(15) & "}" & vbCrLf
        End While
        rdr_props.Close()

        ' Global settings are read by ordinal: 5 is bridge priority, 2 is hello time, 3 is forward
        ' delay, 4 is max age and 7 is the status flag.
        proto_com = New OleDbCommand("select * from stp_details_pmt where dev_name=?", con)
        proto_com.Parameters.AddWithValue("?", system_device)
        Dim rdr_global As OleDbDataReader = proto_com.ExecuteReader()
        Dim i_bridge_priority As Long
        Dim i_fwd_delay, i_hello_time, i_max_age As Integer
        Dim i_stp_status As Boolean
        Dim stp_status As String
        If rdr_global.HasRows Then
            rdr_global.Read()
            ' Bridge priority is taken as stored, even 0. The default of 32768 applies only when
            ' the device has no row at all.
            i_bridge_priority = rdr_global(5)
            i_hello_time = rdr_global(2)
            ' Zero timers fall back to hello 2, forward-delay 15 and max-age 20, the same values
            ' used below when there is no row.
            If i_hello_time = 0 Then
                i_hello_time = 2
            End If

            i_fwd_delay = rdr_global(3)
            If i_fwd_delay = 0 Then
                i_fwd_delay = 15
            End If
            i_max_age = rdr_global(4)
            If i_max_age = 0 Then
                i_max_age = 20
            End If

            ' The stored flag is printed inverted: True prints "disable" and False prints
            ' "enable".
            i_stp_status = rdr_global(7)
            If i_stp_status = True Then
                stp_status = "disable"
            Else
                stp_status = "enable"
            End If
        Else
            i_bridge_priority = 32768
            i_hello_time = 2
            stp_status = "enable"
            i_fwd_delay = 15
            i_max_age = 20
        End If
        rdr_global.Close()
        ' Indentation is protocols at 6 spaces, stp at 11 (Space(10) plus the leading space), and
        ' the global fields at 15, followed by the interface blocks built above.
        functoret_stpprotocoldet = "      protocols{" & vbCrLf &
        Space(10) & " stp{" & vbCrLf &
             Space(15) & "bridge-priority = " & i_bridge_priority & vbCrLf &
             Space(15) & "stp-status = " & stp_status & vbCrLf &
             Space(15) & "forward-delay = " & i_fwd_delay & vbCrLf &
             Space(15) & "hello-time = " & i_hello_time & vbCrLf &
             Space(15) & "max-age = " & i_max_age & vbCrLf &
             str_final & vbCrLf &
             Space(10) & "}" & vbCrLf &
             Space(5) & "}"

    End Function
    ''' <summary>
    ''' Returns VLAN configuration text for the device, or an empty string when it has no VLAN rows.
    ''' Each row gets its own full vlans wrapper, so two VLANs produce two separate vlans blocks.
    ''' </summary>
    Private Function functo_retvlanconfdet() As String
        Dim str_final As String = ""
        Dim rdr As OleDbDataReader
        Dim proto_com As OleDbCommand
        Dim int_dev_num As Integer
        proto_com = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        proto_com.Parameters.AddWithValue("?", system_device)
        rdr = proto_com.ExecuteReader()
        rdr.Read()
        int_dev_num = rdr("dev_num")
        rdr.Close()
        proto_com = New OleDbCommand("select vlan_id,vlan_name,primary_vlanname,vlan_range,description,mac_table_aging,l3interface from vlan_details_pmt where dev_ref=" & int_dev_num, con)
        rdr = proto_com.ExecuteReader()
        While (rdr.Read)
            ' Ordinals follow the select list: 0 vlan_id, 1 vlan_name (used as the block header),
            ' 2 primary_vlanname, 3 vlan_range, 4 description, 5 mac_table_aging, 6 l3interface.
            str_final += "      vlans{" & vbCrLf & Space(11) & rdr(1) & "{" & vbCrLf & Space(15) & "description = " & rdr(4) & vbCrLf & Space(15) & "l3-interface = " & rdr(6) & vbCrLf & Space(15) & "mac-table-aging-time = " & rdr(5) & vbCrLf & Space(15) & "primary-vlan = " & rdr(2) & vbCrLf & Space(15) & "vlan-id = " & rdr(0) & vbCrLf & Space(15) & "vlan-range = " & rdr(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}" & vbCrLf
        End While
        rdr.Close()
        Return str_final
    End Function
    ''' <summary>
    ''' Builds a neighbor detail block for each row of BGP_negdetails_pmt for the device. Most lines
    ''' are fixed text; only the type, peer address, peer AS, hold time, keepalive, local address,
    ''' local interface and local AS vary per peer.
    ''' </summary>
    Private Function functo_retBGPneighbordet() As String
        Dim str_final As String = ""
        Dim rdr As OleDbDataReader
        Dim proto_com As OleDbCommand
        Dim int_dev_num As Integer
        proto_com = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        proto_com.Parameters.AddWithValue("?", system_device)
        rdr = proto_com.ExecuteReader()
        rdr.Read()
        int_dev_num = rdr("dev_num")
        rdr.Close()
        Dim local_as As Long
        ' The local AS is fetched once for all peers and is 0 when BGP_details_pmt has no row for
        ' the device.
        local_as = functoret_localas(int_dev_num)
        proto_com = New OleDbCommand("select * from BGP_negdetails_pmt where dev_num=" & int_dev_num, con)
        rdr = proto_com.ExecuteReader()
        Dim i_peer_add, i_local_add, i_type_name, i_local_interface As String
        Dim i_peer_as, i_hold_time, i_keep_alive As Long

        While rdr.Read
            ' Ordinals used: 1 is the type name, 3 is the peer address, 4 is the peer AS and 6 is
            ' the hold time.
            i_type_name = rdr(1)
            i_peer_add = rdr(3)
            i_peer_as = rdr(4)
            i_hold_time = rdr(6)
            If i_hold_time = 0 Then
                i_hold_time = 90
            End If
            ' Dividing with / gives a Double, which is rounded when stored in the Long. For
            ' example, the default 90 gives 30, 100 gives 33, and 50 gives 17.
            i_keep_alive = i_hold_time / 3
            ' The local side is found by matching the peer address against the next_interface_ip
            ' of the device's interfaces (see the two helpers below).
            i_local_add = functo_retlocaladdr(int_dev_num, i_peer_add)
            i_local_interface = functo_retlocalint(int_dev_num, i_peer_add)

            str_final = str_final & "Peer: " & rdr(3) & " AS " & i_peer_as & " Local: " & i_local_add & " AS " & local_as & vbCrLf & "  Type:" & i_type_name & " State: Established " & "Flags: <sync> " _
                & vbCrLf & "  Last State: Idle          Last Event: Start " _
                & vbCrLf & "  Last Error: None" _
                & vbCrLf & "  Options: <Preference PeerAS Refresh>" _
                & vbCrLf & "  Holdtime: " & i_hold_time & " Preference: 170" _
                & vbCrLf & "  Number of flaps: NA" _
                & vbCrLf & "  Peer ID: " & rdr(3) & " Local ID: " & i_local_add & " Active Holdtime: " & i_hold_time _
                & vbCrLf & "  Keepalive Interval: " & i_keep_alive & " Peer index: 0" _
                & vbCrLf & "  BFD: disabled, down" _
                & vbCrLf & vbCrLf & "  Local Interface: " & i_local_interface & ".0" _
                & vbCrLf & "  output omitted for brevity" _
                & vbCrLf & "  Peer supports  4 byte AS extension (peer-as " & i_peer_as & ")" _
                & vbCrLf & "  RIB State: BGP restart is complete" _
                & vbCrLf & "  Send state: in sync" _
                & vbCrLf & "  Active prefixes: 0 " _
                & vbCrLf & "  Received prefixes: 0" _
                & vbCrLf & "  Accepted prefixes 0 " _
                & vbCrLf & "  Suppressed due to damping: 0" _
                & vbCrLf & "  Advertised prefixes: 0" & vbCrLf
        End While
        rdr.Close()
        If str_final <> "" Then
            str_final = str_final & ""
        End If
        functo_retBGPneighbordet = str_final
    End Function
    ''' <summary>
    ''' Returns the interface_ip of the first interface of system_device whose next_interface_ip
    ''' equals the peer address, skipping 'UA' addresses. When nothing matches, it returns Nothing,
    ''' which &amp; concatenation treats as empty text.
    ''' </summary>
    Private Function functo_retlocaladdr(ByVal dev_num As Integer, ByVal peeradd As String) As String
        Dim proto_com As OleDbCommand
        Dim returnval As String
        proto_com = New OleDbCommand("select interface_details_pmt.interface_ip,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_ip<> 'UA' and interface_details_pmt.next_interface_ip=?", con)
        proto_com.Parameters.AddWithValue("?", system_device)
        proto_com.Parameters.AddWithValue("?", peeradd)
        Dim rdr As OleDbDataReader = proto_com.ExecuteReader()
        If rdr.HasRows Then
            rdr.Read()
            returnval = rdr(0)
        End If
        rdr.Close()
        Return returnval
    End Function
    ''' <summary>
    ''' Same lookup as the address helper, but returns the interface name; the caller appends ".0"
    ''' to it when printing.
    ''' </summary>
    Private Function functo_retlocalint(ByVal dev_num As Integer, ByVal peeradd As String) As String
        Dim proto_com As OleDbCommand
        Dim returnval As String
        proto_com = New OleDbCommand("select interface_details_pmt.interface_name,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_name<> 'UA' and interface_details_pmt.next_interface_ip=?", con)
        proto_com.Parameters.AddWithValue("?", system_device)
        proto_com.Parameters.AddWithValue("?", peeradd)
        Dim rdr As OleDbDataReader = proto_com.ExecuteReader()
        If rdr.HasRows Then
            rdr.Read()
            returnval = rdr(0)
        End If
        rdr.Close()
        Return returnval
    End Function

    ''' <summary>
    ''' Builds a summary: a header with the group and peer totals, then one padded row per neighbor,
    ''' with NA in the counter columns.
    ''' </summary>
    Private Function functo_retBGPsummarydet() As String
        Dim str_final As String
        Dim rdr As OleDbDataReader
        Dim proto_com As OleDbCommand
        proto_com = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        proto_com.Parameters.AddWithValue("?", system_device)
        rdr = proto_com.ExecuteReader()
        rdr.Read()
        Dim int_dev_num, i_tot_group, i_tot_peer As Integer
        int_dev_num = rdr("dev_num")
        rdr.Close()
        i_tot_group = functo_rettotalgroups(int_dev_num)
        i_tot_peer = functo_rettotalpeers(int_dev_num)
        str_final = "Groups: " & i_tot_group & " Peers: " & i_tot_peer & " Down peers: NA" & vbCrLf _
                        & "Table Tot Paths Act Paths Suppressed History Samp State Pending" & vbCrLf _
                        & "inet. 0 0 0 0 0 0"
        str_final = str_final & vbCrLf & "peer              AS     InPkt  OutPkt  OutQ  Flaps  "
        proto_com = New OleDbCommand("select peer_as,peer_address from BGP_negdetails_pmt where dev_num=" & int_dev_num, con)
        rdr = proto_com.ExecuteReader()
        Dim i_peer_add As String
        Dim i_peer_as As Long
        While rdr.Read()
            i_peer_as = rdr(0)

            i_peer_add = rdr(1)

            str_final = str_final & vbCrLf & rdr(1) & Space(18 - Len(i_peer_add)) & i_peer_as & Space(7 - Len(CStr(i_peer_as))) & "NA     " & "NA      " & "NA    " & "NA"
        End While
        rdr.Close()
        ' str_final always holds the header at this point, so the footer line is always appended.
        If str_final <> "" Then
            str_final = str_final & vbCrLf & "Output omitted for brevity"
        End If

        Return str_final
    End Function

    ''' <summary>
    ''' Builds group detail: one block per distinct group row with its type, local AS, hold time,
    ''' peer count and peer addresses. It then adds a totals footer with the group, peer, external
    ''' and internal counts.
    ''' </summary>
    Private Function functo_retBGPgroupdet() As String
        Dim str_final As String = ""
        Dim rdr As OleDbDataReader
        Dim proto_com As OleDbCommand
        Dim int_dev_num As Integer
        Dim local_as As Long
        proto_com = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        proto_com.Parameters.AddWithValue("?", system_device)
        rdr = proto_com.ExecuteReader()
        rdr.Read()
        int_dev_num = rdr("dev_num")
        rdr.Close()
        local_as = functoret_localas(int_dev_num)
        'Summary information
        Dim i_tot_group, i_tot_peer, i_tot_inetern, i_tot_external, i_rows As Integer
        i_tot_group = functo_rettotalgroups(int_dev_num)
        i_tot_peer = functo_rettotalpeers(int_dev_num)
        i_tot_inetern = functo_rettotalinternalneg(int_dev_num)
        i_tot_external = functo_rettotalexternalneg(int_dev_num)

        ' DISTINCT applies to the whole selected triple, not only to group_name. A group whose
        ' rows differ in type or hold time is therefore printed once per combination, and its
        ' peers are listed each time.
        proto_com = New OleDbCommand("select distinct(group_name),type_name,hold_time from BGP_negdetails_pmt where dev_num=" & int_dev_num & " and group_name<>'UA' and type_name<>'UA'", con)
        rdr = proto_com.ExecuteReader()
        Dim i_group_name, i_type_name As String
        Dim i_hold_time As Long
        While rdr.Read()
            i_group_name = rdr(0)
            i_type_name = rdr(1)
            i_hold_time = rdr(2)
            If i_hold_time = 0 Then
                i_hold_time = 90
            End If
            ' The count excludes 'UA' peer addresses, and the same number is printed as both Total
            ' peers and Established. The address list read below does not filter out 'UA'.
            proto_com = New OleDbCommand("select count(peer_address) from BGP_negdetails_pmt where dev_num=" & int_dev_num & " and group_name=? and peer_address <>'UA'", con)
            proto_com.Parameters.AddWithValue("?", i_group_name)
            Dim rdr_count As OleDbDataReader = proto_com.ExecuteReader()
            If rdr_count.HasRows Then
                rdr_count.Read()
                i_rows = rdr_count(0)
            End If
            rdr_count.Close()
            str_final = str_final & vbCrLf & "Group Type: " & i_type_name & " Local AS: " & local_as & vbCrLf & _
                "Name: " & i_group_name & " Index: 0 Flags: NA" & vbCrLf & _
                "Holdtime: " & i_hold_time & vbCrLf & _
                "Total peers: " & i_rows & " Established: " & i_rows
            ' rdr_count is reused for the address list, after the count reader was closed above.
            proto_com = New OleDbCommand("select peer_address from BGP_negdetails_pmt where dev_num=" & int_dev_num & " and group_name=?", con)
            proto_com.Parameters.AddWithValue("?", i_group_name)
            rdr_count = proto_com.ExecuteReader()
            While rdr_count.Read()
                str_final = str_final & vbCrLf & rdr_count(0)
            End While
            rdr_count.Close()
        End While
        rdr.Close()
        ' The footer is added only when at least one group block was written; otherwise the result
        ' stays empty.
        If str_final <> "" Then
            str_final = str_final & vbCrLf & "inet. 0: 0/0/0/0" & vbCrLf & "Groups: " & i_tot_group & _
                " Peers: " & i_tot_peer & " External: " & i_tot_external & _
                " Internal: " & i_tot_inetern & " Down peers: 0  Flaps: 0" & vbCrLf & _
                "Table Tot Paths Act Paths Suppressed History Damp State Pending" & vbCrLf & _
                "inet. 0 0 0 0 0 0"
        End If
        Return str_final
    End Function
    ''' <summary>
    ''' Returns as_number from the first BGP_details_pmt row for dev_num, or 0 when the device has
    ''' no row.
    ''' </summary>
    Private Function functoret_localas(ByVal dev_num As Integer) As Long
        Dim proto_com As OleDbCommand
        Dim returnval As Long
        proto_com = New OleDbCommand("select as_number from BGP_details_pmt where dev_num=" & dev_num, con)
        Dim rdr_carry As OleDbDataReader = proto_com.ExecuteReader()
        If rdr_carry.HasRows Then
            rdr_carry.Read()
            returnval = rdr_carry("as_number")
        End If
        rdr_carry.Close()
        Return returnval
    End Function
    ''' <summary>
    ''' Counts distinct non-'UA' group names by stepping through the rows. Unlike the group detail
    ''' query, it does not split groups by type or hold time.
    ''' </summary>
    Private Function functo_rettotalgroups(ByVal dev_num As Integer) As Integer
        Dim i_tot_groups As Integer = 0
        Dim proto_com As OleDbCommand
        Dim rdr_count As OleDbDataReader
        proto_com = New OleDbCommand("select distinct group_name from BGP_negdetails_pmt where dev_num=" & dev_num & " and group_name<>'UA'", con)
        rdr_count = proto_com.ExecuteReader()
        While (rdr_count.Read)
            i_tot_groups = i_tot_groups + 1
        End While
        functo_rettotalgroups = i_tot_groups
        rdr_count.Close()
    End Function
    ''' <summary>
    ''' COUNT always returns one row, so the result is that count: peers whose address is not 'UA'.
    ''' </summary>
    Private Function functo_rettotalpeers(ByVal dev_num As Integer) As Integer
        Dim proto_com As OleDbCommand
        Dim returnval As Integer
        proto_com = New OleDbCommand("select count(peer_address) from BGP_negdetails_pmt where dev_num=" & dev_num & " and peer_address<>'UA'", con)
        Dim rdr_groudet As OleDbDataReader = proto_com.ExecuteReader()
        If rdr_groudet.HasRows Then
            rdr_groudet.Read()
            returnval = rdr_groudet(0)
        End If
        rdr_groudet.Close()
        Return returnval
    End Function
    ''' <summary>
    ''' Counts every neighbor row whose type_name is exactly 'internal', regardless of its peer
    ''' address.
    ''' </summary>
    Private Function functo_rettotalinternalneg(ByVal dev_num As Integer) As Integer
        Dim proto_com As OleDbCommand
        Dim returnval As Integer
        proto_com = New OleDbCommand("select count(*) from BGP_negdetails_pmt where dev_num=" & dev_num & " and type_name='internal'", con)
        Dim rdr_groudet As OleDbDataReader = proto_com.ExecuteReader()
        If rdr_groudet.HasRows Then
            rdr_groudet.Read()
            returnval = rdr_groudet(0)
        End If
        rdr_groudet.Close()
        Return returnval
    End Function
    ''' <summary>
    ''' Counts every neighbor row whose type_name is exactly 'external', regardless of its peer
    ''' address.
    ''' </summary>
    Private Function functo_rettotalexternalneg(ByVal dev_num As Integer) As Integer
        Dim proto_com As OleDbCommand
        Dim returnval As Integer
        proto_com = New OleDbCommand("select count(*) from BGP_negdetails_pmt where dev_num=" & dev_num & " and type_name='external'", con)
        Dim rdr_groudet As OleDbDataReader = proto_com.ExecuteReader()
        If rdr_groudet.HasRows Then
            rdr_groudet.Read()
            returnval = rdr_groudet(0)
        End If
        rdr_groudet.Close()
        Return returnval
    End Function


End Class
