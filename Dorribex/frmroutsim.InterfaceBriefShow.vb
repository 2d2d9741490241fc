' Builds the text that simulated router "show" commands print for the device named in
' system_device: interface brief and terse tables, RIP and RIPng neighbours, OSPF and OSPFv3
' interfaces and neighbours, version, CLI history and CLI settings. Most functions run
' parameterised queries over the shared connection con, join interface_details_pmt or area tables
' to dev_names by device name, and line up columns by padding each field with Space(width -
' Len(field)). Helper functions feed them: the config buffer file supplies speeds, IPv6_Info_pmt
' supplies inet6 lines, and the protocol checks filter rows by interface_protocol. Functions
' return their text, while the Subs assign it straight to cmd_status.
Imports System.Data.OleDb


Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one paragraph per interface of system_device, with name, admin state, link state, a
    ''' fixed link-level line, a type label taken from the name prefix and a speed read from the
    ''' config buffer file. Returns an empty string when the device has no interfaces. devt is set
    ''' only when a prefix matches, so a row that matches nothing keeps the label from the row
    ''' before.
    ''' </summary>
    Private Function functoret_interfacebrief_det() As String
        Dim aa, arrs(), bb, cc As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim path As String
        Dim linktt(), speed, devt, devspeed, interfacetype As String
        Dim st, st1 As String

        st = ""
        st1 = ""
        bb = ""
        cc = ""
        linktt = Nothing
        devt = ""
        speed = ""
        devspeed = ""
        path = ""
        functoret_interfacebrief_det = ""

        cmd = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status" & _
                     " from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num" & _
                     " where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        reader = cmd.ExecuteReader()
        While reader.Read
            aa = reader.Item(0)
            ' The speed comes back as the raw value after "=" in the config file, or as
            ' "unassigned". Any other value gets "bps" appended, so a value X becomes "Xbps".
            devspeed = fndspeedofinterfacetype(aa)

            If devspeed <> "unassigned" Then
                devspeed = devspeed & "bps"
            End If

            ' The prefix is the text before the first hyphen: "so-0/0/0" gives arrs(0) = "so". A
            ' name without a hyphen has UBound 0, and among those only "Ethernet0" gets a label.
            arrs = Split(aa, "-")

            If UBound(arrs) > 0 Then
                arrs(0) = Trim(arrs(0))
                If arrs(0) = "so" Then
                    devt = "SONET"
                    If devspeed <> "unassigned" Then
                        ' SONET cuts the three characters "bps" added above, so the raw configured
                        ' value is shown.
                        devspeed = Microsoft.VisualBasic.Left(devspeed, Len(devspeed) - 3)
                    End If
                ElseIf arrs(0) = "se" Then
                    devt = "SERIAL"
                ElseIf arrs(0) = "t1" Then
                    devt = "T1"
                    ' T1 and E1 show the type name in place of a speed, overriding whatever the
                    ' config file gave.
                    devspeed = "T1"
                ElseIf arrs(0) = "e1" Then
                    devt = "E1"
                    devspeed = "E1"
                ElseIf arrs(0) = "t3" Then
                    devt = "T3"
                ElseIf arrs(0) = "fe" Then
                    devt = "FAST ETHERNET"
                ElseIf arrs(0) = "ge" Then
                    devt = "GIGABIT ETHERNET"
                End If
            ElseIf aa = "Ethernet0" Then
                devt = "ETHERNET"
            End If

            ' int_status is read as a Boolean. True gives "Enabled"/"up" and False gives
            ' "Disabled"/"down".
            If reader.Item(1) = True Then
                bb = "Enabled"
                cc = "up"
            ElseIf reader.Item(1) = False Then
                bb = "Disabled"
                cc = "down"
            End If
            ' Each interface is prefixed by two line breaks, so the result starts with a blank
            ' line. PPP, MTU 4474 and internal clocking are fixed text for every interface.
            st = st & vbCrLf & vbCrLf & "Physical interface: " & aa & ", " & bb & ", Physical link is " & cc & vbCrLf & "Link-level type: PPP, MTU: 4474, Clocking: Internal, " & devt & " mode, Speed: " & devspeed
        End While

        reader.Close()
        Return st
    End Function

    ''' <summary>
    ''' Scans App_path()\jconfig_buf.jcf for a line exactly "Begin &lt;device&gt;". After that it
    ''' looks for a line of ten spaces plus "Begin &lt;interface&gt;", then takes the first later
    ''' line containing "speed". Returns the trimmed text after the first "=", or an empty string
    ''' when nothing matches. The search after the device line runs to the end of the file rather
    ''' than stopping at the device block.
    ''' </summary>
    Private Function fndspeedofinterfacetype(ByVal interfacetype As String) As String
        Dim filenum As Integer, tmpstr As String, speedstr, arr() As String, ee As String
        Dim path As String

        ' FreeFile picks an unused file number, which FileClose below releases. FileOpen in Input
        ' mode raises an error if the file is missing.
        filenum = FreeFile()
        speedstr = ""
        arr = Nothing
        path = App_path() & "\jconfig_buf.jcf"

        FileOpen(filenum, path, OpenMode.Input)

        While Not EOF(filenum)
            tmpstr = LineInput(filenum)
            ' The match is exact and case-sensitive, so trailing spaces or different case on the
            ' device line prevent any match.
            If tmpstr = "Begin " & system_device Then
                ee = system_device
                While Not EOF(filenum)
                    tmpstr = LineInput(filenum)
                    ' ee is cleared once a speed is found, so a later block with the same
                    ' interface name cannot overwrite the first speed.
                    If tmpstr = "          Begin " & interfacetype And ee = system_device Then
                        While Not EOF(filenum)
                            tmpstr = LineInput(filenum)
                            ' InStr is case-sensitive here. The first line containing "speed"
                            ' after the interface header is taken, even if it lies beyond that
                            ' block.
                            If InStr(tmpstr, "speed") > 0 Then
                                speedstr = tmpstr
                                ee = ""
                                Exit While
                            End If
                        End While
                    End If
                End While
            End If
        End While
        FileClose(filenum)

        If speedstr <> "" Then
            ' Example: "speed = 100m" splits into "speed " and " 100m", and the trim gives "100m".
            ' A line with no "=" is returned whole.
            arr = Split(speedstr, "=")
            If UBound(arr) > 0 Then
                speedstr = arr(1)
                speedstr = Trim(speedstr)
            End If
        End If
        Return speedstr
    End Function

    ''' <summary>
    ''' Returns the terse table for every interface of system_device: a header line, then one row
    ''' per interface, each followed by its IPv6 lines when fetch_ipv6add finds any. Row widths are
    ''' 13 for the name, 8 and 7 for the two state columns, and 45 for the IPv4 address. Longer
    ''' fields make the Space count negative, which raises an ArgumentException.
    ''' </summary>
    Private Function functoret_showinterface_tersedet() As String
        Dim linkst, st, protost, interfacebr, locall As String
        Dim protost1, remm, st2 As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim peerinname As String
        Dim intip As String
        Dim fetchipv6add As String
        Dim pv4enabled As Boolean

        st = ""
        linkst = ""
        peerinname = ""
        protost = ""
        protost1 = ""
        interfacebr = ""
        remm = ""

        fetchipv6add = ""
        st = "interface    Admin   Link   Proto    Local                                        Remote"

        cmd = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_ip" & _
                         " from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num" & _
                         " where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)

        reader = cmd.ExecuteReader()
        While reader.Read
            peerinname = reader.Item(0)
            ' One flag drives both state columns: True prints "up" twice and False prints "down"
            ' twice.
            pv4enabled = reader.Item(1)
            intip = reader.Item(2)
            If pv4enabled = True Then
                linkst = "up"
                protost = "up"
            ElseIf pv4enabled = False Then
                linkst = "down"
                protost = "down"
            End If

            ' fetch_ipv6add returns an empty string when the interface has no IPv6 row or its
            ' address is "UA". In that case only the IPv4 row is written.
            fetchipv6add = fetch_ipv6add(peerinname)
            If fetchipv6add <> "" Then
                ' Example: "ge-0/0/1" has 8 characters and gets 5 spaces, so "up" starts at column
                ' 14, under the header's Admin column.
                st = st & vbCrLf & peerinname & Space(13 - Len(peerinname)) & linkst & Space(8 - Len(linkst)) & _
                   protost & Space(7 - Len(protost)) & "inet     " & intip & Space(45 - Len(intip)) & "0/0" & vbCrLf & fetchipv6add
            Else
                st = st & vbCrLf & peerinname & Space(13 - Len(peerinname)) & linkst & Space(8 - Len(linkst)) & _
                    protost & Space(7 - Len(protost)) & "inet     " & intip & Space(45 - Len(intip)) & "0/0"
            End If
        End While
        reader.Close()
        Return st
    End Function

    ''' <summary>
    ''' Same row layout as the all-interfaces terse table, but limited to the one interface named by
    ''' commands(2) on system_device. If no row matches, only the header line is returned.
    ''' </summary>
    Private Function functoret_interface_tersedet() As String
        Dim linkst, st, protost, interfacebr, locall As String
        Dim protost1, remm, st2 As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim peerinname As String
        Dim intip As String
        Dim fetchipv6add As String
        Dim pv4enabled As Boolean

        st = ""
        linkst = ""
        peerinname = ""
        protost = ""
        protost1 = ""
        interfacebr = ""
        remm = ""

        fetchipv6add = ""
        ' The third element of commands is both the query parameter and the printed interface
        ' name, so the name appears exactly as typed.
        peerinname = commands(2)

        st = "interface    Admin   Link   Proto    Local                                        Remote"


        cmd = New OleDbCommand("select interface_details_pmt.int_status,interface_details_pmt.interface_ip" & _
                         " from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num" & _
                         " where dev_names.dev_name=? and interface_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        cmd.Parameters.AddWithValue("@interface_name", peerinname)
        reader = cmd.ExecuteReader()

        While reader.Read
            pv4enabled = reader.Item(0)
            intip = reader.Item(1)
            If pv4enabled = True Then
                linkst = "up"
                protost = "up"
            ElseIf pv4enabled = False Then
                linkst = "down"
                protost = "down"
            End If

            fetchipv6add = fetch_ipv6add(peerinname)
            If fetchipv6add <> "" Then
                st = st & vbCrLf & peerinname & Space(13 - Len(peerinname)) & linkst & Space(8 - Len(linkst)) & _
                   protost & Space(7 - Len(protost)) & "inet     " & intip & Space(45 - Len(intip)) & "0/0" & vbCrLf & fetchipv6add
            Else
                st = st & vbCrLf & peerinname & Space(13 - Len(peerinname)) & linkst & Space(8 - Len(linkst)) & _
                    protost & Space(7 - Len(protost)) & "inet     " & intip & Space(45 - Len(intip)) & "0/0"
            End If
        End While

        reader.Close()
        Return st
    End Function

    ''' <summary>
    ''' Returns the inet6 lines for one interface of system_device, or an empty string when there is
    ''' no IPv6 row or the address is "UA". The first line shows the full address with "/64", and
    ''' the second shows the shortened link-local address under the Local column.
    ''' </summary>
    Private Function fetch_ipv6add(ByVal inname As String) As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim devnum As Integer
        Dim st As String
        Dim fullipv6add, st_uname As String
        Dim ipadd, sn_mask, link_localaddr_mask() As String
        Dim link_localadd_nomask As String

        st = ""
        fullipv6add = ""
        ipadd = ""
        sn_mask = ""
        link_localaddr_mask = Nothing
        link_localadd_nomask = ""

        ' LIKE with no wildcard added acts as equality unless the device name contains % or _. The
        ' device must exist, since Item(0) is read without checking that Read found a row. Only
        ' the first match is used.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        devnum = reader.Item(0)
        reader.Close()

        cmd = New OleDbCommand("select ip_fulladd,subnet_mask,link_localaddr from IPV6_Info_pmt" & _
                             " where ref=? and int_name=?", con)
        cmd.Parameters.AddWithValue("@ref", devnum)
        cmd.Parameters.AddWithValue("@int_name", inname)
        reader = cmd.ExecuteReader()

        ' Only the first IPv6 row for this device and interface is used.
        If reader.HasRows Then
            reader.Read()
            fullipv6add = reader.Item(0)
            sn_mask = reader.Item(1)
            link_localadd_nomask = reader.Item(2)
            If fullipv6add <> "UA" Then
                fullipv6add = fullipv6add & "/64"
                ' The link-local address must hold all eight colon-separated groups. Groups 1 to 3
                ' are replaced by "::", so "fe80:0:0:0:a:b:c:d" becomes "fe80::a:b:c:d". Fewer
                ' groups make the index out of range.
                link_localaddr_mask = Split(link_localadd_nomask, ":")
                link_localadd_nomask = link_localaddr_mask(0) & "::" & link_localaddr_mask(4) & ":" & link_localaddr_mask(5) & ":" & link_localaddr_mask(6) & ":" & link_localaddr_mask(7)
                ' The second line starts at column 38 because 13 + 8 + 7 + 9 ("inet6" plus four
                ' spaces) = 37 spaces of indent.
                st = Space(13) & "up" & Space(8 - Len("up")) & _
                     "up" & Space(7 - Len("up")) & "inet6    " & fullipv6add & vbCrLf & Space(37) & link_localadd_nomask & Space(45 - Len(link_localadd_nomask)) & _
                     "0/0"
            End If
        End If
        reader.Close()
        Return st
    End Function

    ''' <summary>
    ''' Returns the RIP neighbour table: one row for each interface of system_device whose
    ''' interface_protocol is 'r'. The function name serves as the accumulator, so the header is the
    ''' first line of the result.
    ''' </summary>
    Private Function functoret_show_ripneighbourdet() As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim nextt As String
        Dim localt, foulocal, neighbourst, remottype, remot As String
        Dim intstatus As Boolean

        neighbourst = ""
        foulocal = ""
        nextt = ""
        localt = ""
        remot = ""
        remottype = ""

        functoret_show_ripneighbourdet = ""
        functoret_show_ripneighbourdet = "Neighbor    State  Source Address    Destination Address   SendMode   ReceiveMode   InMet"

        cmd = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.interface_name,interface_details_pmt.int_status" & _
                             ",interface_details_pmt.next_interface_ip" & _
                             " from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num" & _
                             " where dev_names.dev_name=? and interface_details_pmt.interface_protocol='r' ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)

        reader = cmd.ExecuteReader()
        While reader.Read
            foulocal = reader.Item(0)
            localt = reader.Item(1)
            nextt = reader.Item(3)
            If nextt = "UA" Then
                remottype = "mcast"
                nextt = "224.0.0.9"
            Else
                remottype = "bcast"
                nextt = reader.Item(3)
            End If

            intstatus = reader.Item(2)
            If intstatus = True Then
                neighbourst = "Up"
            ElseIf intstatus = False Then
                neighbourst = "Dn"
            End If
            ' Columns are padded to 12, 7, 18 and 22 characters. Receive mode "none" and metric
            ' "1" are fixed.
            functoret_show_ripneighbourdet = functoret_show_ripneighbourdet & vbCrLf & localt & _
                                             Space(12 - Len(localt)) & neighbourst & Space(7 - Len(neighbourst)) & foulocal & Space(18 - Len(foulocal)) & nextt & Space(22 - Len(nextt)) & remottype & Space(6) & "none" & Space(10) & "1"
        End While

        reader.Close()
        Return functoret_show_ripneighbourdet
    End Function

    ''' <summary>
    ''' Returns the RIPng neighbour table from every IPv6_Info_pmt row of the device, keeping only
    ''' rows whose interface has protocol "rpng" in interface_details_pmt. State is always "up" and
    ''' send mode "Yes", and the address columns are 42 wide to fit IPv6 addresses.
    ''' </summary>
    Private Function functoret_show_ripneighbourdet_foripv6() As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim nexthopip, localt, neighbourst, remottype, remot, foulocal As String
        Dim devnum As Integer
        Dim check_ripinterface_exist As Boolean

        functoret_show_ripneighbourdet_foripv6 = ""
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        devnum = reader.Item(0)
        reader.Close()

        functoret_show_ripneighbourdet_foripv6 = "Neighbor    State  Source Address" & Space(28) & "Destination Address" & Space(23) & "SendMode   ReceiveMode   InMet"

        cmd = New OleDbCommand("select ip_fulladd,int_name,next_hopip from IPV6_Info_pmt where ref=?", con)
        cmd.Parameters.AddWithValue("@ref", devnum)

        reader = cmd.ExecuteReader()
        While reader.Read
            foulocal = reader.Item(0)
            localt = reader.Item(1)
            nexthopip = reader.Item(2)
            neighbourst = "up"
            remot = "Yes"
            ' The interface name and the device number found above are matched against
            ' interface_details_pmt. The row is printed only when the check returns True.
            check_ripinterface_exist = check_ripprotocol_exists(reader.Item(1), devnum)
            If check_ripinterface_exist = True Then
                functoret_show_ripneighbourdet_foripv6 = functoret_show_ripneighbourdet_foripv6 & vbCrLf & localt & _
                                                 Space(12 - Len(localt)) & neighbourst & Space(7 - Len(neighbourst)) & foulocal & Space(42 - Len(foulocal)) & nexthopip & Space(42 - Len(nexthopip)) & remot & Space(8) & "none" & Space(10) & "1"
            End If
        End While

        reader.Close()
        Return functoret_show_ripneighbourdet_foripv6
    End Function

    ''' <summary>
    ''' Returns True only when the first row for this interface name and device number has
    ''' interface_protocol exactly "rpng". If no row matches, it returns False.
    ''' </summary>
    Private Function check_ripprotocol_exists(ByVal strdevintname As String, ByVal intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim ripstr As String

        ripstr = ""
        check_ripprotocol_exists = False
        cmd = New OleDbCommand("select interface_protocol from interface_details_pmt where interface_name=?" & _
                               " and dev_num=?", con)
        cmd.Parameters.AddWithValue("@interface_name", strdevintname)
        cmd.Parameters.AddWithValue("@dev_num", intdevnum)

        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            ripstr = reader.Item(0)
        End If
        reader.Close()

        If ripstr = "rpng" Then
            check_ripprotocol_exists = True
        End If
    End Function

    ''' <summary>
    ''' Returns the interface_protocol of the first row for this interface name and device number,
    ''' or an empty string when no row matches. Callers compare the result with "o" or "ospf3".
    ''' </summary>
    Private Function check_ospfprotocol_exists(ByVal strdevintname As String, ByVal intdevnum As Integer) As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim ospfstr As String


        ospfstr = ""
        check_ospfprotocol_exists = False
        cmd = New OleDbCommand("select interface_protocol from interface_details_pmt where interface_name=?" & _
                               " and dev_num=?", con)
        cmd.Parameters.AddWithValue("@interface_name", strdevintname)
        cmd.Parameters.AddWithValue("@dev_num", intdevnum)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            ospfstr = reader.Item(0)
        End If
        reader.Close()

        check_ospfprotocol_exists = ospfstr

    End Function

    ''' <summary>
    ''' Returns the OSPF neighbour table. The rows are the interfaces of system_device with protocol
    ''' 'o' and a next-hop IP other than "UA". For each one it finds the device that owns the
    ''' next-hop IP and shows that device's highest assigned interface IP as the neighbour ID. The
    ''' result is returned through the function name, which Visual Basic returns when the function
    ''' ends without a Return.
    ''' </summary>
    Private Function functoret_show_ospfneighbourdet() As String
        Dim cmd As OleDbCommand
        Dim reader, reader2, reader3 As OleDbDataReader
        Dim nexthopinterface As String, nextt As String
        Dim neighbourst, neighbourip As String


        functoret_show_ospfneighbourdet = ""
        nextt = ""
        neighbourst = ""
        neighbourip = ""

        functoret_show_ospfneighbourdet = "Address           Interface   State  ID                Pri  Dead"
        cmd = New OleDbCommand("SELECT [interface_details_pmt].[interface_name], [interface_details_pmt].[next_interface_ip]" & _
                               " FROM interface_details_pmt INNER JOIN dev_names ON [interface_details_pmt].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ?" & _
                               " and [interface_details_pmt].[interface_protocol] = 'o' and [interface_details_pmt].[next_interface_ip] <> 'UA' ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)


        reader = cmd.ExecuteReader()
        ' strth is declared outside the loop, so if a next-hop IP belongs to no 'o' interface, the
        ' row shows the ID from the previous neighbour.
        Dim strth As String = "", neighbourip_parts() As String, nextip_parts() As String, strnext As String, strcurr As String

        While reader.Read
            nexthopinterface = reader.Item(0)
            nextt = reader.Item(1)
            cmd = New OleDbCommand("SELECT interface_protocol,dev_num FROM interface_details_pmt where interface_protocol = 'o' and interface_ip = ? ", con)
            cmd.Parameters.AddWithValue("@interface_ip", nextt)
            ' Only the first interface with protocol 'o' and this IP is used. Its dev_num
            ' identifies the neighbouring device.
            reader2 = cmd.ExecuteReader()
            If reader2.HasRows Then
                reader2.Read()
                ' The first pass seeds strth with the neighbour's first assigned IP. The second
                ' pass compares it against every assigned IP.
                cmd = New OleDbCommand("SELECT interface_ip FROM interface_details_pmt where dev_num = ? and interface_ip <> 'UA' ", con)
                cmd.Parameters.AddWithValue("@dev_num", reader2.Item(1))
                reader3 = cmd.ExecuteReader()

                If reader3.HasRows Then
                    reader3.Read()
                    strth = reader3.Item("interface_ip")
                End If
                reader3.Close()

                cmd = New OleDbCommand("SELECT interface_ip FROM interface_details_pmt where dev_num = ? and interface_ip <> 'UA' ", con)
                cmd.Parameters.AddWithValue("@dev_num", reader2.Item(1))
                reader3 = cmd.ExecuteReader()
                While reader3.Read()

                    neighbourip_parts = Split(strth, ".")
                    nextip_parts = Split(reader3.Item("interface_ip"), ".")
                    If UBound(neighbourip_parts) = 3 And UBound(nextip_parts) = 3 Then
                        strcurr = neighbourip_parts(0).PadLeft(3, "0"c)
                        strnext = nextip_parts(0).PadLeft(3, "0"c)
                        For i As Integer = 1 To 3
                            strcurr = strcurr & "." & neighbourip_parts(i).PadLeft(3, "0"c)
                            strnext = strnext & "." & nextip_parts(i).PadLeft(3, "0"c)
                        Next

                        If strcurr < strnext Then
                            strth = reader3.Item("interface_ip")
                        End If
                    End If


                End While
                reader3.Close()
            End If

            reader2.Close()

            ' Address is padded to 18 and the interface name to 12. State "Full", priority 125 and
            ' dead time 37 are fixed text.
            functoret_show_ospfneighbourdet = functoret_show_ospfneighbourdet & vbCrLf & nextt & Space(18 - Len(nextt)) & nexthopinterface & Space(12 - Len(nexthopinterface)) & "Full " & Space(2) & strth & Space(18 - Len(strth)) & "125  37"
        End While
        reader.Close()
    End Function

    ''' <summary>
    ''' Returns the OSPF interface table. It joins area_pmt to ospf_interfaces_pmt on area_index =
    ''' ref for system_device, and keeps rows whose interface has protocol "o" in
    ''' interface_details_pmt. The result is returned through the function name.
    ''' </summary>
    Private Function functoret_show_ospfinterface() As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim devnum, areanum As Integer
        Dim ospfprotocol As String
        Dim ospfintname As String, lenofareanum As Integer


        functoret_show_ospfinterface = ""
        ospfprotocol = ""
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        devnum = reader.Item(0)
        reader.Close()

        cmd = New OleDbCommand("SELECT area_pmt.area_num, ospf_interfaces_pmt.interface_name FROM (area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref) INNER JOIN dev_names ON area_pmt.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        reader = cmd.ExecuteReader()
        functoret_show_ospfinterface = "Interface   State     Area            DR ID     BDR ID    Nbrs"
        While reader.Read()
            ospfprotocol = check_ospfprotocol_exists(reader.Item(1), devnum)
            areanum = reader.Item(0)
            ' The area is printed as "0.0.0." followed by area_num. The padding keeps that column
            ' 16 wide: area 5 gives a 7-character value plus Space(16 - 7) = 9 spaces.
            lenofareanum = Len(CStr(areanum))

            If ospfprotocol = "o" Then
                functoret_show_ospfinterface = functoret_show_ospfinterface & vbCrLf & reader.Item(1) & Space(12 - Len(reader.Item(1))) & _
                                               "PtToPt" & Space(10 - Len("PtToPt")) & "0.0.0." & reader.Item(0) & Space(16 - (6 + lenofareanum)) & "0.0.0.0" & Space(3) & "0.0.0.0" & Space(3) & "1"
            End If
        End While
        reader.Close()
    End Function

    ''' <summary>
    ''' Same table and area formatting as the OSPF interface listing, but it keeps only interfaces
    ''' whose interface_protocol is "ospf3".
    ''' </summary>
    Private Function functoret_show_ospf3interface() As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim devnum, areanum As Integer
        Dim ospfprotocol As String
        Dim ospfintname As String, lenofareanum As Integer


        functoret_show_ospf3interface = ""
        ospfprotocol = ""
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        devnum = reader.Item(0)
        reader.Close()

        cmd = New OleDbCommand("SELECT area_pmt.area_num, ospf_interfaces_pmt.interface_name FROM (area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref) INNER JOIN dev_names ON area_pmt.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        reader = cmd.ExecuteReader()
        functoret_show_ospf3interface = "Interface   State     Area            DR ID     BDR ID    Nbrs"

        While reader.Read()
            ospfprotocol = check_ospfprotocol_exists(reader.Item(1), devnum)
            areanum = reader.Item(0)
            lenofareanum = Len(CStr(areanum))

            If ospfprotocol = "ospf3" Then
                functoret_show_ospf3interface = functoret_show_ospf3interface & vbCrLf & reader.Item(1) & Space(12 - Len(reader.Item(1))) & _
                                               "PtToPt" & Space(10 - Len("PtToPt")) & "0.0.0." & reader.Item(0) & Space(16 - (6 + lenofareanum)) & "0.0.0.0" & Space(3) & "0.0.0.0" & Space(3) & "1"
            End If
        End While
        reader.Close()
    End Function

    ''' <summary>
    ''' Puts the device name and device_cat into cmd_status, followed by a fixed list of software
    ''' package lines.
    ''' </summary>
    Private Sub procto_showversion_brief()
        cmd_status = "System " & system_device & vbCrLf & "model: " & device_cat & _
                    vbCrLf & "JUNOS Base OS boot [13.3R1]" & _
                    vbCrLf & "JUNOS Base OS Software Suite [13.3R1]" & _
                    vbCrLf & "JUNOS Kernel Software Suite  [13.3R1]" & _
                    vbCrLf & "JUNOS Packet Forwarding Engine Support [13.3R1]" & _
                    vbCrLf & "JUNOS Routing Software Suite [13.3R1]" & _
                    vbCrLf & "JUNOS Online Documentation   [13.3R1]" & _
                    vbCrLf & "JUNOS Crypto Software Suite  [13.3R1]"

    End Sub

    ''' <summary>
    ''' cmdhis and cmdhis_time are parallel arrays: entry i prints as "time -- command" on its own
    ''' line, starting with index 0. cmdhis_time needs an entry for every index of cmdhis.
    ''' </summary>
    Private Sub procto_showcli_history()
        Dim i As Integer
        cmd_status = cmdhis_time(0) & " -- " & cmdhis(0)
        For i = 1 To UBound(cmdhis)
            cmd_status = cmd_status & vbCrLf & cmdhis_time(i) & " -- " & cmdhis(i)
        Next
    End Sub

    ''' <summary>
    ''' Sets cmd_status to fixed CLI settings text, which no state in this class changes.
    ''' </summary>
    Private Sub procto_showcli_foswitch()
        cmd_status = "CLI idle-timeout disabled" & vbCrLf & "CLI restart-on-upgrade set to on" & vbCrLf & "CLI screen-length set to 47" & _
        vbCrLf & "CLI screen-width set to 132" & vbCrLf & "CLI terminal is 'vt100'" & vbCrLf & "CLI is operating in enhanced mode" & _
        vbCrLf & "CLI timestamp disabled" & vbCrLf & "CLI working directory is '/var/home/regress'"
    End Sub

End Class
