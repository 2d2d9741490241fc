' Handles router configuration commands by turning parsed command tokens and shared form state
' into changes in an OLE DB database. It covers hostnames, IPv4 and IPv6 interface addresses,
' static routes, BGP settings and neighbor groups, and clearing BGP and firewall filter tables.
' Nearly every method first resolves the current device name in system_device to a dev_num through
' dev_names, then reads or writes the tables suffixed _temp; the clear routines also delete from
' those suffixed _pmt. Several methods read tokens straight from the shared commands array, and
' the IPv6 routines rely on shared fields such as stripvaddr, prflen and strentaddr, so those must
' be filled before the calls. cmd_status carries rejection messages back to the caller.
Imports System.IO

Imports AxAcroPDFLib
Imports System.Data.OleDb

Imports System.Security.Cryptography
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renames the current device to tmpdevmap in user_System_devices_map, where row 1 holds the
    ''' names compared with tmpdevmap and row 0 is compared with system_device. The first loop
    ''' rejects the name if another device's column already carries it. Otherwise the second loop
    ''' finds the column whose name equals user_device and replaces it.
    ''' </summary>
    Private Sub condto_assignhostname(ByVal tmpdevmap As String)
        Dim tmpcounter As Integer = 0
        Dim strdevupdate As String
        Do

            ' A match on the device's own column is not a conflict, so assigning the name the
            ' device already has falls through to the rename loop.
            If user_System_devices_map(1, tmpcounter) = tmpdevmap And user_System_devices_map(0, tmpcounter) <> system_device Then
                cmd_status = "Hostname already assigned"

                Dim tmpcopybufstring As String = ""
                Dim strfilename As String
                strfilename = App_path() & "\jconfig_buf.jcf"

                If File.Exists(strfilename) Then
                    Dim objReader As New StreamReader(strfilename)
                    Do While objReader.Peek() <> -1
                        tmpcopybufstring = tmpcopybufstring & objReader.ReadLine() & vbNewLine
                    Loop
                    objReader.Close()
                End If
                Dim fileconftmp As String
                fileconftmp = App_path() & "\jconfig_tmp.jcf"
                If File.Exists(strfilename) Then
                    Dim strmwrite As New StreamWriter(strfilename)
                    strmwrite.Write(tmpcopybufstring)
                    strmwrite.Close()
                End If
                Dim strfiletmpname As String

                strfiletmpname = App_path() & "\jconfig_tmp1.jcf"
                If File.Exists(strfilename) Then
                    Dim strmwrite As New StreamWriter(strfilename)
                    strmwrite.Write(tmpcopybufstring)
                    strmwrite.Close()
                End If

                ' statementpathcheck is set False only on this rejection path, and the map and
                ' prompt are left untouched; the success path below never changes
                ' statementpathcheck.
                statementpathcheck = False
                Return
            End If
            ' The body runs for tmpcounter 0, 1 and 2, so exactly three columns are checked for a
            ' conflicting name.
            tmpcounter = tmpcounter + 1
        Loop While tmpcounter <= 2

        Dim i As Integer = 0

        Do
            ' Only the first column whose name equals user_device is renamed (Exit Do); if no
            ' column matches, nothing changes and no status is set.
            If user_System_devices_map(1, i) = user_device Then
                user_System_devices_map(1, i) = tmpdevmap
                ' user_device is refreshed from the map so later commands see the new name.
                user_device = user_System_devices_map(1, i)
                ' During a telnet session user_host and cli_prompt are not rebuilt; otherwise, for
                ' a new name R2, user_host becomes "user@R2" and cli_prompt is that text followed
                ' by prompt.
                If telnet_session = False Then

                    user_host = "user@" & user_device
                    cli_prompt = user_host & prompt

                End If

                Exit Do
            End If
            i = i + 1
        Loop While (i <= 2)

    End Sub

    Sub staticroute_add(ByVal dest_ip As String, ByVal nexthop_ip As String)
        Dim split_str() As String
        split_str = Split(dest_ip, "/")
        dest_ip = split_str(0)
        Dim dest_mask As String
        dest_mask = split_str(1)


        Dim cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))

        ' Read() is called without checking its result, so if system_device matches no dev_names
        ' row, reading dev_num throws; most methods below use the same lookup.
        Dim data_reader = cmd_obj.ExecuteReader
        data_reader.Read()

        Dim dev_num As Integer = data_reader.Item("dev_num")
        data_reader.Close()

        Dim tmpquery As String
        ' config_modified is set before the insert, so it is already True if the insert throws.
        config_modified = True
        ' dev_num is an Integer from the database and is concatenated into the SQL, while the text
        ' values go through positional "?" parameters that OLE DB binds in the order they are
        ' added.
        cmd_obj = New OleDb.OleDbCommand("INSERT INTO static_routes_temp (dest_ip,dest_mask,nexthop_ip,dev_num) VALUES (?,?,?," & dev_num & ")", con)
        cmd_obj.Parameters.AddWithValue("?", If(dest_ip, ""))
        cmd_obj.Parameters.AddWithValue("?", If(dest_mask, ""))
        cmd_obj.Parameters.AddWithValue("?", If(nexthop_ip, ""))
        cmd_obj.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' IPv6 form of staticroute_add, writing to the same static_routes_temp table. The destination
    ''' address and prefix length come from the shared fields stripvaddr and prflen, which must
    ''' already hold them. Only the next hop is passed in, and it goes through formatipv6add before
    ''' storage.
    ''' </summary>
    Private Sub ipv6staticroute_add(ByVal nexthop_ip As String)
        nexthop_ip = formatipv6add(nexthop_ip)
        Dim tmpdestmask As String = prflen
        Dim cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))

        Dim data_reader = cmd_obj.ExecuteReader
        data_reader.Read()

        Dim dev_num As Integer = data_reader.Item("dev_num")
        data_reader.Close()

        Dim tmpquery As String

        config_modified = True
        cmd_obj = New OleDb.OleDbCommand("INSERT INTO static_routes_temp (dest_ip,dest_mask,nexthop_ip,dev_num) VALUES (?,?,?," & dev_num & ")", con)
        cmd_obj.Parameters.AddWithValue("?", If(stripvaddr, ""))
        cmd_obj.Parameters.AddWithValue("?", If(tmpdestmask, ""))
        cmd_obj.Parameters.AddWithValue("?", If(nexthop_ip, ""))
        cmd_obj.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Sets one BGP attribute for the current device in BGP_details_temp. It updates the device's
    ''' existing row or inserts a new one: tmpstr "router-id" writes router_id and
    ''' "autonomous-system" writes as_number. Any other tmpstr changes nothing. An insert fills only
    ''' the named column plus dev_num.
    ''' </summary>
    Private Sub BGP_table_add(ByVal tmpstr As String, ByVal tmpstrvalue As Object)

        Dim cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
        Dim data_reader = cmd_obj.ExecuteReader

        data_reader.Read()
        Dim tmpdev_num As Integer
        tmpdev_num = data_reader.Item(0)
        data_reader.Close()

        cmd_obj = New OleDb.OleDbCommand("select * from BGP_details_temp where dev_num=" & tmpdev_num, con)
        data_reader = cmd_obj.ExecuteReader
        ' Only the presence of a row decides update versus insert; the values read are not used.
        If data_reader.HasRows Then
            data_reader.Read()
            If tmpstr = "router-id" Then
                cmd_obj = New OleDb.OleDbCommand("update BGP_details_temp set router_id=? where dev_num=" & tmpdev_num, con)
                ' tmpstrvalue is an Object, so a Nothing value is replaced with an empty string
                ' before binding.
                cmd_obj.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                cmd_obj.ExecuteNonQuery()
            ElseIf tmpstr = "autonomous-system" Then
                cmd_obj = New OleDb.OleDbCommand("update BGP_details_temp set as_number=? where dev_num=" & tmpdev_num, con)
                cmd_obj.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                cmd_obj.ExecuteNonQuery()
            End If
        Else
            If tmpstr = "router-id" Then
                cmd_obj = New OleDb.OleDbCommand("insert into BGP_details_temp(router_id,dev_num) values(?," & tmpdev_num & ")", con)
                cmd_obj.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                cmd_obj.ExecuteNonQuery()
            ElseIf tmpstr = "autonomous-system" Then
                cmd_obj = New OleDb.OleDbCommand("insert into BGP_details_temp(as_number,dev_num) values(?," & tmpdev_num & ")", con)
                cmd_obj.Parameters.AddWithValue("?", If(tmpstrvalue, ""))
                cmd_obj.ExecuteNonQuery()

            End If

        End If
        data_reader.Close()

    End Sub
    ''' <summary>
    ''' Applies a "group" statement from commands to BGP_negdetails_temp for the current device:
    ''' commands(3) is the group name, commands(4) the keyword and commands(5) its value. It acts
    ''' only when BGP_details_temp has a row for the device with a nonzero as_number, so the local
    ''' AS must be set through BGP_table_add first.
    ''' </summary>
    Private Sub BGP_table_addneighborinfo()
        Dim cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
        Dim data_reader = cmd_obj.ExecuteReader
        data_reader.Read()
        Dim tmpdev_num As Integer
        tmpdev_num = data_reader.Item(0)
        data_reader.Close()
        ' The as_number<>0 filter enforces that order; a row holding only a router ID does not
        ' qualify.
        cmd_obj = New OleDb.OleDbCommand("select * from BGP_details_temp where dev_num=" & tmpdev_num & " and as_number<>0", con)
        data_reader = cmd_obj.ExecuteReader
        Dim tmpasnumid As Long

        If data_reader.HasRows Then
            data_reader.Read()
            ' Column 0 of the select * row is the value passed on to insert_peerasto_bgptable.
            tmpasnumid = data_reader.Item(0)
            ' Branches are tested in order and at most one runs; a statement whose commands(2) is
            ' not "group", or whose keyword matches none of them, is ignored without a status
            ' message.
            If commands(2) = "group" And commands(4) = "type" Then
                ' type and hold-time check first and then update, so repeating type for group G1
                ' overwrites type_name in the existing G1 rows instead of adding another.
                If checkfor_groupnameexists(commands(3), tmpdev_num) = False Then
                    cmd_obj = New OleDb.OleDbCommand("insert into BGP_negdetails_temp(group_name,type_name,dev_num) values(?,?," & tmpdev_num & ")", con)
                    cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
                    cmd_obj.Parameters.AddWithValue("?", If(commands(5), ""))
                    cmd_obj.ExecuteNonQuery()
                Else
                    cmd_obj = New OleDb.OleDbCommand("update BGP_negdetails_temp set type_name=? where group_name=? and dev_num=" & tmpdev_num, con)
                    cmd_obj.Parameters.AddWithValue("?", If(commands(5), ""))
                    cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
                    cmd_obj.ExecuteNonQuery()
                End If
            ElseIf commands(2) = "group" And commands(4) = "peer-as" Then
                insert_peerasto_bgptable(tmpasnumid)
            ElseIf commands(2) = "group" And commands(4) = "neighbor" And commands(6) = "" Then
                cmd_obj = New OleDb.OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_address,dev_num) values(?,?," & tmpdev_num & ")", con)
                cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
                cmd_obj.Parameters.AddWithValue("?", If(commands(5), ""))
                cmd_obj.ExecuteNonQuery()
            ElseIf commands(2) = "group" And commands(4) = "hold-time" Then
                If checkfor_groupnameexists(commands(3), tmpdev_num) = False Then
                    cmd_obj = New OleDb.OleDbCommand("insert into BGP_negdetails_temp(group_name,hold_time,dev_num) values(?,?," & tmpdev_num & ")", con)
                    cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
                    cmd_obj.Parameters.AddWithValue("?", If(commands(5), ""))
                    cmd_obj.ExecuteNonQuery()
                Else
                    cmd_obj = New OleDb.OleDbCommand("update BGP_negdetails_temp set hold_time=? where group_name=? and dev_num=" & tmpdev_num, con)
                    cmd_obj.Parameters.AddWithValue("?", If(commands(5), ""))
                    cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
                    cmd_obj.ExecuteNonQuery()
                End If
            ElseIf commands(2) = "group" And commands(4) = "neighbor" And commands(6) = "peer-as" Then
                cmd_obj = New OleDb.OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_address,peer_as,dev_num) values(?,?,?," & tmpdev_num & ")", con)
                cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
                cmd_obj.Parameters.AddWithValue("?", If(commands(5), ""))
                cmd_obj.Parameters.AddWithValue("?", If(commands(7), ""))
                cmd_obj.ExecuteNonQuery()

            End If
        Else
            ' Without a configured local AS, a statement that has a keyword in commands(4) is
            ' rejected with this status; one with an empty commands(4) returns with no message.
            If commands(4) <> "" Then
                cmd_status = "Configure local autonomous system (AS) number of the router"
                data_reader.Close()
                Return
            End If

        End If
        data_reader.Close()


    End Sub
    ''' <summary>
    ''' Returns True when BGP_negdetails_temp already has any row for this group name on device
    ''' dev_num, including rows created by neighbor statements.
    ''' </summary>
    Private Function checkfor_groupnameexists(ByVal tmpgrpname As String, ByVal dev_num As Integer) As Boolean
        Dim cmd_obj = New OleDb.OleDbCommand("select * from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(tmpgrpname, ""))
        Dim data_reader = cmd_obj.ExecuteReader

        If data_reader.HasRows Then
            data_reader.Read()
            checkfor_groupnameexists = True
        Else
            checkfor_groupnameexists = False
        End If
        data_reader.Close()

    End Function
    ''' <summary>
    ''' Records the peer AS from commands(5) against group commands(3): it updates peer_as in that
    ''' group's existing rows or inserts a new row. It resolves dev_num itself instead of taking it
    ''' from the caller.
    ''' </summary>
    Private Sub insert_peerasto_bgptable(ByVal local_asnum As Long)
        Dim tmptypename As String
        Dim tmpdev_num As Integer
        Dim cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
        Dim data_reader = cmd_obj.ExecuteReader
        data_reader.Read()
        tmpdev_num = data_reader.Item(0)
        data_reader.Close()

        tmptypename = functo_ret_typename(tmpdev_num)
        ' The Integer conversion makes a non-numeric peer AS throw InvalidCastException before any
        ' write, although the value stored below is the original string commands(5).
        Dim tmppeeras As Integer = commands(5)
        If checkfor_groupnameexists(commands(3), tmpdev_num) = False Then
            cmd_obj = New OleDb.OleDbCommand("insert into BGP_negdetails_temp(group_name,peer_as,dev_num) values(?,?," & tmpdev_num & ")", con)
            cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
            cmd_obj.Parameters.AddWithValue("?", If(commands(5), ""))
            cmd_obj.ExecuteNonQuery()
        Else
            cmd_obj = New OleDb.OleDbCommand("update BGP_negdetails_temp set peer_as=? where group_name=? and dev_num=" & tmpdev_num, con)
            cmd_obj.Parameters.AddWithValue("?", If(commands(5), ""))
            cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
            cmd_obj.ExecuteNonQuery()


        End If
    End Sub
    ''' <summary>
    ''' Clears BGP state for the current device in both the _temp and _pmt tables. commands(2)
    ''' "table" removes BGP_details rows, "neighbor" removes BGP_negdetails rows, and any other
    ''' value deletes nothing. config_stmt.txt is rewritten in every case.
    ''' </summary>
    Private Sub procto_clearbgptable()

        Dim f As Integer
        ' FreeFile supplies an unused file number for the FileOpen, PrintLine and FileClose calls
        ' at the end.
        f = FreeFile()


        Dim cmd_obj As OleDb.OleDbCommand
        Dim data_reader As OleDb.OleDbDataReader
        Dim tmpdev_num As Integer
        cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
        data_reader = cmd_obj.ExecuteReader
        data_reader.Read()
        tmpdev_num = data_reader.Item(0)
        data_reader.Close()
        If commands(2) = "table" Then

            cmd_obj = New OleDb.OleDbCommand("delete * from BGP_details_temp where dev_num=" & tmpdev_num, con)
            cmd_obj.ExecuteNonQuery()

            cmd_obj = New OleDb.OleDbCommand("delete * from BGP_details_pmt where dev_num=" & tmpdev_num, con)
            cmd_obj.ExecuteNonQuery()
        ElseIf commands(2) = "neighbor" Then
            cmd_obj = New OleDb.OleDbCommand("delete * from BGP_negdetails_pmt where dev_num=" & tmpdev_num, con)
            cmd_obj.ExecuteNonQuery()

            cmd_obj = New OleDb.OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & tmpdev_num, con)
            cmd_obj.ExecuteNonQuery()

        End If

        ' OpenMode.Output creates or truncates config_stmt.txt in the application folder, so
        ' afterwards it holds just one empty line, whichever branch ran.
        FileOpen(f, App_path() & "\" & "config_stmt.txt", OpenMode.Output)
        PrintLine(f, "")
        FileClose(f)

    End Sub
    ''' <summary>
    ''' Deletes the firewall filter named in commands(3) for the current device. Its rules go from
    ''' ACL_pmt and ACL_temp, and every binding in ACLfilterinout_pmt and ACLfilterinout_temp whose
    ''' filter_input or filter_output names it goes too.
    ''' </summary>
    Private Sub procto_clear_firewalltable()
        Dim cmd_obj As OleDb.OleDbCommand
        Dim data_reader As OleDb.OleDbDataReader
        Dim strfiltername As String
        Dim tmpdev_num As Integer
        strfiltername = commands(3)
        cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
        data_reader = cmd_obj.ExecuteReader
        ' Unlike the other lookups, this one checks HasRows; with no matching device tmpdev_num
        ' stays 0, so the deletes target ref 0.
        If data_reader.HasRows Then

            data_reader.Read()
            tmpdev_num = data_reader.Item(0)


        End If
        data_reader.Close()

        cmd_obj = New OleDb.OleDbCommand("delete * from ACL_pmt where ref=" & tmpdev_num & " and filter_name=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(strfiltername, ""))
        cmd_obj.ExecuteNonQuery()


        cmd_obj = New OleDb.OleDbCommand("delete * from ACL_temp where ref=" & tmpdev_num & " and filter_name=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(strfiltername, ""))
        cmd_obj.ExecuteNonQuery()

        ' Input and output bindings are removed by separate statements, so a row naming the filter
        ' in either column is deleted; a row naming it in both is removed by the first statement.
        cmd_obj = New OleDb.OleDbCommand("delete * from ACLfilterinout_pmt where ref=" & tmpdev_num & " and filter_input=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(strfiltername, ""))
        cmd_obj.ExecuteNonQuery()

        cmd_obj = New OleDb.OleDbCommand("delete * from ACLfilterinout_pmt where ref=" & tmpdev_num & " and filter_output=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(strfiltername, ""))
        cmd_obj.ExecuteNonQuery()

        cmd_obj = New OleDb.OleDbCommand("delete * from ACLfilterinout_temp where ref=" & tmpdev_num & " and filter_input=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(strfiltername, ""))
        cmd_obj.ExecuteNonQuery()

        cmd_obj = New OleDb.OleDbCommand("delete * from ACLfilterinout_temp where ref=" & tmpdev_num & " and filter_output=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(strfiltername, ""))
        cmd_obj.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Returns type_name from the first row found for group commands(3) on device dev_num, or an
    ''' empty string when the group has no row. The group name comes from the shared commands array,
    ''' not from a parameter.
    ''' </summary>
    Private Function functo_ret_typename(ByVal dev_num As Integer) As String
        Dim cmd_obj = New OleDb.OleDbCommand("select type_name from BGP_negdetails_temp where dev_num=" & dev_num & " and group_name=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(commands(3), ""))
        Dim data_reader = cmd_obj.ExecuteReader
        If data_reader.HasRows Then
            data_reader.Read()
            functo_ret_typename = data_reader.Item(0)
        Else
            functo_ret_typename = ""
        End If
        data_reader.Close()


    End Function
    Sub ip_add(ByVal interf_name As String, ByVal ip_add As String)
        'add ip address
        Dim strsys_device As String

        Dim strdevName As String
        Dim intglobal_vlanid As Integer
        Dim dev_num As Integer


        Dim i As Integer
        i = InStr(ip_add, ":")
        If i > 0 Then
            ipv6add_add(interf_name, stripvaddr)
        Else


            Dim split_str() As String
            split_str = Split(ip_add, "/")
            Dim ipaddr As String
            Dim maskaddr As String
            ipaddr = split_str(0)
            maskaddr = split_str(1)

            Dim cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
            cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
            Dim data_reader = cmd_obj.ExecuteReader

            data_reader.Read()
            dev_num = data_reader.Item(0)

            data_reader.Close()
            ' The address is rejected when any other interface, on this or another device, already
            ' holds it. The current interface's own row is excluded, so re-entering its address
            ' succeeds.
            cmd_obj = New OleDb.OleDbCommand("select * from interface_details_temp where interface_ip = ? and (interface_name <> ? or dev_num <> " & dev_num & ") ", con)
            cmd_obj.Parameters.AddWithValue("?", If(ipaddr, ""))
            cmd_obj.Parameters.AddWithValue("?", If(interf_name, ""))
            data_reader = cmd_obj.ExecuteReader
            If data_reader.HasRows Then

                data_reader.Read()
                ' On rejection nothing is written and config_modified is not set.
                cmd_status = "This Address has already been assigned,please Choose another address"
                data_reader.Close()
            Else
                data_reader.Close()
                config_modified = True
                cmd_obj = New OleDb.OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ? ,interface_mask  = ? where interface_name = ? and dev_num = " & dev_num, con)
                cmd_obj.Parameters.AddWithValue("?", If(ipaddr, ""))
                cmd_obj.Parameters.AddWithValue("?", If(maskaddr, ""))
                cmd_obj.Parameters.AddWithValue("?", If(interf_name, ""))
                cmd_obj.ExecuteNonQuery()


                ' Rows on other devices that name this device and interface as their next hop
                ' receive the new address and mask too, so both ends of the link carry it.
                cmd_obj = New OleDb.OleDbCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ,next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", con)
                cmd_obj.Parameters.AddWithValue("?", If(ipaddr, ""))
                cmd_obj.Parameters.AddWithValue("?", If(maskaddr, ""))
                cmd_obj.Parameters.AddWithValue("?", If(interf_name, ""))
                cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
                cmd_obj.ExecuteNonQuery()

                ' Runs on every accepted IPv4 assignment and gives this interface a new MAC in
                ' Router_macaddr.
                update_dhcptable_deviceipaddress(ipaddr, maskaddr, interf_name)
                ' For a vlan statement, updatevlan_dettable runs after the interface rows have
                ' been updated.
                If commands(1) = "vlan" Then


                    updatevlan_dettable()
                End If

                ' For lo0 a further row is inserted after the update, with the text 'UA' in each
                ' neighbour column and 'd' as protocol, so each lo0 assignment adds another row.
                ' True is concatenated into the SQL as literal text.
                If interf_name = "lo0" Then
                    cmd_obj = New OleDb.OleDbCommand("insert into interface_details_temp(interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,interface_group,interface_protocol,dev_num) values (?,?," & True & ",?,'UA','UA','UA','UA','UA','d'," & dev_num & ")", con)
                    cmd_obj.Parameters.AddWithValue("?", If(interf_name, ""))
                    cmd_obj.Parameters.AddWithValue("?", If(ipaddr, ""))
                    cmd_obj.Parameters.AddWithValue("?", If(maskaddr, ""))
                    cmd_obj.ExecuteNonQuery()

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives interface interf_name on the current device a new MAC address in Router_macaddr: the
    ''' fixed text "00A0.c914." followed by whatever CreateMacAddr returns. Router_macaddr is the
    ''' only table written.
    ''' </summary>
    Private Sub update_dhcptable_deviceipaddress(ByVal stripadd As String, ByVal strmaskadd As String, ByVal interf_name As String)
        Dim strmacaddr As String
        Dim cmd_obj As OleDb.OleDbCommand
        strmacaddr = "00A0.c914."
        strmacaddr = strmacaddr & CreateMacAddr()
        cmd_obj = New OleDb.OleDbCommand("update Router_macaddr set mac_addr=? where int_name=? and devname=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(strmacaddr, ""))
        cmd_obj.Parameters.AddWithValue("?", If(interf_name, ""))
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
        cmd_obj.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Sets an IPv6 address on interf_name in IPV6_Info_temp for the current device, then calls the
    ''' link-local and save routines. The count of colon-separated groups picks the case. Four
    ''' groups get an eui_format suffix generated here, and eight groups are stored whole after a
    ''' duplicate check. Any other count skips the table update but still reaches the two calls at
    ''' the end.
    ''' </summary>
    Private Sub ipv6add_add(ByVal interf_name As String, ByVal ip_add As String)


        Dim tmpsplitadd() As String


        Dim tmpintfid As String = ""
        Dim strdevName As String = ""
        Dim strhopIp As String = ""
        Dim strhopint As String = ""
        Dim dev_num As Integer
        Dim strmacaddr As String
        Dim i As Integer

        i = 0
        Dim boolflagvalue As Boolean
        ' A fresh MAC is built on every call and stored with the address in the update below.
        strmacaddr = "00A0.c914."
        strmacaddr = strmacaddr & CreateMacAddr()

        Dim cmd_obj As OleDb.OleDbCommand
        Dim data_reader As OleDb.OleDbDataReader
        'Check whether the address is a global/EUI format address or a Interface-ID.
        cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
        data_reader = cmd_obj.ExecuteReader
        data_reader.Read()
        dev_num = data_reader.Item(0)
        data_reader.Close()


        tmpsplitadd = Split(ip_add, ":")
        Dim tmpipfulladdress As String = ""
        ' With four groups, the suffix index is one more than the largest int_index in the whole
        ' table, not just this device, or 1 when no row has an address other than 'UA'. With a
        ' maximum of 9 the index is 10, formatted X4 as "000A", so "2001:db8:0:1" becomes
        ' "2001:db8:0:1:0000:FEFF:FE00:000A".
        If UBound(tmpsplitadd) > 0 And UBound(tmpsplitadd) = 3 Then
            cmd_obj = New OleDb.OleDbCommand("select count(int_index) from IPV6_Info_temp where ip_fulladd<>'UA'", con)
            data_reader = cmd_obj.ExecuteReader
            data_reader.Read()
            i = data_reader.Item(0)
            If i <> 0 Then

                cmd_obj = New OleDb.OleDbCommand("select max(int_index) from IPV6_Info_temp", con)
                data_reader.Close()
                data_reader = cmd_obj.ExecuteReader
                data_reader.Read()
                i = data_reader.Item(0)
                i = i + 1
            Else
                i = i + 1
            End If
            ip_add = ip_add & ":0000:FEFF:FE00:" & i.ToString("X4")
            tmpipfulladdress = "0000:FEFF:FE00:" & i.ToString("X4")
            data_reader.Close()
            boolflagvalue = True
        ElseIf UBound(tmpsplitadd) > 0 And UBound(tmpsplitadd) = 7 Then
            tmpipfulladdress = "UA"
            cmd_obj = New OleDb.OleDbCommand("select ip_fulladd from IPV6_Info_temp  where ip_fulladd = ? and (int_name <> ? or ref <> " & dev_num & ") ", con)
            cmd_obj.Parameters.AddWithValue("?", If(ip_add, ""))
            cmd_obj.Parameters.AddWithValue("?", If(interf_name, ""))
            data_reader = cmd_obj.ExecuteReader
            If data_reader.HasRows Then
                data_reader.Read()
                cmd_status = "This Address has already been assigned,please Choose another address"
                data_reader.Close()
                Return

            End If
            data_reader.Close()
            boolflagvalue = False
        End If
        ' tmpipfulladdress is still empty only when neither case matched, and then IPV6_Info_temp
        ' is left unchanged.
        If tmpipfulladdress <> "" Then
            ' prflen, i and boolflagvalue are concatenated into the SQL, with prflen quoted as
            ' text; strentaddr comes from shared state.
            cmd_obj = New OleDb.OleDbCommand("update IPV6_Info_temp set ip_fulladd=?, subnet_mask='" & prflen & "', interface_id=?, int_index=" & i & ",mac_addr=?, ip_entadd =?, eui_format=" & boolflagvalue & " where ref= " & dev_num & " and int_name = ?", con)
            cmd_obj.Parameters.AddWithValue("?", If(ip_add, ""))
            cmd_obj.Parameters.AddWithValue("?", If(tmpipfulladdress, ""))
            cmd_obj.Parameters.AddWithValue("?", If(strmacaddr, ""))
            cmd_obj.Parameters.AddWithValue("?", If(strentaddr, ""))
            cmd_obj.Parameters.AddWithValue("?", If(interf_name, ""))
            cmd_obj.ExecuteNonQuery()
            ' After this interface's row is updated, the neighbour named in next_hop_dev and
            ' next_hop_intname gets this address and prflen as its next_hopip and next_hopmask.
            cmd_obj = New OleDb.OleDbCommand("SELECT next_hop_dev,next_hop_intname from IPV6_Info_temp  where int_name = ? and ref = " & dev_num & "   ", con)
            cmd_obj.Parameters.AddWithValue("?", If(interf_name, ""))
            data_reader = cmd_obj.ExecuteReader
            If data_reader.HasRows Then
                data_reader.Read()
                strhopIp = data_reader.Item(0)
                strhopint = data_reader.Item(1)
            End If
            data_reader.Close()
            If strhopIp <> "" And strhopIp <> "UA" Then
                cmd_obj = New OleDb.OleDbCommand("SELECT * from dev_names where dev_name = ? ", con)
                cmd_obj.Parameters.AddWithValue("?", If(strhopIp, ""))
                data_reader = cmd_obj.ExecuteReader
                data_reader.Read()
                ' dev_num is reused here for the neighbour device, so from this point it no longer
                ' identifies the current device.
                dev_num = data_reader.Item(0)
                If strhopint <> "" And strhopint <> "UA" Then
                    cmd_obj = New OleDb.OleDbCommand("update IPV6_Info_temp set next_hopip=?,next_hopmask='" & prflen & "' where int_name =? and ref =" & dev_num, con)
                    cmd_obj.Parameters.AddWithValue("?", If(ip_add, ""))
                    cmd_obj.Parameters.AddWithValue("?", If(strhopint, ""))
                    cmd_obj.ExecuteNonQuery()

                End If


            End If
            data_reader.Close()
        End If
        ' Both calls run for either address form and also when no case matched; in that last case
        ' boolflagvalue is False, because it was never assigned.
        updateipv6_linklocaladdr(interf_name)
        saveipv6det_toconffile(interf_name, boolflagvalue)

    End Sub
    ''' <summary>
    ''' Builds the indented inet6 family block for interface strintname from IPV6_Info_pmt rather
    ''' than the _temp table. It returns an empty string when no row exists or the stored address is
    ''' 'UA'. The local stripvaddr hides the shared field of the same name, so the shared field is
    ''' not changed here.
    ''' </summary>
    Private Function fetchipv6add(ByVal strintname As String) As String
        Dim cmd_obj As OleDb.OleDbCommand
        Dim data_reader As OleDb.OleDbDataReader
        Dim dev_num As Integer
        Dim strconfigstr As String = ""
        Dim stripvaddr As String = ""
        Dim strprflen As String = ""

        cmd_obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_obj.Parameters.AddWithValue("?", If(system_device, ""))
        data_reader = cmd_obj.ExecuteReader
        data_reader.Read()
        dev_num = data_reader.Item(0)
        data_reader.Close()
        cmd_obj = New OleDb.OleDbCommand("select ip_fulladd,subnet_mask,eui_format from IPV6_Info_pmt where ref=" & dev_num & " and int_name=?", con)
        cmd_obj.Parameters.AddWithValue("?", If(strintname, ""))
        data_reader = cmd_obj.ExecuteReader
        If data_reader.HasRows Then
            data_reader.Read()
            stripvaddr = data_reader.Item(0)
            strprflen = data_reader.Item(1)
            Dim boolflagvalue As Boolean = data_reader.Item(2)
            ' With eui_format set, address 2001:db8:0:1:0000:FEFF:FE00:000A and prefix 64 yield
            ' the line "address = 2001:db8:0:1:0000:FEFF:FE00:000A/64 {", then "eui-64", then two
            ' closing braces. The lines are indented 20, 25 and 30 spaces by nesting level.
            If boolflagvalue = True Then
                If stripvaddr <> "UA" Then
                    strconfigstr = Space(20) & "family inet6 {" & vbNewLine & Space(25) & "address = " & stripvaddr & "/" & strprflen & " {" & vbNewLine & Space(30) & "eui-64" & vbNewLine & Space(25) & "}" & vbNewLine & Space(20) & "}"

                End If

            Else
                If stripvaddr <> "UA" Then
                    ' Without eui_format, address and prefix sit on one line inside the family
                    ' block with no nested braces.
                    strconfigstr = Space(20) & "family inet6 {" & vbNewLine & Space(25) & "address = " & stripvaddr & "/" & strprflen & vbNewLine & Space(20) & "}"

                End If

            End If

        End If
        data_reader.Close()
        Return strconfigstr
    End Function

End Class
