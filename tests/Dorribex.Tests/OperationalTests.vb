Imports System.Reflection
Imports Dorribex

''' <summary>
''' Operational-mode commands typed into the console as the main window opens it, on the default
''' lab (R1 ge-0/0/0 10.0.0.1 - 10.0.0.2 R2 ge-0/0/1 20.0.0.1 - 20.0.0.2 R3), then the rules the
''' commands rest on.
''' </summary>
Public Class OperationalTests
    Implements IDisposable

    ''' <summary>
    ''' frm is the console that Open created; Dispose closes it. It stays Nothing if a test fails
    ''' before Open.
    ''' </summary>
    Private frm As frmroutsim

    Public Sub New()
        FreshDatabase()
        ' telnet_session is a module global, cleared so each test starts outside any telnet
        ' session.
        modsim.telnet_session = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If frm IsNot Nothing Then frm.Close()
    End Sub

    ''' <summary>
    ''' The statements run in order on the program's own connection, through a late-bound
    ''' OleDbCommand.
    ''' </summary>
    Private Sub Sql(ByVal ParamArray statements() As String)
        For Each s In statements
            Dim cmd As Object = Activator.CreateInstance(modsim.con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), s, modsim.con)
            cmd.ExecuteNonQuery()
        Next
    End Sub

    Private Function Count(ByVal query As String) As Integer
        Dim cmd As Object = Activator.CreateInstance(modsim.con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), "select count(*) from " & query, modsim.con)
        Dim rows As Object = cmd.ExecuteReader()
        rows.Read()
        Count = CInt(rows(0))
        ' The reader is closed before returning, so none stays open on the shared connection.
        rows.Close()
    End Function

    ''' <summary>Opens the console and presses Enter on its welcome text; timer output plays at once.</summary>
    Private Sub Open()
        frm = New frmroutsim
        frm.Show()
        GiveInputFocus(frm)
        ' An interval of 1 ms makes ping replies that the timer prints appear almost at once.
        frm.tmrPingDisplay.Interval = 1
        TypeKeys(frm.txtconsole, vbCr)
    End Sub

    ''' <summary>Types a command and Enter; returns what the console printed, once the prompt is back.</summary>
    Private Function Cmd(ByVal line As String) As String
        ' The length before typing marks where this command's output begins.
        Dim before As Integer = frm.txtconsole.TextLength
        TypeKeys(frm.txtconsole, line & vbCr)
        ' The loop polls up to 200 times at 5 ms, about one second, until the text ends with the
        ' current prompt. DoEvents lets timers print meanwhile. If the prompt never returns, the
        ' loop ends and whatever text there is gets returned.
        For i = 1 To 200
            If frm.txtconsole.Text.EndsWith(modsim.cli_prompt) Then Exit For
            Threading.Thread.Sleep(5)
            Application.DoEvents()
        Next
        ' Mid is 1-based: with before = 10 it starts at the 11th character, the first new one.
        ' Carriage returns are removed, so expected text uses vbLf only.
        Return Mid(frm.txtconsole.Text, before + 1).Replace(vbCr, "")
    End Function

    ''' <summary>
    ''' Runs a configuration statement, already checked, through the console's dispatcher as the
    ''' full version would, and returns the statement text it wrote for "show".
    ''' </summary>
    Private Function Dispatch(ByVal statement As String) As String
        ' The words fill the console's command slots in order, and the rest are set to "". For
        ' "vlans v20 vlan-id 20", slots 0 to 3 get the words. Words beyond the slot count are
        ' dropped.
        Dim words = statement.Split(" "c)
        Dim slots = CType(GetType(frmroutsim).GetField("commands", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), String())
        For i = 0 To UBound(slots)
            slots(i) = If(i <= UBound(words), words(i), "")
        Next
        ' The dispatcher is non-public and takes the statement's last word as its argument.
        GetType(frmroutsim).GetMethod("procto_checkthecomandtyped", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {words.Last()})
        Return File.ReadAllText(Path.Combine(AppDir, "config_stmt.txt")).Replace(vbCr, "")
    End Function

    <Fact>
    Public Sub ShowAnswersFromTheCommittedLab()
        Open()
        Assert.Contains("ge-0/0/0     up      up     inet     10.0.0.1", Cmd("show interfaces terse"))
        Assert.Contains("model: M10i", Cmd("show ver"))
        Assert.Contains("syntax error, expecting <identifier>.", Cmd("show vlans"))
        Assert.Contains("Incomplete Command", Cmd("show"))
        ' Rows in the _pmt tables feed "show configuration". The two static routes come out in
        ' insertion order under static, and the BGP groups follow.
        Sql("insert into BGP_details_pmt values (100, '1.1.1.1', 1)",
            "insert into static_routes_pmt (dest_ip, dest_mask, nexthop_ip, dev_num) values ('30.0.0.0', '24', '10.0.0.2', 1), ('40.0.0.0', '24', '10.0.0.2', 1)",
            "insert into BGP_negdetails_pmt (group_name, type_name, dev_num) values ('g1', 'internal', 1), ('g2', 'external', 1)",
            "insert into BGP_negdetails_pmt (group_name, peer_address, peer_as, dev_num) values ('g1', '10.0.0.2', 100, 1), ('g2', '20.0.0.2', 200, 1)")
        Dim conf = Cmd("show configuration")
        Assert.Contains("router-id 1.1.1.1" & vbLf & "          static{" & vbLf & "               route 30.0.0.0/24 next-hop 10.0.0.2" & vbLf &
                        "               route 40.0.0.0/24 next-hop 10.0.0.2", conf)
        Assert.Contains("neighbor 10.0.0.2" & vbLf & "               }" & vbLf & "               group g2{", conf)
        Sql("insert into area_pmt (area_index, area_num, dev_num) values (1, 1, 1)",
            "update interface_details_pmt set interface_ip='11.0.0.1' where dev_num=1 and interface_name='ge-0/0/1'",
            "update interface_details_pmt set interface_protocol='o' where dev_num=1")
        Dim ospf = Cmd("show ospf database")
        Assert.Contains("Area 0.0.0.1" & vbLf & "Type ", ospf)
        Assert.Matches("Router +\*10\.0\.0\.1 .*28" & vbLf & "Router +\*11\.0\.0\.1 .*28" & vbLf, ospf)
        Assert.DoesNotContain("Area 0.0.0.0", ospf)
    End Sub

    <Fact>
    Public Sub PingAnswersReachableAndUnreachable()
        Open()
        Dim reply = Cmd("ping 20.0.0.2")
        Assert.Contains("PING 20.0.0.2:  56 data bytes" & vbLf & "64 bytes from 20.0.0.2 :", reply)
        Assert.Contains("Trying 30.0.0.1" & vbLf & "% Destination unreachable; gateway or host down", Cmd("ping 30.0.0.1"))
        Assert.Contains("syntax error, expecting <identifier>.", Cmd("ping 300.1.1.1"))
        Assert.Contains("syntax error, expecting <identifier>.", Cmd("ping fe80:0:0:0:0:0:0:1"))
    End Sub

    <Fact>
    Public Sub CtrlCStopsThePingReplies()
        Open()
        ' The interval is raised to one second so no reply prints before Ctrl+C (Chr(3)), typed in
        ' the same keystrokes. Only the header and the prompt remain, and the timer is stopped.
        frm.tmrPingDisplay.Interval = 1000
        Dim before As Integer = frm.txtconsole.TextLength
        TypeKeys(frm.txtconsole, "ping 10.0.0.2" & vbCr & Chr(3))
        Dim shown = frm.txtconsole.Text.Substring(before)
        Assert.False(frm.tmrPingDisplay.Enabled)
        Assert.DoesNotContain("64 bytes", shown)
        Assert.EndsWith("56 data bytes" & vbLf & "user@R1>", shown.Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub TracerouteListsTheHops()
        Open()
        Assert.Contains("3 20.0.0.1 0.500 ms 0.500 ms 0.500 ms " & vbLf & "4 20.0.0.2 ", Cmd("traceroute 20.0.0.2"))
    End Sub

    <Fact>
    Public Sub TelnetToR2AndQuitBack()
        Open()
        Dim reply = Cmd("telnet R2")
        Assert.Contains("Trying 10.0.0.2", reply)
        Assert.Contains("Connected to R2.", reply)
        Assert.Equal("user@R2>", modsim.cli_prompt)
        Assert.Contains("R1        10.0.0.1", Cmd("show system users"))
        Assert.Contains("Connection closed.", Cmd("quit"))
        Assert.Equal("user@R1>", modsim.cli_prompt)
        Assert.Equal(0, Count("userlogin_info"))
        ' A failed telnet keeps the prompt on R1. A quit outside any session leaves the console
        ' holding exactly the prompt, and later commands still work.
        Assert.Contains("% Destination unreachable", Cmd("telnet 30.0.0.1"))
        Assert.Equal("user@R1>", modsim.cli_prompt)
        Cmd("quit")
        Assert.Equal("user@R1>", frm.txtconsole.Text)
        Assert.Contains("model: M10i", Cmd("show version"))
    End Sub

    <Fact>
    Public Sub ClearBgpAndFirewallDeleteTheDeviceRows()
        Open()
        ' The rows are placed in both the _temp and _pmt tables. Each clear command must empty
        ' both, and the firewall clear must also empty the interface filter binding.
        Sql("insert into BGP_details_temp values (100, '1.1.1.1', 1)", "insert into BGP_details_pmt values (100, '1.1.1.1', 1)",
            "insert into ACL_temp (filter_name, ref) values ('f1', 1)", "insert into ACL_pmt (filter_name, ref) values ('f1', 1)",
            "insert into ACLfilterinout_pmt (int_name, filter_input, ref) values ('ge-0/0/0', 'f1', 1)")
        Cmd("clear bgp table")
        Assert.Equal(0, Count("BGP_details_pmt") + Count("BGP_details_temp"))
        ' A filter name with no rows is answered "not configured".
        Assert.Contains("firewall filter is not configured", Cmd("clear firewall filter f2"))
        Cmd("clear firewall filter f1")
        Assert.Equal(0, Count("ACL_temp") + Count("ACL_pmt") + Count("ACLfilterinout_pmt"))
    End Sub

    ''' <summary>A PC, PC1 Ethernet0 - R3 ge-0/0/1 30.0.0.1/24, listed first so the console opens on it.</summary>
    <Fact>
    Public Sub PcSetsItsAddressAndAsksForDhcp()
        ' The PC's own address column starts as 'UA', and R3 ge-0/0/1 is linked back to PC1
        ' Ethernet0, so the PC has a cable but no address yet.
        Sql("delete from dev_names_def", "insert into dev_names_def values (4, 'PC1'), (1, 'R1'), (2, 'R2'), (3, 'R3')",
            "insert into Device_def values (3, 'PC', 'PC1')",
            "insert into interface_details_def values ('Ethernet0', 'UA', 1, 'UA', 'R3', 'ge-0/0/1', '30.0.0.1', '24', 'UA', 'd', 4)",
            "update interface_details_def set interface_ip = '30.0.0.1', interface_mask = '24', next_dev = 'PC1', next_interface_name = 'Ethernet0' where dev_num = 3 and interface_name = 'ge-0/0/1'")
        Open()
        Assert.Equal("user@PC1>", modsim.cli_prompt)
        ' A /33 mask is a syntax error and a missing gateway is incomplete. A valid "ip" stores
        ' the address for device 4, after which "ip dhcp" reports the address as assigned.
        Assert.Contains("There is no address in the pool", Cmd("ip dhcp"))
        Assert.Contains("syntax error", Cmd("ip 30.0.0.2/33 30.0.0.1"))
        Assert.Contains("Incomplete Command", Cmd("ip 30.0.0.2/24"))
        Cmd("ip 30.0.0.2/24 30.0.0.1")
        Assert.Equal(1, Count("interface_details_pmt where dev_num = 4 and interface_ip = '30.0.0.2'"))
        Dim shown = Cmd("show ip")
        Assert.Contains("30.0.0.2/24", shown)
        Assert.Contains("30.0.0.1", shown)
        Assert.Contains("64 bytes from 20.0.0.2", Cmd("ping 20.0.0.2"))
        Assert.Contains("Address has already been assigned to this device", Cmd("ip dhcp"))
    End Sub

    <Fact>
    Public Sub PingPathNeedsUpInterfacesAndAnswersForItsOwnAddress()
        Open()
        Assert.Contains("64 bytes from 10.0.0.1", Cmd("ping 10.0.0.1"))
        Sql("update interface_details_pmt set int_status = 0 where dev_num = 2 and interface_name = 'ge-0/0/1'")
        Assert.Contains("% Destination unreachable", Cmd("ping 20.0.0.2"))
        Assert.Contains("64 bytes from 10.0.0.2", Cmd("ping 10.0.0.2"))
    End Sub

    ''' <summary>PC1 and PC2 on switch SW1 ports ge-0/0/0 and ge-0/0/1: they reach each other only inside one VLAN.</summary>
    <Fact>
    Public Sub PingBetweenHostsOnASwitchNeedsTheSameVlan()
        Sql("delete from dev_names_def", "delete from interface_details_def", "insert into dev_names_def values (1, 'PC1'), (2, 'PC2'), (3, 'SW1')",
            "insert into Device_def values (3, 'PC', 'PC1'), (3, 'PC', 'PC2'), (2, 'EX2200-24T-4G', 'SW1')",
            "insert into interface_details_def values ('Ethernet0', '40.0.0.1', 1, '24', 'SW1', 'ge-0/0/0', 'UA', 'UA', 'UA', 'd', 1), ('Ethernet0', '40.0.0.2', 1, '24', 'SW1', 'ge-0/0/1', 'UA', 'UA', 'UA', 'd', 2), ('ge-0/0/0', 'UA', 1, 'UA', 'PC1', 'Ethernet0', '40.0.0.1', '24', 'UA', 'd', 3), ('ge-0/0/1', 'UA', 1, 'UA', 'PC2', 'Ethernet0', '40.0.0.2', '24', 'UA', 'd', 3)")
        Open()
        ' The VLAN rows are added after Open and still decide the result, so the ping reads them
        ' when it runs. The ports start in v10 and v20, then the update puts both in v10.
        Sql("insert into vlan_interfacedet_temp values ('ge-0/0/0', 'v10', 3, 'access'), ('ge-0/0/1', 'v20', 3, 'access')")
        Assert.Contains("% Destination unreachable", Cmd("ping 40.0.0.2"))
        Sql("update vlan_interfacedet_temp set vlan_name = 'v10'")
        Assert.Contains("64 bytes from 40.0.0.2", Cmd("ping 40.0.0.2"))
    End Sub

    ''' <summary>SW1 ge-0/0/0 - SW2 ge-0/0/0, both in VLAN 10, SW1 with the lower bridge priority.</summary>
    <Fact>
    Public Sub SpanningTreeOfAVlanListsThePorts()
        Sql("delete from dev_names_def", "delete from interface_details_def", "insert into dev_names_def values (1, 'SW1'), (2, 'SW2')",
            "insert into Device_def values (2, 'EX2200-24T-4G', 'SW1'), (2, 'EX2200-24T-4G', 'SW2')",
            "insert into interface_details_def values ('ge-0/0/0', 'UA', 1, 'UA', 'SW2', 'ge-0/0/0', 'UA', 'UA', 'UA', 'd', 1), ('ge-0/0/0', 'UA', 1, 'UA', 'SW1', 'ge-0/0/0', 'UA', 'UA', 'UA', 'd', 2)")
        Open()
        ' The VLAN and bridge rows are inserted after Open. SW1 gets priority 4096 and SW2 8192,
        ' and the same VSTP rows go into both the _pmt and the _temp table.
        Sql("insert into vlan_details_temp (vlan_id, vlan_name, dev_ref) values (10, 'v10', 1)", "insert into stp_details_pmt (dev_num, dev_name) values (1, 'SW1'), (2, 'SW2')")
        For Each t In {"vstp_details_pmt", "vstp_details_temp"}
            Sql("insert into " & t & " (dev_num, dev_name, vlan_id, vlan_name, bridge_priority) values (1, 'SW1', 10, 'v10', 4096), (2, 'SW2', 10, 'v10', 8192)")
        Next
        Assert.Contains("ge-0/0/0     128      128", Cmd("show spanning-tree interface vlan-id 10"))
    End Sub

    <Fact>
    Public Sub Ipv6PingAndTracerouteFollowTheNextHops()
        Open()
        ' a and b lack their last hex digit; appending "1" or "2" completes the address. The
        ' ping's short form 2001:db8:0:1::2 must match b & "2" written in full. 2001:db8:0:2::2 is
        ' in no row, so it is unreachable.
        Dim a = "2001:0db8:0000:0000:0000:0000:0000:000", b = "2001:0db8:0000:0001:0000:0000:0000:000"
        Sql("delete from IPV6_Info_pmt", "insert into IPV6_Info_pmt (int_name, ip_fulladd, subnet_mask, next_hopip, next_hopmask, next_hop_dev, next_hop_intname, ref) values " &
            "('ge-0/0/0', '" & a & "1', '64', '" & a & "2', '64', 'R2', 'ge-0/0/0', 1), ('ge-0/0/0', '" & a & "2', '64', '" & a & "1', '64', 'R1', 'ge-0/0/0', 2), " &
            "('ge-0/0/1', '" & b & "1', '64', '" & b & "2', '64', 'R3', 'ge-0/0/0', 2), ('ge-0/0/0', '" & b & "2', '64', '" & b & "1', '64', 'R2', 'ge-0/0/1', 3)")
        Assert.Contains("64 bytes from " & b & "2", Cmd("ping 2001:db8:0:1::2"))
        Assert.Contains("3 " & b & "1 0.500 ms", Cmd("traceroute 2001:db8:0:1::2"))
        Assert.Contains("% Destination unreachable", Cmd("ping 2001:db8:0:2::2"))
    End Sub

    <Fact>
    Public Sub MplsPingNeedsMplsOnEveryInterfaceOfThePath()
        Open()
        Assert.Contains("% Destination unreachable", Cmd("ping mpls ip 20.0.0.2"))
        ' MPLS rows for R1 ge-0/0/0 and both R2 interfaces are still not enough. Only the added
        ' row for device 3 completes the path, and five of five replies arrive.
        Sql("insert into MPLS_det_pmt values ('ge-0/0/0', 1, 1, 1, 1), ('ge-0/0/0', 2, 1, 1, 1), ('ge-0/0/1', 2, 1, 1, 1)")
        Assert.Contains("% Destination unreachable", Cmd("ping mpls ip 20.0.0.2"))
        Sql("insert into MPLS_det_pmt values ('ge-0/0/0', 3, 1, 1, 1)")
        Assert.Contains("Success rate = 100% (5/5)", Cmd("ping mpls ip 20.0.0.2"))
        Assert.Contains("4 1 ms 20.0.0.2 Label switched", Cmd("traceroute mpls ip 20.0.0.2"))
    End Sub

    <Fact>
    Public Sub WritersPutTheStatementForShow()
        Open()
        ' The static route block is indented five spaces per level, but the MPLS block below four,
        ' so each expected text must match exactly.
        Assert.Equal("routing-options {" & vbLf & "     static {" & vbLf & "          route 30.0.0.0/24 next-hop 10.0.0.2;" & vbLf & "     }" & vbLf & "}" & vbLf,
                     Dispatch("routing-options static route 30.0.0.0/24 next-hop 10.0.0.2"))
        Assert.Contains("     autonomous-system 100;", Dispatch("routing-options autonomous-system 100"))
        ' Writers keep earlier statements of the same block. The neighbor statement's output still
        ' carries "type internal" from this call, and the same holds for the policy term and the
        ' address book.
        Dispatch("protocols bgp group g1 type internal")
        Assert.Contains("          group g1 {" & vbLf & "               type internal;" & vbLf & "               neighbor 10.0.0.2 {" & vbLf & "                    peer-as 200;",
                        Dispatch("protocols bgp group g1 neighbor 10.0.0.2 peer-as 200"))
        Dispatch("policy-options policy-statement p1 term t1 from protocol rip")
        Assert.Contains("          term t1 {" & vbLf & "               from {" & vbLf & "                    protocol rip;" & vbLf & "               }" & vbLf & "               then accept;",
                        Dispatch("policy-options policy-statement p1 term t1 then accept"))
        Dispatch("security address-book b1 address a1 10.0.0.0/24")
        Assert.Contains("          address a1 10.0.0.0/24;" & vbLf & "          address-set s1 {" & vbLf & "               address a1;",
                        Dispatch("security address-book b1 address-set s1 address a1"))
        Assert.Equal("protocols {" & vbLf & "    mpls {" & vbLf & "        interface ge-0/0/0;" & vbLf & "    }" & vbLf & "}" & vbLf,
                     Dispatch("protocols mpls interface ge-0/0/0"))
        Assert.Contains("maximum-lease-time 600;", Dispatch("system services dhcp pool 30.0.0.0/24 maximum-lease-time 600"))
    End Sub

    <Fact>
    Public Sub VlanL3InterfaceIsStoredForANewAndAKnownVlan()
        Open()
        ' l3-interface on the unknown v10 creates its row. On v20, made first by vlan-id, it fills
        ' the existing row, so each VLAN appears once.
        Dispatch("vlans v10 l3-interface vlan.10")
        Dispatch("vlans v20 vlan-id 20")
        Dispatch("vlans v20 l3-interface vlan.20")
        Assert.Equal("v10,vlan.10;v20,vlan.20", QueryRows(modsim.con, "select vlan_name, l3interface from vlan_details_temp order by vlan_name"))
    End Sub
End Class
