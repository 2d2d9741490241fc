' Loads one host's stored IPv4 settings into the properties form, and promotes staged
' configuration to permanent storage. fetchipv4prop reads the Ethernet0 row for system_device and
' fills the dotted-quad text boxes through the disp helpers. It then chooses automatic or manual
' mode: automatic clears and disables every address box, while manual enables the IP, mask and
' gateway boxes. commit_check keeps three copies of each table group and of the jconfig file: the
' current permanent copy is first saved as the rollback copy, then the staged temp copy replaces
' the permanent one. The two Click handlers keep the DNS option pair and its boxes in step when
' the user switches between modes.
Imports System.Data.OleDb
Partial Public Class frmipv4properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads at most one row. With no matching row, both auto flags keep their default of False and
    ''' the address strings stay empty, so nothing is displayed and the mode logic below takes its
    ''' empty-address path into automatic mode.
    ''' </summary>
    Private Sub fetchipv4prop()
        Dim cmd As OleDbCommand
        Dim dbread As OleDbDataReader
        Dim interfacetyp, ipadd, maskadd, defgate, altdns, prefdns As String
        interfacetyp = ""
        altdns = ""
        ipadd = ""
        maskadd = "'"
        defgate = ""
        prefdns = ""
        Dim keeipheadingactive As String = ""

        Dim ipaddauto, dnsaddauto As Boolean

        ' Only the Ethernet0 interface is looked up. OleDb binds the ? placeholders by position,
        ' not by name, so the parameters must be added in the same order as the placeholders,
        ' hostname first.
        interfacetyp = "Ethernet0"
        cmd = New OleDbCommand("select * from pcipv4prop where hostname=? and interfacetype=?", con)
        ' Concatenating with an empty string turns a Nothing system_device into "" before it is
        ' bound.
        cmd.Parameters.AddWithValue("@hostname", system_device & "")
        cmd.Parameters.AddWithValue("@interfacetype", interfacetyp)
        dbread = cmd.ExecuteReader
        If dbread.HasRows Then
            dbread.Read()
            ' Columns are read by ordinal. Ordinals 2 to 6 are dotted address strings and 7 and 8
            ' are the automatic-address and automatic-DNS flags, so reordering the table's columns
            ' silently breaks this mapping.
            ipadd = dbread(2)
            maskadd = dbread(3)
            defgate = dbread(4)
            prefdns = dbread(5)
            altdns = dbread(6)
            ipaddauto = dbread(7)
            dnsaddauto = dbread(8)
        End If
        ' Closing the reader here frees con for later commands on the same connection, such as
        ' those in commit_check.
        dbread.Close()

        ' The values are written into the boxes before the mode is chosen below. Both automatic
        ' paths then call enabledisipaddctls, which blanks every box again, so displayed values
        ' only remain visible in the manual branch.
        If ipaddauto = False Then
            Me.dispipadd(ipadd)
            Me.dispipmask(maskadd)
            Me.dispipdefgate(defgate)
        End If

        If dnsaddauto = False Then
            Me.dispprefdns(prefdns)
            Me.dispaltdns(altdns)
        End If

        ' The mode follows ipaddauto alone. A manual setting with an empty stored address is shown
        ' as automatic, and the DNS radio pair is set to match the IP pair rather than being read
        ' from dnsaddauto.
        If ipaddauto = False Then
            If ipadd = "" Then
                ' Setting Checked from code raises CheckedChanged, not Click, so the Click
                ' handlers at the end of the class don't run here. The helper calls in each branch
                ' do the enabling and clearing instead.
                Me.optipaddautomatically.Checked = True
                Me.optdnsserveraddauto.Checked = True
                Me.enabledisipaddctls()
            Else
                Me.optusefolloipadd.Checked = True
                Me.optusefollodnsserveradd.Checked = True
                Me.endisctlsfor_usefollowingipadd()
            End If
        ElseIf ipaddauto = True Then
            ' Unlike the branch above, this path also unchecks both manual options explicitly.
            Me.optipaddautomatically.Checked = True
            Me.optdnsserveraddauto.Checked = True
            Me.optusefolloipadd.Checked = False
            Me.optusefollodnsserveradd.Checked = False
            Me.enabledisipaddctls()
        End If

    End Sub

    ''' <summary>
    ''' Prepares manual mode: it enables the IP, mask and gateway boxes and their labels, and
    ''' disables the automatic DNS option so DNS can't be switched to automatic while the address is
    ''' manual. It leaves the DNS boxes' enabled state as it was.
    ''' </summary>
    Private Sub endisctlsfor_usefollowingipadd()
        Me.optdnsserveraddauto.Enabled = False
        Me.txtstartipadd1.Enabled = True
        Me.txtstartipadd2.Enabled = True
        Me.txtstartipadd3.Enabled = True
        Me.txtstartipadd4.Enabled = True
        Me.txtsubnetmask1.Enabled = True
        Me.txtsubnetmask2.Enabled = True
        Me.txtsubnetmask3.Enabled = True
        Me.txtsubnetmask4.Enabled = True
        Me.txtdefgate1.Enabled = True
        Me.txtdefgate2.Enabled = True
        Me.txtdefgate3.Enabled = True
        Me.txtdefgate4.Enabled = True
        Me.lblstartipaddress.Enabled = True
        Me.lblsubnetmask.Enabled = True
        Me.lbldefgateway.Enabled = True
    End Sub


    Private Sub dispipadd(ByVal pcipadd As String)

        Dim arraysplt() As String
        arraysplt = Split(pcipadd, ".")
        ' A value with no dot, including the empty string, splits into a single element (UBound 0)
        ' and leaves the boxes holding whatever they had.
        If UBound(arraysplt) > 0 Then
            Me.txtstartipadd1.Text = arraysplt(0)
            Me.txtstartipadd2.Text = arraysplt(1)
            Me.txtstartipadd3.Text = arraysplt(2)
            Me.txtstartipadd4.Text = arraysplt(3)
        End If
    End Sub

    ''' <summary>
    ''' Accepts either the dotted form or a prefix length. Any other single-element value leaves
    ''' the mask boxes unchanged.
    ''' </summary>
    Private Sub dispipmask(ByVal pcmaskadd As String)
        Dim arraysplt() As String
        arraysplt = Split(pcmaskadd, ".")
        ' Any value containing a dot takes this branch, so the prefix branch below only ever sees
        ' text without dots.
        If UBound(arraysplt) > 0 Then
            Me.txtsubnetmask1.Text = arraysplt(0)
            Me.txtsubnetmask2.Text = arraysplt(1)
            Me.txtsubnetmask3.Text = arraysplt(2)
            Me.txtsubnetmask4.Text = arraysplt(3)
        Else
            ' A prefix length n means n leading one bits, shown octet by octet: a /24 prefix is
            ' 255.255.255.0.
            If IsNumeric(pcmaskadd) Then
                Dim maskbits As Long = (4294967295L << (32 - CInt(pcmaskadd))) And 4294967295L
                ' Each octet is taken by shifting its byte down to the lowest eight bits and
                ' masking with 255. The Long result reaches Text through implicit conversion to
                ' its decimal string.
                Me.txtsubnetmask1.Text = (maskbits >> 24) And 255
                Me.txtsubnetmask2.Text = (maskbits >> 16) And 255
                Me.txtsubnetmask3.Text = (maskbits >> 8) And 255
                Me.txtsubnetmask4.Text = maskbits And 255
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same split-and-fill rule as dispipadd, applied to the four default gateway boxes.
    ''' </summary>
    Private Sub dispipdefgate(ByVal defgate As String)
        Dim arraysplt() As String
        arraysplt = Split(defgate, ".")
        If UBound(arraysplt) > 0 Then
            Me.txtdefgate1.Text = arraysplt(0)
            Me.txtdefgate2.Text = arraysplt(1)
            Me.txtdefgate3.Text = arraysplt(2)
            Me.txtdefgate4.Text = arraysplt(3)
        End If
    End Sub

    ''' <summary>
    ''' Same split-and-fill rule, for the preferred DNS boxes; a value with no dot leaves them
    ''' unchanged.
    ''' </summary>
    Private Sub dispprefdns(ByVal prdns As String)
        Dim arraysplt() As String
        arraysplt = Split(prdns, ".")
        If UBound(arraysplt) > 0 Then
            Me.txtprefdns1.Text = arraysplt(0)
            Me.txtprefdns2.Text = arraysplt(1)
            Me.txtprefdns3.Text = arraysplt(2)
            Me.txtprefdns4.Text = arraysplt(3)
        End If
    End Sub

    ''' <summary>
    ''' Same split-and-fill rule, for the alternate DNS boxes; a value with no dot leaves them
    ''' unchanged.
    ''' </summary>
    Private Sub dispaltdns(ByVal aldns As String)
        Dim arraysplt() As String
        arraysplt = Split(aldns, ".")
        If UBound(arraysplt) > 0 Then
            Me.txtaltdns1.Text = arraysplt(0)
            Me.txtaltdns2.Text = arraysplt(1)
            Me.txtaltdns3.Text = arraysplt(2)
            Me.txtaltdns4.Text = arraysplt(3)
        End If
    End Sub

    ''' <summary>
    ''' Puts every address field into automatic mode: all IP, mask, gateway and DNS boxes are
    ''' disabled and emptied, and their labels disabled. It does not touch any radio button, so
    ''' callers set the option pair themselves before or after calling it.
    ''' </summary>
    Private Sub enabledisipaddctls()
        Me.txtstartipadd1.Enabled = False
        Me.txtstartipadd1.Text = ""
        Me.txtstartipadd2.Enabled = False
        Me.txtstartipadd2.Text = ""
        Me.txtstartipadd3.Enabled = False
        Me.txtstartipadd3.Text = ""
        Me.txtstartipadd4.Enabled = False
        Me.txtstartipadd4.Text = ""
        Me.txtsubnetmask1.Enabled = False
        Me.txtsubnetmask1.Text = ""
        Me.txtsubnetmask2.Enabled = False
        Me.txtsubnetmask2.Text = ""
        Me.txtsubnetmask3.Enabled = False
        Me.txtsubnetmask3.Text = ""
        Me.txtsubnetmask4.Enabled = False
        Me.txtsubnetmask4.Text = ""
        Me.txtdefgate1.Enabled = False
        Me.txtdefgate1.Text = ""
        Me.txtdefgate2.Enabled = False
        Me.txtdefgate2.Text = ""
        Me.txtdefgate3.Enabled = False
        Me.txtdefgate3.Text = ""
        Me.txtdefgate4.Enabled = False
        Me.txtdefgate4.Text = ""
        Me.lblstartipaddress.Enabled = False
        Me.lblsubnetmask.Enabled = False
        Me.lbldefgateway.Enabled = False

        Me.txtprefdns1.Enabled = False
        Me.txtprefdns1.Text = ""
        Me.txtprefdns2.Enabled = False
        Me.txtprefdns2.Text = ""
        Me.txtprefdns3.Enabled = False
        Me.txtprefdns3.Text = ""
        Me.txtprefdns4.Enabled = False
        Me.txtprefdns4.Text = ""
        Me.txtaltdns1.Enabled = False
        Me.txtaltdns1.Text = ""
        Me.txtaltdns2.Enabled = False
        Me.txtaltdns2.Text = ""
        Me.txtaltdns3.Enabled = False
        Me.txtaltdns3.Text = ""
        Me.txtaltdns4.Enabled = False
        Me.txtaltdns4.Text = ""
        Me.lblprefdnsserver.Enabled = False
        Me.lblaltdnsserver.Enabled = False
    End Sub

    ''' <summary>
    ''' Commits staged configuration, keeping the previous permanent state as a rollback copy, for
    ''' the jconfig file and for each table group. Each statement runs separately with no enclosing
    ''' transaction. An exception partway through therefore leaves the earlier groups promoted and
    ''' the later ones untouched, and skips the config file copy at the end.
    ''' </summary>
    Private Sub commit_check()
        Dim filr As Integer
        Dim line As String

        ' FreeFile returns the lowest unused file number. It is called again only after the first
        ' FileOpen, so the two handles differ; calling it twice before opening would return the
        ' same number both times.
        filr = FreeFile()
        FileOpen(filr, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)
        Dim filsave As Integer
        filsave = FreeFile()
        ' OpenMode.Output creates the rollback file or truncates an existing one, so any earlier
        ' rollback content is lost before the copy starts.
        FileOpen(filsave, App_path() & "\jconfig_roolback.jcf", OpenMode.Output)

        ' Copies line by line. LineInput strips each line ending and PrintLine writes one back, so
        ' the copy always ends with a line break.
        Do While EOF(filr) = False
            line = LineInput(filr)

            PrintLine(filsave, line)
        Loop
        FileClose(filr)
        FileClose(filsave)

        Dim cmd As OleDbCommand

        ' Each table group follows the same four steps, and their order matters: clear _roll, copy
        ' the current _pmt rows into it, clear _pmt, then copy _temp into _pmt. Copying _pmt
        ' before clearing it is what preserves the old state; swapping the middle steps would
        ' leave the rollback table empty. INSERT ... SELECT * requires the three tables of a group
        ' to share one column layout.
        cmd = New OleDbCommand("DELETE * from interface_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO interface_details_roll SELECT * FROM interface_details_pmt", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDbCommand("DELETE * from interface_details_pmt", con)
        cmd.ExecuteNonQuery()

        ' The _temp table is only read, so the staged rows are still there after the commit.
        cmd = New OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from static_routes_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO static_routes_roll SELECT * FROM static_routes_pmt", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDbCommand("DELETE * from static_routes_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO static_routes_pmt SELECT * FROM static_routes_temp", con)
        cmd.ExecuteNonQuery()
        '------------------------------------route filter-----------------------------------------------------

        cmd = New OleDbCommand("DELETE * from from_matchconditions_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO from_matchconditions_roll SELECT * FROM from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDbCommand("DELETE * from from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO from_matchconditions_pmt SELECT * FROM from_matchconditions_temp", con)
        cmd.ExecuteNonQuery()
        '-----------------------------------to_matchconditions-----------------------------------------------
        cmd = New OleDbCommand("DELETE * from to_matchconditions_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO to_matchconditions_roll SELECT * FROM to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO to_matchconditions_pmt SELECT * FROM to_matchconditions_temp", con)
        cmd.ExecuteNonQuery()
        '----------------------------------then_actions_pmt---------------------------------------------------
        cmd = New OleDbCommand("DELETE * from then_actions_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO then_actions_roll SELECT * FROM then_actions_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from then_actions_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO then_actions_pmt SELECT * FROM then_actions_temp", con)
        cmd.ExecuteNonQuery()
        '------------------------------policy groups------------------------------------------------

        cmd = New OleDbCommand("DELETE * from gropus_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO gropus_roll SELECT * FROM gropus_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from gropus_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO gropus_pmt SELECT * FROM gropus_temp", con)
        cmd.ExecuteNonQuery()

        '********************************OSPF*********************************************************
        cmd = New OleDbCommand("DELETE * from neighbors_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO neighbors_roll SELECT * FROM neighbors_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from neighbors_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO neighbors_pmt SELECT * FROM neighbors_temp", con)
        cmd.ExecuteNonQuery()
        '-------------------------- area table----------------

        cmd = New OleDbCommand("DELETE * from area_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO area_roll SELECT * FROM area_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from area_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO area_pmt SELECT * FROM area_temp", con)
        cmd.ExecuteNonQuery()
        '----------------------------------------------------------------------
        cmd = New OleDbCommand("DELETE * from ospf_interfaces_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO ospf_interfaces_roll SELECT * FROM ospf_interfaces_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from ospf_interfaces_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO ospf_interfaces_pmt SELECT * FROM ospf_interfaces_temp", con)
        cmd.ExecuteNonQuery()
        '************************************ospf neighbors*******************************************
        cmd = New OleDbCommand("DELETE * from ospf_neighbors_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO ospf_neighbors_roll SELECT * FROM ospf_neighbors_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from ospf_neighbors_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("INSERT INTO ospf_neighbors_pmt SELECT * FROM ospf_neighbors_temp", con)
        cmd.ExecuteNonQuery()
        '----------------------------------------------------------------------

        '***********************************end of ospf neighbors################################
        'vlan details
        cmd = New OleDbCommand("delete * from vlan_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into vlan_details_roll select * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into vlan_details_pmt select * from vlan_details_temp", con)
        cmd.ExecuteNonQuery()

        'vlanint
        cmd = New OleDbCommand("delete * from vlan_interfacedet_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into vlan_interfacedet_roll select * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into vlan_interfacedet_pmt select * from vlan_interfacedet_temp", con)
        cmd.ExecuteNonQuery()

        'poe

        cmd = New OleDbCommand("delete * from poe_intdetails_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into poe_intdetails_roll select * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into poe_intdetails_pmt select * from poe_intdetails_temp", con)
        cmd.ExecuteNonQuery()
        '-------------------------------------------------------
        cmd = New OleDbCommand("delete * from poe_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into poe_details_roll select * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into poe_details_pmt select * from poe_details_temp", con)
        cmd.ExecuteNonQuery()
        'stp

        cmd = New OleDbCommand("delete * from stp_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into stp_details_roll select * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into stp_details_pmt select * from stp_details_temp", con)
        cmd.ExecuteNonQuery()
        '------------------------------------------------------------------------
        cmd = New OleDbCommand("delete * from stp_interfacedet_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into stp_interfacedet_roll select * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into stp_interfacedet_pmt select * from stp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()
        'vstp
        cmd = New OleDbCommand("delete * from vstp_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into vstp_details_roll select * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into vstp_details_pmt select * from vstp_details_temp", con)
        cmd.ExecuteNonQuery()
        'vstp detals
        cmd = New OleDbCommand("delete * from vstp_interfacedet_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into vstp_interfacedet_roll select * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into vstp_interfacedet_pmt select * from vstp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()

        'bgp holdtime table 

        cmd = New OleDbCommand("delete * from BGP_details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into BGP_details_roll select * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into BGP_details_pmt select * from BGP_details_temp", con)
        cmd.ExecuteNonQuery()
        'bgp neg
        cmd = New OleDbCommand("delete * from BGP_negdetails_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into BGP_negdetails_roll select * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into BGP_negdetails_pmt select * from BGP_negdetails_temp", con)
        cmd.ExecuteNonQuery()


        ' The interface hold-time group sits beside the BGP groups but uses the same four steps as
        ' every other group.
        cmd = New OleDbCommand("delete * from interface_holdtime_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into interface_holdtime_roll select * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into interface_holdtime_pmt select * from interface_holdtime_temp", con)
        cmd.ExecuteNonQuery()
        '-----------------------mpls detals
        cmd = New OleDbCommand("delete * from MPLS_det_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into MPLS_det_roll select * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into MPLS_det_pmt select * from MPLS_det_temp", con)
        cmd.ExecuteNonQuery()
        '------------------------ipv6 info--------------------------------
        cmd = New OleDbCommand("delete * from IPV6_Info_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into IPV6_Info_roll select * from IPV6_Info_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from IPV6_Info_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into IPV6_Info_pmt select * from IPV6_Info_temp", con)
        cmd.ExecuteNonQuery()
        'acl-----------------------------------------------
        cmd = New OleDbCommand("delete * from ACL_rol", con)
        ' Same four steps, except that the rollback table for this group and the next is named
        ' with the _rol suffix.
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into ACL_rol select * from ACL_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from ACL_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into ACL_pmt select * from ACL_temp", con)
        cmd.ExecuteNonQuery()
        'acl filters in interfcace-----------------------------------------------
        cmd = New OleDbCommand("delete * from ACLfilterinout_rol", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into ACLfilterinout_rol select * from ACLfilterinout_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from ACLfilterinout_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into ACLfilterinout_pmt select * from ACLfilterinout_temp", con)
        cmd.ExecuteNonQuery()
        '=================================================================================================
        Me.insert_update_nattables()
        '----------------------------------------------------------------------------------------------------
        'insertion for dhcp table
        Me.insert_update_dhcptable()

        ' The NAT and DHCP groups, handled by the two helpers called just above, finish before the
        ' staged config file replaces the permanent one. This way the file is only rewritten after
        ' every table step has succeeded.
        Dim ficonf_tmp As Integer
        ficonf_tmp = FreeFile()
        FileOpen(ficonf_tmp, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)

        Dim ficonf_master As Integer
        ficonf_master = FreeFile()
        ' Opening jconfig_pmt.jcf for output truncates it, which is why it was copied to
        ' jconfig_roolback.jcf at the start of this method. If jconfig_tmp.jcf is missing, the
        ' Input open above throws first and the permanent file is left as it was.
        FileOpen(ficonf_master, App_path() & "\jconfig_pmt.jcf", OpenMode.Output)

        Do While EOF(ficonf_tmp) = False
            line = LineInput(ficonf_tmp)


            PrintLine(ficonf_master, line)
        Loop
        FileClose(ficonf_tmp)
        FileClose(ficonf_master)

    End Sub

    ''' <summary>
    ''' Applies the clear-roll, copy-pmt, clear-pmt, copy-temp sequence to the DHCP_Details tables.
    ''' commit_check calls it after the NAT helper.
    ''' </summary>
    Private Sub insert_update_dhcptable()
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand("delete * from DHCP_Details_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into DHCP_Details_roll select * from DHCP_Details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from DHCP_Details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into DHCP_Details_pmt select * from DHCP_Details_temp", con)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Promotes the five NAT groups (source rule, source pool, destination rule, destination pool
    ''' and static) with the same four steps for each group. Like the rest of commit_check, a
    ''' failure partway through leaves earlier groups already promoted.
    ''' </summary>
    Private Sub insert_update_nattables()
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand("delete * from sourcenat_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into sourcenat_roll select * from sourcenat_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from sourcenat_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into sourcenat_pmt select * from sourcenat_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from sourcenatpool_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into sourcenatpool_roll select * from sourcenatpool_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from sourcenatpool_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into sourcenatpool_pmt select * from sourcenatpool_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from destnat_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into destnat_roll select * from destnat_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from destnat_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into destnat_pmt select * from destnat_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from destnatpool_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into destnatpool_roll select * from destnatpool_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from destnatpool_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into destnatpool_pmt select * from destnatpool_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from staticnat_roll", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into staticnat_roll select * from staticnat_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from staticnat_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("insert into staticnat_pmt select * from staticnat_temp", con)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Runs when the user clicks the automatic DNS option. It disables and empties both DNS address
    ''' rows and their labels and leaves the IP, mask and gateway boxes alone.
    ''' </summary>
    Private Sub optdnsserveraddauto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optdnsserveraddauto.Click

        Me.txtprefdns1.Enabled = False
        Me.txtprefdns1.Text = ""
        Me.txtprefdns2.Enabled = False
        Me.txtprefdns2.Text = ""
        Me.txtprefdns3.Enabled = False
        Me.txtprefdns3.Text = ""
        Me.txtprefdns4.Enabled = False
        Me.txtprefdns4.Text = ""
        Me.txtaltdns1.Enabled = False
        Me.txtaltdns1.Text = ""
        Me.txtaltdns2.Enabled = False
        Me.txtaltdns2.Text = ""
        Me.txtaltdns3.Enabled = False
        Me.txtaltdns3.Text = ""
        Me.txtaltdns4.Enabled = False
        Me.txtaltdns4.Text = ""
        Me.lblprefdnsserver.Enabled = False
        Me.lblaltdnsserver.Enabled = False

        ' Unchecks the manual DNS option explicitly so the pair never shows both options checked.
        If Me.optusefollodnsserveradd.Checked = True Then
            Me.optusefollodnsserveradd.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Re-enables both DNS rows and their labels without clearing or filling them, so any text they
    ''' still hold is kept. It then unchecks the automatic DNS option so only one option of the pair
    ''' stays checked.
    ''' </summary>
    Private Sub optusefollodnsserveradd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optusefollodnsserveradd.Click
        Me.txtprefdns1.Enabled = True
        Me.txtprefdns2.Enabled = True
        Me.txtprefdns3.Enabled = True
        Me.txtprefdns4.Enabled = True
        Me.txtaltdns1.Enabled = True
        Me.txtaltdns2.Enabled = True
        Me.txtaltdns3.Enabled = True
        Me.txtaltdns4.Enabled = True
        Me.lblprefdnsserver.Enabled = True
        Me.lblaltdnsserver.Enabled = True
        If Me.optdnsserveraddauto.Checked = True Then
            Me.optdnsserveraddauto.Checked = False
        End If
    End Sub


End Class
