' Stores DHCP pool settings for the current device and hands out pool addresses to client
' interfaces, with all state kept in tables on the shared OLE DB connection `con`. The input comes
' from the parsed `commands` array and `system_device`, and the outcome is reported through
' `cmd_status`. `update_dhcp_table` upserts one pool field at a time into `DHCP_Details_temp`,
' keyed by the subnet text in `commands(4)`. `proctogenerate_ipaddressfor_client` then finds a
' connected device whose pool has both range ends set, runs the configuration checks and picks the
' first unused address. It writes that address to both ends of the link and passes it to
' `update_dhcp_ipforpc`. Interface disabling and hold-time saving also write to these tables and
' to a text file.
Imports System.Security.Cryptography

Imports System.Data.OleDb
Imports System.Math

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles one pool option per call: `commands(4)` is the pool subnet, `commands(5)` selects
    ''' the field, and the value is in `commands(6)` (or in `commands(7)` for address ranges, where
    ''' `commands(6)` is "low" or "high"). Each branch updates the existing row for this device and
    ''' subnet, or inserts a new row that holds only that one field.
    ''' </summary>
    Private Sub update_dhcp_table()

        Dim cmd As OleDbCommand
        ' `system_device` must match a `dev_names` row; `Read` is called once and `reader(0)` is
        ' used without checking that a row came back.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim reader As OleDbDataReader
        reader = cmd.ExecuteReader
        reader.Read()
        Dim devnum As Integer
        devnum = (reader(0))
        reader.Close()
        ' The branches are tried in order, so a `commands(5)` value that matches none of the
        ' option keywords falls through to the security-zone test at the end.
        If commands(5) = "address-range" And commands(6) = "low" Then
            If checksubnet(commands(4), commands(7)) = False Then
                cmd_status = "Low address range and dhcp subnet are not in same subnet"
                Exit Sub
            Else
                ' The existence check matches on `devname`, while the update below matches on
                ' `ref`. Both point at the same device, so the pair behaves as an upsert.
                If dhcp_subnet_exists() = True Then
                    ' Parameters are positional in OLE DB, so the value `?` is bound before the
                    ' subnet `?`, matching their order in the SQL.
                    cmd = New OleDbCommand("update DHCP_Details_temp set ipaddrange_low=? where ref=" & devnum & " and dhcp_subnet=?", con)
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", commands(4))
                    cmd.ExecuteNonQuery()
                Else
                    ' A new row gets `ref` from the device number and `devname` from
                    ' `system_device`, so later lookups by either column find it.
                    cmd = New OleDbCommand("insert into DHCP_Details_temp(dhcp_subnet,ipaddrange_low,ref,devname) values(?,?," & devnum & ",?)", con)
                    cmd.Parameters.AddWithValue("?", commands(4))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()
                End If
            End If
        ElseIf commands(5) = "address-range" And commands(6) = "high" Then
            If checksubnet(commands(4), commands(7)) = False Then
                cmd_status = "high address range and dhcp subnet are not in same subnet"
                Exit Sub
            Else
                If dhcp_subnet_exists() = True Then
                    cmd = New OleDbCommand("update DHCP_Details_temp set ipaddrange_high=? where ref=" & devnum & " and dhcp_subnet=?", con)
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", commands(4))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into DHCP_Details_temp(dhcp_subnet,ipaddrange_high,ref,devname) values(?,?," & devnum & ",?)", con)
                    cmd.Parameters.AddWithValue("?", commands(4))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()
                End If
            End If
        ElseIf commands(5) = "domain-name" Then
            If dhcp_subnet_exists() = True Then
                cmd = New OleDbCommand("update DHCP_Details_temp set domain_name=? where ref=" & devnum & " and dhcp_subnet=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into DHCP_Details_temp(dhcp_subnet,domain_name,ref,devname) values(?,?," & devnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(5) = "name-server" Then
            If dhcp_subnet_exists() = True Then
                cmd = New OleDbCommand("update DHCP_Details_temp set dnsserver_add=? where ref=" & devnum & " and dhcp_subnet=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into DHCP_Details_temp(dhcp_subnet,dnsserver_add,ref,devname) values(?,?," & devnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(5) = "router" Then
            If dhcp_subnet_exists() = True Then
                cmd = New OleDbCommand("update DHCP_Details_temp set defgate_router=? where ref=" & devnum & " and dhcp_subnet=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into DHCP_Details_temp(dhcp_subnet,defgate_router,ref,devname) values(?,?," & devnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(5) = "default-lease-time" Then
            If dhcp_subnet_exists() = True Then
                cmd = New OleDbCommand("update DHCP_Details_temp set deflease_time=? where ref=" & devnum & " and dhcp_subnet=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into DHCP_Details_temp(dhcp_subnet,deflease_time,ref,devname) values(?,?," & devnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(5) = "maximum-lease-time" Then
            If dhcp_subnet_exists() = True Then
                cmd = New OleDbCommand("update DHCP_Details_temp set maxlease_time=? where ref=" & devnum & " and dhcp_subnet=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into DHCP_Details_temp(dhcp_subnet,maxlease_time,ref,devname) values(?,?," & devnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(5) = "server-identifier" Then
            If dhcp_subnet_exists() = True Then
                cmd = New OleDbCommand("update DHCP_Details_temp set server_identifier=? where ref=" & devnum & " and dhcp_subnet=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into DHCP_Details_temp(dhcp_subnet,server_identifier,ref,devname) values(?,?," & devnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(0) = "security" And commands(1) = "zones" And commands(2) = "security-zone" Then
            cmd = New OleDbCommand("update DHCP_intDetails_temp set inbound_traffic=true where int_name=? and devnum=" & devnum, con)
            cmd.Parameters.AddWithValue("?", commands(5))
            cmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Reports whether this device already has a pool row whose `dhcp_subnet` text equals
    ''' `commands(4)` exactly. It reads the global `commands` rather than a parameter, so it is only
    ''' meaningful while a pool command is being processed.
    ''' </summary>
    Private Function dhcp_subnet_exists() As Boolean

        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from DHCP_Details_temp where devname=? and dhcp_subnet=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        cmd.Parameters.AddWithValue("?", commands(4))
        Dim dr As OleDbDataReader
        dr = cmd.ExecuteReader
        ' The row count is captured before the reader closes. The reader is closed before
        ' returning, so the caller can run its next command on `con`.
        Dim subnetfound As Boolean = dr.HasRows
        dr.Close()
        If subnetfound = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function checksubnet(ByVal strdhcpsunet As String, ByVal strrangeadd As String) As Boolean

        Dim substr() As String
        Dim chksub As Boolean = True
        ' The prefix length after "/" gives the mask applied to the range address before it is
        ' compared with the network part of commands(4).
        substr = Split(strdhcpsunet, "/")
        strdhcpsunet = substr(0)
        ' Only a subnet written with "/n" takes this path; `substr(1)` is the prefix length.
        If UBound(substr) >= 1 Then
            strrangeadd = subnetanding(strrangeadd, con_bits_toipadd_format(substr(1)))
        Else
            substr = Split(strrangeadd, ".")
            strrangeadd = substr(0) & "." & substr(1) & "." & substr(2) & ".0"
        End If
        If strrangeadd <> strdhcpsunet Then
            chksub = False
        End If
        Return chksub
    End Function

    ''' <summary>
    ''' Assigns an address to the client interface of `system_device`. Each failed check sets
    ''' `cmd_status` and exits before anything is written; all writes happen at the end, once a free
    ''' address has been found.
    ''' </summary>
    Private Sub proctogenerate_ipaddressfor_client()

        Dim ipadd As String = ""
        Dim stripaddress As String
        Dim strdevname As String = ""
        Dim strdefgateway As String
        Dim inboundtarffic As Boolean
        Dim strsubnet As String
        Dim strmasklength As String = ""
        Dim strdnsadd As String = ""
        Dim highestip As Integer = 0
        Dim highestipst As String = ""
        Dim lowestipst As String = ""
        Dim hip() As String
        Dim lip() As String
        Dim highestiplast As String = ""
        Dim lowestiplast As String = ""
        Dim macadd As String = ""
        Dim stntwrkadd As String
        Dim resof_dest As String
        Dim neexdev As String = ""
        Dim next_indx As Integer
        Dim chkflag As Boolean = False
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim whereclause As String = ""
        Dim devnum As Integer
        Dim nexdevnum As Integer
        Dim vlan_name As String = ""
        Dim next_intf As String = ""
        Dim next_intip As String = ""

        devnum = function_toretdevicenumber(system_device)
        Dim retindex As Integer
        retindex = fetchdeviceindex(system_device)
        Dim checaintrfface As String
        ' Devices with index 3 always use "Ethernet0"; any other device takes the interface name
        ' from `commands(1)`.
        If retindex = 3 Then
            checaintrfface = "Ethernet0"
        Else
            checaintrfface = commands(1)
        End If

        ' An interface that already holds a real address is refused. The query already excludes
        ' "UA", so the test below effectively rejects everything except "NA".
        cmd = New OleDbCommand("select interface_ip from interface_details_temp where dev_num=" & devnum & " and interface_ip<>'UA' and interface_name=?", con)
        cmd.Parameters.AddWithValue("?", checaintrfface)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            stntwrkadd = reader(0)
            If stntwrkadd <> "UA" And stntwrkadd <> "NA" Then
                cmd_status = "Address has already been assigned to this device"
                reader.Close()
                Exit Sub
            End If
        End If

        reader.Close()
        ' Walks every link from this interface and stops at the first neighbour with a usable
        ' pool. If no neighbour qualifies, `chkflag` stays False and the values left from the last
        ' row are ignored.
        cmd = New OleDbCommand("select next_dev,next_interface_name,next_interface_ip,next_interface_mask from interface_details_temp where dev_num=" & devnum & " and interface_name=?", con)
        cmd.Parameters.AddWithValue("?", checaintrfface)
        reader = cmd.ExecuteReader
        Do While reader.Read()
            neexdev = reader(0)
            next_indx = fetchdeviceindex(neexdev)
            next_intip = reader(2)
            next_intf = reader(1)
            strmasklength = reader(3)
            chkflag = check_dhcp_enabled(neexdev)
            If chkflag = True Then
                Exit Do
            End If
        Loop
        reader.Close()

        If chkflag = True Then

            ' Index 1 neighbours serve from their own interface address; other neighbours serve
            ' from a VLAN interface address.
            If next_indx = 1 Then

                If next_intip <> "UA" Then
                    ' The subnet string is built as "network/prefix" so that it can equal a
                    ' `dhcp_subnet` value stored by `update_dhcp_table`. If it does, that exact
                    ' pool is used; otherwise, any pool of the neighbour with both range ends set
                    ' is used.
                    resof_dest = con_bits_toipadd_format(strmasklength)
                    strsubnet = subnetanding(next_intip, resof_dest)
                    strsubnet = strsubnet & "/" & strmasklength
                    If check_dhcppoolforthissubnet(strsubnet, neexdev) = False Then
                        whereclause = "select * from DHCP_Details_temp where ipaddrange_low<>'UA' and ipaddrange_high<>'UA' and devname=?"
                    Else
                        whereclause = "select * from DHCP_Details_temp where dhcp_subnet=? and devname=?"
                    End If
                Else
                    whereclause = "select * from DHCP_Details_temp where ipaddrange_low<>'UA' and ipaddrange_high<>'UA' and devname=?"
                End If

            Else

                ' Uses the VLAN that the neighbour's interface belongs to when one is named.
                ' Otherwise, the first VLAN row of that device is used.
                nexdevnum = function_toretdevicenumber(neexdev)
                Dim retvlanname As String
                retvlanname = fetch_vlannameofthe_interface(nexdevnum, next_intf)
                If retvlanname <> "" And retvlanname <> "UA" Then
                    cmd = New OleDbCommand("select * from vlan_details_temp where dev_ref=" & nexdevnum & " and vlan_name=?", con)
                    cmd.Parameters.AddWithValue("?", retvlanname)
                    reader = cmd.ExecuteReader()
                Else
                    cmd = New OleDbCommand("select * from vlan_details_temp where dev_ref=" & nexdevnum, con)
                    reader = cmd.ExecuteReader()
                End If

                If reader.HasRows = True Then
                    reader.Read()
                    ' Column 10 of the VLAN row is taken as the layer-3 address and column 6 as
                    ' the VLAN name, so these ordinals depend on the column order of
                    ' `vlan_details_temp`.
                    next_intip = reader(10)
                    vlan_name = reader(6)
                End If
                reader.Close()
                If next_intip <> "UA" And next_intip <> "" And next_intip <> "NA" Then
                    strmasklength = "24"
                    resof_dest = destntion_prefix_calculation(strmasklength)
                    strsubnet = subnetanding(next_intip, resof_dest)
                    strsubnet = strsubnet & "/" & strmasklength
                    If check_dhcppoolforthissubnet(strsubnet, neexdev) = False Then
                        whereclause = "select * from DHCP_Details_temp where ipaddrange_low<>'UA' and ipaddrange_high<>'UA' and devname=?"
                    Else
                        whereclause = "select * from DHCP_Details_temp where dhcp_subnet=? and devname=?"
                    End If
                Else
                    whereclause = "select * from DHCP_Details_temp where ipaddrange_low<>'UA' and ipaddrange_high<>'UA' and devname=?"
                End If

            End If

            ' The query text chosen above determines the parameters. When it filters on
            ' `dhcp_subnet`, the subnet must be bound first, because its `?` comes before the
            ' `devname` `?`.
            cmd = New OleDbCommand(whereclause, con)
            If InStr(whereclause, "dhcp_subnet=?") > 0 Then
                cmd.Parameters.AddWithValue("?", strsubnet)
            End If
            cmd.Parameters.AddWithValue("?", neexdev)
            reader = cmd.ExecuteReader()

            If reader.HasRows = True Then

                reader.Read()
                ' Pool columns are read by position: column 0 goes to the subnet check, columns 1
                ' and 2 to the range ends, and columns 3, 4 and 5 to the three required options.
                ' The column order of `DHCP_Details_temp` must stay in step with these ordinals.
                strdevname = reader(0)
                stripaddress = reader(3)
                strdnsadd = reader(4)
                strdefgateway = reader(5)
                ' From here, `strsubnet` holds the neighbour's interface address, not a subnet.
                strsubnet = next_intip
                inboundtarffic = fetch_inboundtraffic(next_intf, neexdev)
                highestipst = reader(1)
                lowestipst = reader(2)
                reader.Close()

                ' Interface names are matched by substring, so any name containing "ge", "fe" or
                ' "Ethernet0" passes.
                If InStr(checaintrfface, "ge") = 0 And InStr(checaintrfface, "fe") = 0 And InStr(checaintrfface, "Ethernet0") = 0 Then
                    cmd_status = "Only Ethernet interface is allowed to assign the IP address"
                    Exit Sub
                End If

                ' Each of columns 3, 4 and 5 must be set to something other than "UA" before an
                ' address is handed out.
                If stripaddress = "UA" Then
                    cmd_status = "IP address of a DNS server that is available to a DHCP client is not specified"
                    Exit Sub
                End If

                If strdnsadd = "UA" Then
                    cmd_status = "IP address of the default router for a DHCP client is not specified"
                    Exit Sub
                End If

                If strdefgateway = "UA" Then
                    cmd_status = "Domain-Name for the DHCP client is not specified"
                    Exit Sub
                End If

                If next_indx = 1 Then

                    If strsubnet = "UA" Then
                        cmd_status = "IP address for server is not configured"
                        Exit Sub
                    End If

                    ' Fails when the neighbour's interface address, masked with its prefix length,
                    ' differs from the pool's network.
                    If check_dhcpserveripin_samesubnet(strdevname, strsubnet, strmasklength) = False Then
                        cmd_status = "The IP address of the interface must be in the same network as the DHCP pool"
                        Exit Sub
                    End If

                    If inboundtarffic = False Then
                        cmd_status = "Inbound service for each interface that is associated with DHCP is not specified"
                        Exit Sub
                    End If

                ElseIf next_indx = 2 Then

                    ' For VLAN-served clients, the VLAN must have a layer-3 address, be named, and
                    ' have the neighbour's interface as a member.
                    If strsubnet = "NA" Or strsubnet = "" Or strsubnet = "UA" Then
                        cmd_status = "Layer3 interface for vlan is not created"
                        Exit Sub
                    End If

                    If check_dhcpserveripin_samesubnet(strdevname, strsubnet, strmasklength) = False Then
                        MsgBox("The IP address of the interface must be in the same network as the DHCP pool")
                        Exit Sub
                    End If

                    If vlan_name = "UA" Or vlan_name = "" Then
                        cmd_status = "vlans configured not linked to l3-interface"
                        Exit Sub
                    End If

                    If check_interfaceis_assignedto_createdvlan(nexdevnum, next_intf) = False Then
                        cmd_status = "Interface is not made to the member of the created vlan"
                        Exit Sub
                    End If

                End If

            Else
                reader.Close()
            End If

        Else
            cmd_status = "There is no address in the pool,first configure dhcp pool or there is no proper connection between client and server to assign the address"
            Exit Sub
        End If

        hip = Split(highestipst, ".")
        highestiplast = hip(3)
        lip = Split(lowestipst, ".")
        lowestiplast = lip(3)
        Dim counter As Integer
        Dim hilast, lowlast As Integer
        ' Implicit string-to-integer conversion; a non-numeric last octet throws here.
        hilast = highestiplast
        lowlast = lowestiplast
        counter = hilast
        ' The first candidate address that `checkiprepeatfunction` reports as unused ends the
        ' loop.
        Do While counter <= lowlast
            ipadd = hip(0) & "." & hip(1) & "." & hip(2) & "." & counter
            If checkiprepeatfunction(ipadd) = False Then
                Exit Do
            End If
            counter = counter + 1
        Loop
        ' The counter passes the end only when every address was taken, or when column 1's octet
        ' is larger than column 2's, in which case the loop never runs. In the example above, it
        ' would end at 21.
        If counter > lowlast Then
            cmd_status = "There is no free address in the pool to assign"
            Exit Sub
        End If

        ' The MAC address is a fixed prefix followed by whatever `CreateMacAddr` returns.
        macadd = "00A0.c914."
        macadd = macadd & CreateMacAddr()
        cmd = New OleDbCommand("update Router_macaddr set mac_addr=? where devnum=" & devnum & " and int_name=?", con)
        cmd.Parameters.AddWithValue("?", macadd)
        cmd.Parameters.AddWithValue("?", checaintrfface)
        cmd.ExecuteNonQuery()
        ' The mask is stored as the prefix length text (for example "24"), not in dotted form.
        cmd = New OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ? ,interface_mask  = ? where interface_name = ? and dev_num = " & devnum, con)
        cmd.Parameters.AddWithValue("?", ipadd)
        cmd.Parameters.AddWithValue("?", strmasklength)
        cmd.Parameters.AddWithValue("?", checaintrfface)
        cmd.ExecuteNonQuery()
        ' Rows on other devices that link to this interface get the same address and mask, so both
        ' ends of the link agree.
        cmd = New OleDbCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ,next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", con)
        cmd.Parameters.AddWithValue("?", ipadd)
        cmd.Parameters.AddWithValue("?", strmasklength)
        cmd.Parameters.AddWithValue("?", checaintrfface)
        cmd.Parameters.AddWithValue("?", system_device)
        cmd.ExecuteNonQuery()

        ' The value read from pool column 4 is what reaches the PC record as its default gateway.
        update_dhcp_ipforpc(ipadd, strmasklength, macadd, checaintrfface, strdnsadd)

    End Sub

    ''' <summary>
    ''' Upserts the PC's IPv4 record for this host and interface, marking it as automatically
    ''' addressed, then calls `pcipv4_commit_check` on both paths.
    ''' </summary>
    Private Sub update_dhcp_ipforpc(ByVal stripaddr As String, ByVal strmaskaddr As String, ByVal strmacaddr As String, ByVal in_type As String, ByVal strdefgateadd As String)
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        ' The Boolean is concatenated into the SQL, where it becomes the text "True".
        Dim ipauto As Boolean = True
        cmd = New OleDbCommand("select * from pcipv4prop where hostname=? and interfacetype=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        cmd.Parameters.AddWithValue("?", in_type)
        reader = cmd.ExecuteReader()
        Dim rowfound As Boolean = reader.HasRows
        reader.Close()
        If rowfound = True Then
            ' Parameter order follows the SET list, then the WHERE list; `ipautomatic` is literal
            ' SQL text, so it takes no parameter.
            cmd = New OleDbCommand("update pcipv4prop set ipadd=?,maskadd=?,defgateway=?,ipautomatic=" & ipauto & ",macaddr=? where hostname=? and interfacetype=?", con)
            cmd.Parameters.AddWithValue("?", stripaddr)
            cmd.Parameters.AddWithValue("?", strmaskaddr)
            cmd.Parameters.AddWithValue("?", strdefgateadd)
            cmd.Parameters.AddWithValue("?", strmacaddr)
            cmd.Parameters.AddWithValue("?", system_device)
            cmd.Parameters.AddWithValue("?", in_type)
            cmd.ExecuteNonQuery()
        Else
            ' Here `in_type` is bound first and `system_device` fifth, matching the column list,
            ' with `ipautomatic` inlined between them.
            cmd = New OleDbCommand("insert into pcipv4prop(interfacetype,ipadd,maskadd,defgateway,hostname,ipautomatic,macaddr) values(?,?,?,?,?," & ipauto & ",?)", con)
            cmd.Parameters.AddWithValue("?", in_type)
            cmd.Parameters.AddWithValue("?", stripaddr)
            cmd.Parameters.AddWithValue("?", strmaskaddr)
            cmd.Parameters.AddWithValue("?", strdefgateadd)
            cmd.Parameters.AddWithValue("?", system_device)
            cmd.Parameters.AddWithValue("?", strmacaddr)
            cmd.ExecuteNonQuery()
        End If
        pcipv4_commit_check()
    End Sub

    ''' <summary>
    ''' True when the interface appears as a member of any VLAN on the given device; the VLAN itself
    ''' is not checked.
    ''' </summary>
    Private Function check_interfaceis_assignedto_createdvlan(ByVal intdevnum As Integer, ByVal strintname As String) As Boolean

        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from vlan_interfacedet_temp where int_name=? and dev_ref=" & intdevnum, con)
        cmd.Parameters.AddWithValue("?", strintname)
        Dim dr As OleDbDataReader
        dr = cmd.ExecuteReader
        Dim chkflag As Boolean
        If dr.HasRows = True Then
            chkflag = True
        Else
            chkflag = False
        End If
        dr.Close()
        Return chkflag
    End Function

    Private Function check_dhcppoolforthissubnet(ByVal strdevipadd As String, ByVal strtmpdevname As String) As Boolean
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from DHCP_Details_temp where devname=? and dhcp_subnet=?", con)
        cmd.Parameters.AddWithValue("?", strtmpdevname)
        cmd.Parameters.AddWithValue("?", strdevipadd)
        Dim dr As OleDbDataReader
        dr = cmd.ExecuteReader
        Dim chkflag As Boolean
        If dr.HasRows = True Then
            chkflag = True
        Else
            chkflag = False
        End If
        dr.Close()
        Return chkflag
    End Function

    ''' <summary>
    ''' A device counts as DHCP-enabled when it has at least one pool whose two range columns are
    ''' not the literal "UA". Under SQL comparison rules, rows whose range columns are NULL are also
    ''' excluded.
    ''' </summary>
    Private Function check_dhcp_enabled(ByVal strtmpdev As String) As Boolean

        Dim retbol As Boolean = False
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from DHCP_Details_temp where ipaddrange_low<>'UA' and ipaddrange_high<>'UA' and devname=?", con)
        cmd.Parameters.AddWithValue("?", strtmpdev)
        Dim dr As OleDbDataReader
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            retbol = True
        End If
        dr.Close()
        Return retbol
    End Function

    ''' <summary>
    ''' Returns the inbound-traffic flag (column 2) for the device's interface, or False when there
    ''' is no row, because an unassigned Boolean defaults to False.
    ''' </summary>
    Private Function fetch_inboundtraffic(ByVal strintname As String, ByVal strtmpdev As String) As Boolean
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from DHCP_intdetails_temp where devname=? and int_name=?", con)
        cmd.Parameters.AddWithValue("?", strtmpdev)
        cmd.Parameters.AddWithValue("?", strintname)
        Dim dr As OleDbDataReader
        dr = cmd.ExecuteReader
        Dim retinloutbol As Boolean
        If dr.HasRows = True Then
            dr.Read()
            retinloutbol = dr(2)
        End If
        dr.Close()
        Return retinloutbol
    End Function

    ''' <summary>
    ''' Masks the device address with the prefix length and compares the result with the pool
    ''' subnet, ignoring anything after "/".
    ''' </summary>
    Private Function check_dhcpserveripin_samesubnet(ByVal strdhcpsubnet As String, ByVal strdevipadd As String, ByVal strmaskaddr As String) As Boolean

        Dim addmatch As Boolean
        Dim strsplit() As String
        strsplit = Split(strdhcpsubnet, "/")
        strdhcpsubnet = strsplit(0)
        strmaskaddr = con_bits_toipadd_format(strmaskaddr)
        strdevipadd = subnetanding(strdevipadd, strmaskaddr)
        addmatch = (StrComp(strdevipadd, strdhcpsubnet, CompareMethod.Text))
        If addmatch = False Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the address is already in use anywhere: on any device's interface, in the
    ''' first pool row, or as any VLAN address.
    ''' </summary>
    Private Function checkiprepeatfunction(ByVal stripadd As String) As Boolean
        Dim retstrbol As Boolean
        Dim devnum As Integer
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim tempdevname As String = ""
        Dim tempipadd As String = ""
        devnum = function_toretdevicenumber(system_device)
        ' This search is not limited to one device; an address on any interface counts as taken.
        cmd = New OleDbCommand("select interface_ip from interface_details_temp where interface_ip=?", con)
        cmd.Parameters.AddWithValue("?", stripadd)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            retstrbol = True
            reader.Close()
        Else
            reader.Close()
            ' `Read` is called once with no filter or ordering, so only the first row returned is
            ' compared. Columns 3 and 4 of that row are checked against the candidate address.
            cmd = New OleDbCommand("select * from DHCP_Details_temp", con)
            reader = cmd.ExecuteReader()
            If reader.HasRows = True Then
                reader.Read()
                tempdevname = reader(3)
                tempipadd = reader(4)
            End If
            reader.Close()
            If tempipadd = stripadd Then
                retstrbol = True
            Else

                If tempdevname = stripadd Then
                    retstrbol = True
                Else
                    ' The VLAN table is searched only when neither the interface table nor the
                    ' pool row claimed the address.
                    cmd = New OleDbCommand("select * from vlan_details_temp where address=?", con)
                    cmd.Parameters.AddWithValue("?", stripadd)
                    reader = cmd.ExecuteReader
                    If reader.HasRows = True Then
                        retstrbol = True
                        reader.Close()
                    Else
                        reader.Close()
                    End If
                End If
            End If
        End If
        Return retstrbol
    End Function

    ''' <summary>
    ''' Applies an interface-level command given as one space-separated string. The marker
    ''' `config_modified` is set even when no update runs.
    ''' </summary>
    Public Sub int_det_mod(ByVal complete_cmd As String)

        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim devnum As Integer
        ' A single space splits the tokens, so "interfaces ge-0/0/1 disable" gives the interface
        ' in index 1 and the action in index 2. Fewer than three tokens makes index 2 out of
        ' range.
        Dim config_commands() As String = Split(complete_cmd, " ")
        config_modified = True
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        reader = cmd.ExecuteReader
        reader.Read()
        devnum = reader(0)
        reader.Close()

        ' "disable" is the only action handled; it stores status 0 for that interface on this
        ' device.
        If config_commands(2) = "disable" Then
            cmd = New OleDbCommand("UPDATE interface_details_temp SET  int_status  = 0 where interface_name = ? and dev_num = " & devnum, con)
            cmd.Parameters.AddWithValue("?", config_commands(1))
            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Records a hold time for the interface, with the up value from `commands(4)` and the down
    ''' value from `commands(6)`, then rewrites the config file from the table.
    ''' </summary>
    Private Sub update_interface_details_table(ByVal strinface As String)

        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim reader As OleDbDataReader
        reader = cmd.ExecuteReader
        reader.Read()
        Dim devnum As Integer
        devnum = (reader(0))
        reader.Close()
        ' Each call inserts a new row and never updates an old one, so repeated commands for the
        ' same interface leave several rows.
        cmd = New OleDbCommand("Insert into interface_holdtime_temp(int_name,up_holdtime,down_holdtime,dev_num) values(?,?,?," & devnum & ")", con)
        cmd.Parameters.AddWithValue("?", strinface)
        cmd.Parameters.AddWithValue("?", commands(4))
        cmd.Parameters.AddWithValue("?", commands(6))
        cmd.ExecuteNonQuery()
        save_holdtimeto_conffile(strinface)
    End Sub

    ''' <summary>
    ''' Writes the interface's hold time as a config block to `config_stmt.txt` in the application
    ''' folder, replacing whatever the file held.
    ''' </summary>
    Private Sub save_holdtimeto_conffile(ByVal strinface As String)
        Dim filenum As Integer = FreeFile()
        Dim wholeconfig As String = ""
        Dim upholdtime, downholdtime, devnum As Integer
        devnum = function_toretdevicenumber(system_device)
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("select up_holdtime,down_holdtime from interface_holdtime_temp where int_name=? and dev_num=" & devnum, con)
        cmd.Parameters.AddWithValue("?", strinface)
        reader = cmd.ExecuteReader
        ' When several rows exist, each pass overwrites the values, so the last row read wins.
        ' NULL columns are read as 0.
        Do While reader.Read()
            upholdtime = IIf((IsDBNull(reader(0))), 0, reader(0))
            downholdtime = IIf((IsDBNull(reader(1))), 0, reader(1))
        Loop
        reader.Close()

        ' An up time of 0, whether from NULL or from no row at all, writes an empty line instead
        ' of a block.
        If upholdtime = 0 Then
            wholeconfig = ""
        Else
            ' With up 2000 and down 3000 on ge-0/0/0, the block is "interfaces {", then
            ' "ge-0/0/0{" indented by 5 spaces, then "hold-time = up 2000, down 3000" indented by
            ' 10 spaces, followed by the two closing braces.
            wholeconfig = "interfaces {" & vbCrLf & Space(5) & strinface & "{" & vbCrLf & Space(10) & "hold-time = up " & upholdtime & ", down " & downholdtime & vbCrLf & Space(5) & "}" & vbCrLf & "}"
        End If
        ' `OpenMode.Output` truncates the file, so it only ever holds the block for the interface
        ' written last.
        FileOpen(filenum, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(filenum, wholeconfig)
        FileClose(filenum)

    End Sub


 End Class
