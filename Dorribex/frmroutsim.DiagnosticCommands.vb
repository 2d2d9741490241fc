' Turns simulated router commands into configuration text and database rows, and runs the ping,
' traceroute and telnet checks for the current simulated device. The config builders look up the
' device number from system_device, read that device's rows from the temporary OleDb tables, and
' build brace-nested text indented in steps of five spaces. That text is then either written to
' config_stmt.txt under App_path, replacing what was there, or returned to the caller. The
' diagnostic methods pick a target from the parsed commands array and the ping_host and ipv6ping
' flags, try each candidate address with the route helpers, then set cmd_status and, on success,
' start tmrPingDisplay. All of them share form-level state: the open connection con,
' system_device, commands, des_ip, cmd_status and the display counters.
Imports System.Data.OleDb

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "Service Config module"

    ''' <summary>
    ''' Writes a complete IPv4 interfaces block for one interface: the interface address, then its
    ''' input and output filter names. Opening the file in Output mode replaces its contents. If no
    ''' filter row matches, CONF_STMT stays empty and the file gets only a line break.
    ''' </summary>
    Private Sub save_aclappliedinterface_tofile(ByVal tmpintname As String)
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim lflen As Integer
        Dim add As String
        Dim CONF_STMT As String
        Dim inname As String
        Dim outname As String
        Dim devnumber As Integer
        add = ""
        CONF_STMT = ""
        inname = ""
        outname = ""


        ' FreeFile reserves an unused file number, which FileOpen, PrintLine and FileClose below
        ' reuse.
        lflen = FreeFile()
        devnumber = function_toretdevicenumber(system_device)

        ' The device number is concatenated into the SQL while the interface name is bound to the
        ' positional "?". OleDb matches parameters by order, not by name. Appending "" turns a
        ' Nothing name into an empty string.
        cmd = New OleDbCommand("select interface_ip from interface_details_temp where interface_name=? and dev_num=" & devnumber & "", con)
        cmd.Parameters.AddWithValue("@interface_name", tmpintname & "")
        rs = cmd.ExecuteReader()
        ' Only the first matching row is read. With no row, add keeps "" and falls through to the
        ' check below.
        If rs.HasRows Then
            rs.Read()
            add = CStr(rs(0))
        End If
        rs.Close()
        ' Both an empty address and the stored "UA" value are written as "unassigned".
        If add = "" Or add = "UA" Then

            add = "unassigned"

        End If

        'fetching the input name and output name and address from the table to be transferred to program file
        cmd = New OleDbCommand("select * from ACLfilterinout_temp where ref=" & devnumber & " and int_name=?", con)
        ' Same positional binding: the single "?" takes the interface name.
        cmd.Parameters.AddWithValue("@int_name", tmpintname & "")
        rs = cmd.ExecuteReader()
        ' Each row rebuilds CONF_STMT from scratch, so when several rows match, only the last
        ' row's names reach the file.
        Do While rs.Read()

            ' Columns are read by ordinal from select *: ordinal 1 is the input filter and ordinal
            ' 2 the output filter, so this depends on the table's column order. A DBNull or empty
            ' value becomes "unassigned".
            inname = IIf(IsDBNull(rs(1)) = True, "", rs(1)) 'the rs(1)value is not null and blank
            If inname = "" Then
                inname = "unassigned"

            End If
            outname = IIf(IsDBNull(rs(2)) = True, "", rs(2))
            If outname = "" Then
                outname = "unassigned"


            End If


            ' Each nesting level adds five spaces. For example, interface ge-0/0/0 with input f1,
            ' no output and no address gives "input f1;" and "output unassigned;" at 30 spaces and
            ' "address unassigned;" at 25, each inside its closing braces.
            CONF_STMT = Space(5) & "interfaces {" & vbNewLine & Space(10) & tmpintname & " {" & vbNewLine & Space(15) & "unit 0 {" & vbNewLine & Space(20) & "family inet {" & vbNewLine & Space(25) & "filter {" & vbNewLine & Space(30) & "input " & inname & ";" & vbNewLine & Space(30) & "output " & outname & ";" & vbNewLine & Space(25) & "}" & vbNewLine & Space(25) & "address " & add & ";" & vbNewLine & Space(20) & "}" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        Loop
        rs.Close()


        'writing to the file
        FileOpen(lflen, App_path() & "\config_stmt.txt", OpenMode.Output)
        ' PrintLine adds a line break after the whole block.
        PrintLine(lflen, CONF_STMT)
        ' Closing frees the file number for the next FreeFile call and flushes the text to disk.
        FileClose(lflen)
    End Sub

    ''' <summary>
    ''' Returns only the filter sub-block, indented 25 spaces, so a caller can embed it inside a
    ''' larger interfaces block. It runs the same query as the method above but reads no address and
    ''' writes no file. It returns "" when no row matches.
    ''' </summary>
    Private Function fetch_firewalllfilter_interfacedet(ByVal tmpintname As String) As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim CONF_STMT As String
        Dim inname As String
        Dim outname As String
        Dim devnumber As Integer
        outname = ""
        inname = ""
        CONF_STMT = ""
        devnumber = function_toretdevicenumber(system_device)
        'fetching the input name and output name from the table
        cmd = New OleDbCommand("select * from ACLfilterinout_temp where ref=" & devnumber & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", tmpintname & "")
        rs = cmd.ExecuteReader()
        Do While rs.Read()

            ' Ordinal 1 holds the input filter; DBNull or empty becomes "unassigned".
            inname = IIf(IsDBNull(rs(1)) = True, "", rs(1)) 'the rs(1)value is not null and blank
            If inname = "" Then
                inname = "unassigned"

            End If
            outname = IIf(IsDBNull(rs(2)) = True, "", rs(2))
            If outname = "" Then
                outname = "unassigned"
            End If


            ' As above, the last matching row wins.
            CONF_STMT = Space(25) & "filter {" & vbNewLine & Space(30) & "input " & inname & ";" & vbNewLine & Space(30) & "output " & outname & ";" & vbNewLine & Space(25) & "}"
        Loop
        rs.Close()

        Return CONF_STMT

    End Function
    ''' <summary>
    ''' Builds one filter term. Each non-empty match condition is added to termstr. The first
    ''' condition gets its 30-space indent from the template below, and each later one is joined
    ''' with a line break plus 30 spaces so all of them line up.
    ''' </summary>
    Private Function functoret_termdetails(ByVal ter_name As String, ByVal sadr As String, ByVal smask As String, ByVal dadr As String, ByVal dmask As String, ByVal prot As String, ByVal porttype As String, ByVal thenaction As String) As String
        Dim term_str As String
        Dim termstr As String
        Dim thn As String
        term_str = ""
        termstr = ""
        thn = ""

        ' The mask is appended after "/" exactly as given.
        If sadr <> "" Then
            termstr = "source-address " & sadr & "/" & smask & ";"

        End If
        If dadr <> "" Then
            If termstr <> "" Then
                termstr = termstr & vbNewLine & Space(30) & "destination-address " & dadr & "/" & dmask & ";"

            Else
                termstr = "destination-address " & dadr & "/" & dmask & ";"
            End If

        End If
        ' The order of conditions is fixed: source, destination, protocol, port.
        If prot <> "" Then
            If termstr <> "" Then
                termstr = termstr & vbNewLine & Space(30) & "Protocol " & prot & ";"
            Else
                termstr = "Protocol " & prot & ";"
            End If

        End If
        If porttype <> "" Then
            If termstr <> "" Then
                termstr = termstr & vbNewLine & Space(30) & "Port " & porttype & ";"
            Else
                termstr = "Port " & porttype & ";"
            End If

        End If

        ' "ac" maps to accept, "rej" to reject, and an empty action to accept. Any other value
        ' leaves thn empty, so the then block holds a blank line.
        If thenaction <> "" Then
            If thenaction = "ac" Then
                thn = "accept;"
            ElseIf thenaction = "rej" Then
                thn = "reject;"
            End If
        Else
            thn = "accept;"
        End If
        If termstr <> "" Then
            term_str = Space(20) & "term " & ter_name & " {" & vbNewLine & Space(25) & "from {" & vbNewLine & Space(30) & termstr & vbNewLine & Space(25) & "}" & vbNewLine & Space(25) & "then {" & vbNewLine & Space(30) & thn & vbNewLine & Space(25) & "}" & vbNewLine & Space(20) & "}"
        Else
            term_str = Space(20) & "term " & ter_name & " {" & vbNewLine & Space(25) & "then {" & vbNewLine & Space(30) & thn & vbNewLine & Space(25) & "}" & vbNewLine & Space(20) & "}"

        End If

        Return term_str
    End Function

    ''' <summary>
    ''' Writes an IPv6 interfaces block for one interface, using the form-level stripvaddr and
    ''' prflen, so the caller must set both first. It replaces the contents of config_stmt.txt.
    ''' </summary>
    Private Sub saveipv6det_toconffile(ByVal interf_name As String, ByVal blneui As Boolean)

        Dim CONF_STMT As String
        Dim lflen As Integer

        Dim homean As String
        CONF_STMT = ""
        lflen = FreeFile()
        ' When blneui is True, the address gets its own brace block holding "eui-64;". Otherwise
        ' it is a single line ending in ";".
        If blneui Then
            homean = "eui-64;"
        Else
            homean = ""

        End If

        ' homean depends only on blneui, so this If/ElseIf pair always picks exactly one of the
        ' two layouts.
        If homean <> "" Then
            CONF_STMT = Space(5) & "interfaces {" & vbNewLine & Space(10) & interf_name & " {" & vbNewLine & Space(15) & "unit 0 {" & vbNewLine & Space(20) & "family inet6 {" & vbNewLine & Space(25) & "address " & " " & stripvaddr & "/" & prflen & " {" & vbNewLine & Space(30) & homean & vbNewLine & Space(25) & "}" & vbNewLine & Space(20) & "}" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf homean = "" Then
            ' "address " followed by " " leaves two spaces before the address in both layouts.
            CONF_STMT = Space(5) & "interfaces {" & vbNewLine & Space(10) & interf_name & " {" & vbNewLine & Space(15) & "unit 0 {" & vbNewLine & Space(20) & "family inet6 {" & vbNewLine & Space(25) & "address " & " " & stripvaddr & "/" & prflen & ";" & vbNewLine & Space(20) & "}" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        End If


        'writing to the file
        FileOpen(lflen, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(lflen, CONF_STMT)
        FileClose(lflen)

    End Sub

    ''' <summary>
    ''' Gives an interface the next generated link-local address and marks it IPv6-enabled. The
    ''' device number comes from a LIKE match on system_device, taking the first row returned.
    ''' </summary>
    Private Sub updateipv6_linklocaladdr(ByVal interf_name As String)
        Dim tmp_fe_00_hex As String

        Dim cnt_fe8080 As Integer
        Dim devnumberr As Integer
        Dim sqlcmd As OleDbCommand
        Dim rs As OleDbDataReader

        sqlcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        sqlcmd.Parameters.AddWithValue("@dev_name", system_device & "")
        rs = sqlcmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()

            ' If no device row matches, devnumberr stays 0 and the update below filters on ref=0.
            devnumberr = rs(0)
        End If
        rs.Close()

        ' The count covers every device in the table, not just this one, and excludes rows still
        ' holding "UA". That way each new address takes the next suffix in the whole table.
        sqlcmd = New OleDbCommand("select count(link_localaddr) from IPV6_Info_temp where link_localaddr<>'UA'", con)
        rs = sqlcmd.ExecuteReader()
        rs.Read()
        cnt_fe8080 = rs(0)
        rs.Close()
        ' Both branches add one, so the suffix is always the count plus one: the first address
        ' gets 0001.
        If cnt_fe8080 <> 0 Then
            cnt_fe8080 = cnt_fe8080 + 1
        Else
            cnt_fe8080 = cnt_fe8080 + 1
        End If
        ' X4 formats the value as at least four uppercase hex digits. For example, 10 existing
        ' addresses give 11, which gives "FE80:0000:0000:0000:0000:FEFF:FE00:000B". Values above
        ' 65535 produce more than four digits.
        tmp_fe_00_hex = "FE80:0000:0000:0000:0000:FEFF:FE00:" & cnt_fe8080.ToString("X4")
        ' Only hex digits and colons are concatenated here; the interface name is bound to the
        ' "?".
        sqlcmd = New OleDbCommand("update IPV6_Info_temp set ipv6_enable=1 , link_localaddr='" & tmp_fe_00_hex & "' where int_name=? and ref=" & devnumberr & "", con)
        sqlcmd.Parameters.AddWithValue("@int_name", interf_name & "")
        'executing the query
        sqlcmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Resolves the ping target and tries to reach it. In host mode, the typed name is mapped to a
    ''' device, its IPv4 addresses are tried, and if it has none its IPv6 addresses are tried.
    ''' Otherwise the typed address is pinged directly over IPv4 or IPv6, depending on ipv6ping. The
    ''' outcome goes to cmd_status, and a plain successful ping starts tmrPingDisplay.
    ''' </summary>
    Private Sub condto_check_pingcommand()
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim reach_status As Boolean
        Dim cntr As Integer
        Dim sysdev_name As String
        Dim fin_dev_name As String
        Dim host_ips() As String
        Dim pingcmd As String
        Dim ct As Integer
        ' Reset at entry, so the display flag and the target address never carry over from a
        ' previous command.
        ping_res_display = False
        reach_status = False
        des_ip = ""
        'checking condition for host command
        If ping_host Then 'it is a host
            fin_dev_name = ""

            ' The row count of dev_names sets how many columns of user_System_devices_map are
            ' searched below.
            cmd = New OleDbCommand("select count(dev_name) from dev_names", con)
            rs = cmd.ExecuteReader()
            cntr = 0
            If rs.HasRows Then
                rs.Read()
                cntr = CInt(rs(0))

            End If
            rs.Close()
            ' And does not short-circuit, so commands must have at least three elements here. The
            ' "mpls ip" form also needs a fourth, which holds the target.
            If (commands(1) = "mpls" And commands(2) = "ip") Then
                pingcmd = commands(3)
            Else
                pingcmd = commands(1)
            End If
            For ct = 0 To cntr - 1
                ' Row 1 of the map holds the names users type and row 0 the matching system device
                ' names. The first match wins.
                If user_System_devices_map(1, ct) = pingcmd Then
                    sysdev_name = user_System_devices_map(0, ct)
                    fin_dev_name = sysdev_name
                    Exit For
                End If

            Next ct

            If fin_dev_name <> "" Then
                host_ips = find_host_ips(fin_dev_name)
                ' Index 0 of the returned array is never tried. UBound above 0 means there is at
                ' least one address from index 1.
                If UBound(host_ips) > 0 Then 'It has IPs
                    For ct = 1 To UBound(host_ips)
                        des_ip = host_ips(ct)
                        'looping through the Host IP addresses
                        reach_status = route_ping()
                        'it establishes the route from pinging host to destination host. Returns bool value
                        If reach_status Then 'exiting the loop if ping is attained to any one of the destination ip address
                            ' Stops at the first reachable address, so des_ip keeps the address
                            ' that succeeded.
                            Exit For
                        End If

                    Next ct
                Else 'check for the IPv6 IP addresses
                    host_ips = find_host_ipv6ips(fin_dev_name)
                    If UBound(host_ips) > 0 Then 'It has IPs
                        ' ipv6ping is set to True here and not cleared anywhere in this method, so
                        ' it stays set for later calls.
                        ipv6ping = True

                        For ct = 1 To UBound(host_ips)

                            des_ip = host_ips(ct)

                            'looping through the Host IP addresses
                            reach_status = route_ping_foripv6()
                            'it establishes the route from pinging host to destination host. Returns bool value
                            If reach_status Then 'exiting the loop if ping is attained to any one of the destination ip address
                                Exit For
                            End If

                        Next ct
                    End If

                End If
            End If

        ElseIf ping_host = False And ipv6ping = False Then
            'checking for the other end device with mpls options
            If (commands(1) = "mpls" And commands(2) = "ip") Then
                des_ip = commands(3)
            Else
                des_ip = commands(1)
            End If
            reach_status = route_ping()
        ElseIf ping_host = False And ipv6ping Then
            des_ip = commands(1)
            ' formatipv6add normalises the typed IPv6 address before route_ping_foripv6 uses it
            ' through des_ip.
            des_ip = formatipv6add(des_ip)


            reach_status = route_ping_foripv6()
        End If

        ' If a host name matched no device, or none of its addresses was reachable, no des_ip may
        ' have been set. The message then falls back to the typed text in commands(1).
        If reach_status = False Then

            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbNewLine & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & vbNewLine & "% Destination unreachable; gateway or host down"
            End If
        Else
            ' Buttons are disabled while the result is shown. The mpls path restores them at once
            ' through enable_controls. The plain ping path returns with them still disabled while
            ' tmrPingDisplay runs.
            Me.cmdsaveconf.Enabled = False
            Me.cmdloadconfig.Enabled = False
            Me.cmdnetwdgm.Enabled = False
            Me.cmdlabmanual.Enabled = False
            If (commands(1) = "mpls" And commands(2) = "ip") Then

                ' An mpls ping needs a route and also needs mplsenabled_forallpaths to return
                ' True; otherwise it reports unreachable.
                If mplsenabled_forallpaths() Then

                    ' Fixed output text: five successes are always reported for the mpls form.
                    cmd_status = "PING " & des_ip & ":  56 data bytes" & vbNewLine & "Sending UDP echo requests for LDP IPv4 prefix, timeout = 2 sec" & vbNewLine & "!!!!!" & vbNewLine & "Success rate = 100% (5/5), round-trip min/avg/max = 4294967295/4/0 ms"
                    enable_controls()
                Else

                    'not established rotues between ips

                    If des_ip <> "" Then
                        cmd_status = "Trying " & des_ip & vbNewLine & "% Destination unreachable; gateway or host down"
                    Else
                        ' When no address was set, the fallback uses commands(3), where the mpls
                        ' form keeps its target.
                        cmd_status = "Trying " & commands(3) & vbNewLine & "% Destination unreachable; gateway or host down"
                    End If

                    enable_controls()

                End If

            Else
                'ip routes found
                cmd_status = "PING " & des_ip & ":  56 data bytes"
                ' The display state is set before the timer is enabled. ping_res_display was
                ' cleared at entry, so it is True only on this path.
                tel_dot_num = 1


                ping_res_display = True
                Me.tmrPingDisplay.Enabled = True

            End If
        End If

    End Sub

    ''' <summary>
    ''' Re-enables the four buttons that a successful ping disables.
    ''' </summary>
    Private Sub enable_controls()
        Me.cmdsaveconf.Enabled = True
        Me.cmdloadconfig.Enabled = True
        Me.cmdnetwdgm.Enabled = True
        Me.cmdlabmanual.Enabled = True
    End Sub

    ''' <summary>
    ''' Resolves the traceroute target the same way as the ping check, but uses route_trace and
    ''' route_trace_foripv6, which take the address as an argument. It writes cmd_status only on
    ''' failure. On success it leaves cmd_status as it was and starts no timer.
    ''' </summary>
    Private Sub condto_check_traceroutecommand()

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim trrstat As Boolean
        Dim cntr As Integer
        Dim sysdev_name As String
        Dim fin_dev_name As String
        Dim host_ips() As String
        Dim hostnamestr As String
        Dim ct As Integer
        trrstat = False
        des_ip = ""
        'checking the command condtion for traceroute for one string
        If ping_host Then
            fin_dev_name = ""

            cmd = New OleDbCommand("select count(dev_name) from dev_names", con)
            rs = cmd.ExecuteReader()
            cntr = 0
            If rs.HasRows Then
                rs.Read()
                cntr = CInt(rs(0))
            End If
            rs.Close()
            ' As in the ping check, the "mpls ip" form takes the target from commands(3) and needs
            ' at least four elements.
            If (commands(1) = "mpls" And commands(2) = "ip") Then
                hostnamestr = commands(3)
            Else
                hostnamestr = commands(1)
            End If
            For ct = 0 To cntr - 1 'to check the host names from dev_names table
                If user_System_devices_map(1, ct) = hostnamestr Then
                    sysdev_name = user_System_devices_map(0, ct)
                    fin_dev_name = sysdev_name
                    Exit For
                End If

            Next ct

            If fin_dev_name <> "" Then
                host_ips = find_host_ips(fin_dev_name)
                ' Index 0 is skipped. A result with only index 0 sends the search to the IPv6
                ' addresses instead.
                If UBound(host_ips) > 0 Then
                    For ct = 1 To UBound(host_ips)
                        des_ip = host_ips(ct)

                        'looping through the Host IP addresses
                        trrstat = route_trace(des_ip)
                        'it establishes the route from pinging host to destination host. Returns bool value
                        If trrstat Then 'exiting the loop if ping is attained to any one of the destination ip address
                            Exit For
                        End If

                    Next ct
                Else
                    host_ips = find_host_ipv6ips(fin_dev_name)
                    If UBound(host_ips) > 0 Then 'It has IPs
                        ' Sets the shared ipv6ping flag without clearing it, exactly like the ping
                        ' check.
                        ipv6ping = True

                        For ct = 1 To UBound(host_ips)

                            des_ip = host_ips(ct)

                            'looping through the Host IP addresses
                            trrstat = route_trace_foripv6(des_ip)
                            'it establishes the route from pinging host to destination host. Returns bool value
                            If trrstat Then 'exiting the loop if ping is attained to any one of the destination ip address
                                Exit For
                            End If

                        Next ct
                    End If
                End If

            End If

        ElseIf ping_host = False And ipv6ping = False Then
            If (commands(1) = "mpls" And commands(2) = "ip") Then
                des_ip = commands(3)

            Else
                des_ip = commands(1)
            End If
            trrstat = route_trace(des_ip)
        ElseIf ping_host = False And ipv6ping Then
            des_ip = commands(1)
            ' The typed IPv6 address is normalised before tracing.
            des_ip = formatipv6add(des_ip)


            trrstat = route_trace_foripv6(des_ip)
        End If

        If trrstat = False Then

            ' Falls back to commands(1) when no address was resolved.
            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbNewLine & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & vbNewLine & "% Destination unreachable; gateway or host down"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Resolves a telnet target. It follows the ping flow but has no mpls form and no IPv6
    ''' fallback. route_telnet always receives the typed name in commands(1), while des_ip holds the
    ''' address being tried. On success it sets up the dot animation state and starts
    ''' tmrPingDisplay.
    ''' </summary>
    Private Sub condto_check_telnetcommand()
        Dim reachstatus As Boolean
        Dim cntr As Integer
        Dim fin_dev_name As String
        Dim host_ips() As String
        Dim ct As Integer

        cntr = 0
        ' Cleared at entry, so the flag is True only after a successful telnet.
        telnet_res_display = False
        des_ip = ""
        'checking command telnets
        If ping_host Then 'if it is a host

            fin_dev_name = ""

            Dim cmd As OleDbCommand = New OleDbCommand("select count(dev_name) from dev_names", con)
            Dim rs As OleDbDataReader = cmd.ExecuteReader()

            If rs.HasRows Then
                rs.Read()
                cntr = CInt(rs(0))
            End If
            rs.Close()

            For ct = 0 To cntr - 1
                ' Only commands(1) is matched against the typed names in row 1 of the map.
                If user_System_devices_map(1, ct) = commands(1) Then
                    Dim devname As String = user_System_devices_map(0, ct)
                    fin_dev_name = devname
                    Exit For
                End If

            Next ct
            'begin pinging

            If fin_dev_name <> "" Then
                host_ips = find_host_ips(fin_dev_name)

                ' When the array holds only index 0, the loop runs zero times and reachstatus
                ' stays False.
                For ct = 1 To UBound(host_ips)

                    des_ip = host_ips(ct)
                    'looping through the Host IP addresses
                    reachstatus = route_telnet(commands(1))
                    'it establishes the route from pinging host to destination host. Returns bool value
                    If reachstatus Then 'exiting the loop if ping is attained to any one of the destination ip address
                        Exit For
                    End If

                Next ct
            End If
        Else 'it is not a host
            des_ip = commands(1) 'the destination ip address
            reachstatus = route_telnet(commands(1)) 'establishing route between the current device to destination device
        End If
        'if route is not established between devices connected


        If reachstatus = False Then

            ' Without a resolved address, the typed target is shown instead.
            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbNewLine & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & vbNewLine & "% Destination unreachable; gateway or host down"
            End If
        Else

            'if reaches display the below message in terminal class
            cmd_status = "Trying " & des_ip
            telnet_res_display = True
            ' tel_dot_num restarts at 0 here, whereas the ping path starts it at 1.
            tel_dot_num = 0

            ' Rnd returns a value in [0, 1), so this gives a whole number from 1 to 5. For
            ' example, Rnd 0.73 gives 4.65, which Int truncates to 4.
            tel_dot_max = Int((5 * Rnd()) + 1)
            Me.tmrPingDisplay.Enabled = True
        End If
    End Sub

#End Region
#Region "Procces to config stmt module"

    ''' <summary>
    ''' Stores one VLAN setting for the current device. commands(1) names the VLAN, commands(2) is
    ''' the keyword and commands(3) the value. For each keyword, a new row is inserted holding only
    ''' that column, or the existing row has that column updated. Afterwards the VLAN details are
    ''' always saved to the file.
    ''' </summary>
    Private Sub procto_insert_vlandet()
        Dim sql_cmd As OleDbCommand
        Dim devicenumber As Integer
        Dim rs As OleDbDataReader
        ' A dev_names row matching system_device must exist, because Read's result is not checked
        ' before rs(0) is read.
        sql_cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        sql_cmd.Parameters.AddWithValue("@dev_name", system_device & "")
        rs = sql_cmd.ExecuteReader()
        rs.Read()
        devicenumber = rs(0)
        rs.Close()

        ' Example: "v10", "vlan-id", "10" inserts a row with name v10 and id 10. A later "v10",
        ' "description", "lab" updates only the description of that row.
        If commands(1) <> "" And commands(2) = "vlan-id" Then 'inserting values into the vlan details temp table according to the commands issued

            If check_vlanname_exists(commands(1)) = False Then
                ' The name and value bind to the two "?" in order, and the device number is
                ' concatenated.
                sql_cmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,vlan_id,dev_ref)values(?,?," & devicenumber & ")", con)
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.Parameters.AddWithValue("@vlan_id", commands(3))
                'executing the insert query
                sql_cmd.ExecuteNonQuery()
            Else
                ' Parameters are added in placeholder order, value first and then name, because
                ' OleDb binds "?" by position.
                sql_cmd = New OleDbCommand("update vlan_details_temp set vlan_id=? where vlan_name=? and dev_ref=" & devicenumber & "", con)
                sql_cmd.Parameters.AddWithValue("@vlan_id", commands(3))
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.ExecuteNonQuery()

            End If

            ' Only a vlan-id change is also passed to insertvlandet_tovstptable.
            insertvlandet_tovstptable()
        ElseIf commands(1) <> "" And commands(2) = "primary-vlan" Then
            If check_vlanname_exists(commands(1)) = False Then

                sql_cmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,primary_vlanname,dev_ref)values(?,?," & devicenumber & ")", con)
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.Parameters.AddWithValue("@primary_vlanname", commands(3))
                'executing the insert query
                sql_cmd.ExecuteNonQuery()

            Else

                ' Same upsert pattern as above: the value binds first, then the name.
                sql_cmd = New OleDbCommand("update vlan_details_temp set primary_vlanname=? where vlan_name=? and dev_ref=" & devicenumber & "", con)
                sql_cmd.Parameters.AddWithValue("@primary_vlanname", commands(3))
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.ExecuteNonQuery()

            End If

        ElseIf commands(1) <> "" And commands(2) = "description" Then
            If check_vlanname_exists(commands(1)) = False Then

                sql_cmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,description,dev_ref)values(?,?," & devicenumber & ")", con)
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.Parameters.AddWithValue("@description", commands(3))
                'executing the insert query
                sql_cmd.ExecuteNonQuery()

            Else

                ' Description follows the same value-then-name binding order.
                sql_cmd = New OleDbCommand("update vlan_details_temp set description=? where vlan_name=? and dev_ref=" & devicenumber & "", con)
                sql_cmd.Parameters.AddWithValue("@description", commands(3))
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.ExecuteNonQuery()

            End If
        ElseIf commands(1) <> "" And commands(2) = "mac-table-aging-time" Then
            If check_vlanname_exists(commands(1)) = False Then

                sql_cmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,mac_table_aging,dev_ref)values(?,?," & devicenumber & ")", con)
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.Parameters.AddWithValue("@mac_table_aging", commands(3))
                'executing the insert query
                sql_cmd.ExecuteNonQuery()

            Else

                ' The aging time is stored exactly as typed in commands(3).
                sql_cmd = New OleDbCommand("update vlan_details_temp set mac_table_aging=? where vlan_name=? and dev_ref=" & devicenumber & "", con)
                sql_cmd.Parameters.AddWithValue("@mac_table_aging", commands(3))
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.ExecuteNonQuery()

            End If

        ElseIf commands(1) <> "" And commands(2) = "l3-interface" Then
            If check_vlanname_exists(commands(1)) = False Then

                sql_cmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,l3interface,dev_ref)values(?,?," & devicenumber & ")", con)
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.Parameters.AddWithValue("@l3interface", commands(3))
                'executing the insert query
                sql_cmd.ExecuteNonQuery()

            Else

                ' The l3-interface value is stored as typed, bound first to match the placeholder
                ' order.
                sql_cmd = New OleDbCommand("update vlan_details_temp set l3interface=? where vlan_name=? and dev_ref=" & devicenumber & "", con)
                sql_cmd.Parameters.AddWithValue("@l3interface", commands(3))
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.ExecuteNonQuery()

            End If
        ElseIf commands(1) <> "" And commands(2) = "vlan-range" Then
            If check_vlanname_exists(commands(1)) = False Then

                sql_cmd = New OleDbCommand("insert into vlan_details_temp(vlan_name,vlan_range,dev_ref)values(?,?," & devicenumber & ")", con)
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.Parameters.AddWithValue("@vlan_range", commands(3))
                'executing the insert query
                sql_cmd.ExecuteNonQuery()

            Else

                ' The vlan-range value is stored as typed.
                sql_cmd = New OleDbCommand("update vlan_details_temp set vlan_range=? where vlan_name=? and dev_ref=" & devicenumber & "", con)
                sql_cmd.Parameters.AddWithValue("@vlan_range", commands(3))
                sql_cmd.Parameters.AddWithValue("@vlan_name", commands(1))
                sql_cmd.ExecuteNonQuery()

            End If

        End If

        ' This runs on every call, including when no keyword matched and nothing was inserted or
        ' updated.
        proctosave_vlandet_tofile() 'saving the entered details  in text file to transfer

    End Sub


#End Region

End Class
