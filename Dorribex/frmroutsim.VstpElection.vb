' Builds the spanning-tree interface report for the current device: VLAN 1 rows come from tempstp,
' and any other VLAN first runs an election that writes port roles into tempvstp. The election
' picks a root switch for the VLAN by lowest bridge priority, then lowest MAC. It marks the root's
' connected ports as designated and each neighbor's port toward the root as a root port. Links
' between two neighbors go to the end with the better priority or MAC, and switches two hops out
' get a root port toward the best neighbor they reach. All queries share the form's connection
' con, and tempvstp is cleared at the start of each election, so it only ever holds one VLAN's
' result.
Imports System.Data.OleDb

Partial Public Class frmroutsim
    Inherits Form

#Region "Spanning Tree Info"

    ''' <summary>
    ''' Returns the whole report text. commands(4) is used as the VLAN number: 1 takes the tempstp
    ''' path, and any other value takes the per-VLAN election path.
    ''' </summary>
    Private Function functoret_spanningtree_interfacevlanid() As String
        Dim total As String
        Dim rd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim devnum As Integer
        Dim intfnames() As String
        Dim rport As String
        Dim rport_cost As Long
        Dim role As String = ""
        Dim stat As String = ""
        ' devnum stays 0 when no device name matches, and that 0 then goes into the interface
        ' query further down, which then finds no rows.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", If(system_device, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            devnum = rd(0)
        End If
        rd.Close()

        If commands(4) = 1 Then

            ' intfnames starts with one empty slot; each read fills the last slot and then grows
            ' the array by one, so the filled entries are 0 to UBound-1, which is where the loop
            ' below stops.
            ReDim intfnames(0)

            ' proctosel_desport fills tempstp, and the reader below depends on it, so it must run
            ' before that query.
            proctosel_desport()
            total = "Spanning tree interface parameters for VLAN 1" & vbNewLine
            total = total & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbNewLine
            ' The same functofndmacadd value is printed as the designated bridge ID on every row,
            ' including the BLK rows added later.
            rport = functofndmacadd(system_device)
            cmd = New OleDbCommand("select * from tempstp where devname=?", con)
            cmd.Parameters.AddWithValue("?", If(system_device, ""))
            rd = cmd.ExecuteReader
            ' Each tempstp row for the device is one port that already has a role: column 3 True
            ' prints RP/FWD, otherwise column 4 True prints DESG/FWD.
            While rd.Read
                Dim desigport As String
                desigport = rd(2)
                ' findportpriority is given the bare port name; ".0" is appended only for display,
                ' after the lookup.
                rport_cost = findportpriority(desigport)
                desigport = rd(2) & ".0"

                Dim isdesig As Boolean = rd(3)
                Dim isdisc As Boolean = rd(4)
                ' role and stat are declared outside the loop, so a row with both flags False
                ' keeps the previous row's labels (empty strings on the first row).
                If (isdesig) Then
                    role = "RP"
                    stat = "FWD"
                ElseIf (isdisc) Then
                    role = "DESG"
                    stat = "FWD"
                End If
                ' Columns are padded to fixed widths with Space; for example "Fa0/1.0" (7 chars)
                ' gets 6 spaces to fill 13. A value longer than its width makes the count
                ' negative, and Space then throws ArgumentException. rport_cost fills both the
                ' port ID and designated port ID columns, and the cost column is always "19".
                total = total & desigport & Space(13 - Len(desigport)) & rport_cost & Space(9 - Len(CStr(rport_cost))) _
                    & rport_cost & Space(20 - Len(CStr(rport_cost))) & rport & Space(22 - Len(rport)) _
                    & "19" & Space(11 - Len("19")) & stat & Space(7 - Len(stat)) _
                    & role & vbNewLine
            End While
            rd.Close()

            'blk/dis
            cmd = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devnum & " and next_dev<>'UA'" _
                                   , con)
            ' Reads every connected interface of the device, skipping those whose next_dev is
            ' 'UA', using the devnum found by the first query.
            rd = cmd.ExecuteReader
            While rd.Read
                intfnames(UBound(intfnames, 1)) = rd(0)
                ReDim Preserve intfnames(UBound(intfnames, 1) + 1)
            End While
            rd.Close()

            ' Any connected interface with no tempstp row for this device is printed as BLK with
            ' role DIS, after all the tempstp rows.
            For i As Integer = 0 To UBound(intfnames, 1) - 1
                cmd = New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", intfnames(i))
                rd = cmd.ExecuteReader
                ' Calling Read on an empty reader only returns False; no column of it is used.
                If rd.HasRows = False Then
                    rd.Read()
                    Dim desigport As String
                    desigport = intfnames(i)
                    rport_cost = findportpriority(desigport)
                    desigport = intfnames(i) & ".0"
                    total = total & desigport & Space(13 - Len(desigport)) & rport_cost & Space(9 - Len(CStr(rport_cost))) _
                                       & rport_cost & Space(20 - Len(CStr(rport_cost))) & rport & Space(22 - Len(rport)) _
                                       & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) _
                                       & "DIS" & vbNewLine
                End If
                rd.Close()
            Next
        Else

            ' Runs the election into tempvstp first, because functo_retvstpinfo builds the text
            ' from that table.
            display_vstp_vlaninfo(commands(4))
            total = functo_retvstpinfo()

        End If

        Return total

    End Function

    ''' <summary>
    ''' The election runs only when the VLAN has more than one vstp_details_pmt row; with 0 or 1
    ''' rows it returns without clearing tempvstp, so the table keeps whatever it held before.
    ''' </summary>
    Private Sub display_vstp_vlaninfo(vlannum As Integer)
        ' A count() query always returns exactly one row, so HasRows is True here and the reader
        ' is closed before the branch.
        Dim cmd As OleDbCommand = New OleDbCommand("select count(dev_name) from vstp_details_pmt where vlan_id=" & vlannum, con)
        Dim rd As OleDbDataReader = cmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            Dim count As Integer = rd(0)
            rd.Close()
            If count > 1 Then
                proctosel_desport_forvstp(vlannum)
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the port roles for one VLAN into tempvstp in three passes: the root's own ports, each
    ''' direct neighbor's links, and links from neighbors to switches two hops away.
    ''' </summary>
    Private Sub proctosel_desport_forvstp(vlannum As Integer)

        ' Deletes every row, not only this VLAN's rows, so earlier results for other VLANs are
        ' gone after this call.
        Dim cmd As OleDbCommand = New OleDbCommand("delete * from tempvstp", con)
        cmd.ExecuteNonQuery()

        Dim vlnum As Integer = vlannum
        Dim fin_rs As String
        Dim rootname As String = ""
        Dim root_devnum As Integer

        ' Both lists start with one empty slot and are reset for each far switch, so entries
        ' gathered for one far switch do not carry over to the next.
        Dim arrpricrpinfo As Long() = New Long(0) {}
        Dim devvlnams As String() = New String(0) {}
        Dim rt_pri As Long
        Dim fin_dev As String
        Dim totalstr As String

        ' The result has the form "name#mac"; when no root is found it is "#", which gives
        ' rootname "" and skips all the work below.
        fin_rs = functofind_rootswitchforpvst(vlnum)

        Dim dev() As String = Split(fin_rs, "#")
        ' Splitting a string that contains "#" always gives at least two parts, so rootname is
        ' taken whenever the root function returned its usual form.
        If UBound(dev, 1) > 0 Then
            rootname = dev(0)
        End If

        ' This looks in stp_details_pmt; it gives 0 if the root has no row there, and the
        ' interface query then finds nothing.
        root_devnum = functofnddevid(rootname)

        If rootname <> "" Then

            ' nextname uses the same one-empty-slot growing pattern, with one entry per link, so a
            ' neighbor joined to the root by two links is listed twice.
            Dim nextname() As String = New String(0) {}

            cmd = New OleDbCommand("select interface_name,next_dev," _
                                   & "next_interface_name from interface_details_pmt where dev_num=" _
                                   & root_devnum & " and next_dev<>'UA'", con)
            Dim rd As OleDbDataReader = cmd.ExecuteReader()
            While rd.Read()
                nextname(UBound(nextname, 1)) = rd(1)
                ' Each connected port of the root is stored with rootswitch and desport set; the
                ' Boolean True is turned into the text True inside the SQL.
                cmd = New OleDbCommand("insert into tempvstp(rootswitch,devname,ports,desport,vlannum) values(" _
                                       & True & ",?,?," & True & "," & vlnum & ")", con)
                cmd.Parameters.AddWithValue("?", rootname)
                cmd.Parameters.AddWithValue("?", rd(0))
                cmd.ExecuteNonQuery()
                ReDim Preserve nextname(UBound(nextname, 1) + 1)
            End While
            rd.Close()

            ' For each neighbor of the root, its own connected links are read, ordered by
            ' next_dev.
            For i As Integer = 0 To UBound(nextname, 1) - 1

                Dim s1, s2 As String
                Dim nextdevnum As Integer
                nextdevnum = functofnddevid(nextname(i))
                cmd = New OleDbCommand("select interface_name,next_dev," _
                                       & "next_interface_name from interface_details_pmt where dev_num=" _
                                       & nextdevnum & " and next_dev<>'UA' order by next_dev", con)
                rd = cmd.ExecuteReader()

                While rd.Read
                    Dim isdev_processin As Boolean = False
                    fin_dev = rd(1)
                    ' A link that leads back to the root makes the neighbor's port rd(0) its root
                    ' port.
                    If fin_dev = rootname Then
                        cmd = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," & _
                                               True & "," & vlnum & ")", con)
                        cmd.Parameters.AddWithValue("?", nextname(i))
                        cmd.Parameters.AddWithValue("?", rd(0))
                        cmd.ExecuteNonQuery()
                    Else
                        ' A link to another neighbor of the root is settled by
                        ' insertupdatestptblforpvst. The same link is met again from the other
                        ' neighbor, and the delete-then-insert there keeps one row per winning
                        ' port.
                        For m As Integer = 0 To UBound(nextname, 1) - 1
                            If fin_dev = nextname(m) Then

                                s1 = nextname(i) & "#" & rd(0)
                                s2 = fin_dev & "#" & rd(2)
                                insertupdatestptblforpvst(s1, s2, vlnum)
                                isdev_processin = True
                                Exit For
                            End If
                        Next
                        ' The far end is neither the root nor a root neighbor, so it is a switch
                        ' two hops out. The lists are reset so that values from an earlier far
                        ' switch do not count here.
                        If isdev_processin = False Then
                            arrpricrpinfo = New Long(0) {}
                            devvlnams = New String(0) {}
                            nextdevnum = functofnddevid(rd(1))
                            cmd = New OleDbCommand("select interface_name,next_dev," _
                                                   & "next_interface_name from interface_details_pmt where dev_num=" _
                                                   & nextdevnum & " and next_dev<>'UA' order by next_dev", con)
                            Dim rd1 As OleDbDataReader = cmd.ExecuteReader()
                            ' Walks the far switch's links. For each link leading to a root
                            ' neighbor that has a vstp_details_temp row in this VLAN, it stores
                            ' that neighbor's priority and MAC at the same index of the two lists.
                            While rd1.Read()
                                For ix As Integer = 0 To UBound(nextname, 1) - 1
                                    If rd1(1) = nextname(ix) Then
                                        cmd = New OleDbCommand("select dev_name from vstp_details_temp where dev_name=?" _
                                                               & " and vlan_id=" & vlnum, con)
                                        cmd.Parameters.AddWithValue("?", rd1(1))
                                        Dim rd2 As OleDbDataReader = cmd.ExecuteReader()
                                        If rd2.HasRows Then
                                            rd2.Read()
                                            arrpricrpinfo(UBound(arrpricrpinfo, 1)) = func_tofindpriority(rd1(1), vlnum)
                                            ReDim Preserve arrpricrpinfo(UBound(arrpricrpinfo, 1) + 1)
                                            devvlnams(UBound(devvlnams, 1)) = functofndmacadd(rd1(1))
                                            ReDim Preserve devvlnams(UBound(devvlnams, 1) + 1)
                                            rd2.Close()
                                            Exit For
                                        End If
                                        rd2.Close()
                                    End If
                                Next
                                ' When the far switch's link leads back to neighbor i, neighbor
                                ' i's port on that link (next_interface_name) is stored as
                                ' designated.
                                If rd1(1) = nextname(i) Then
                                    cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," _
                                                           & True & "," & vlnum & ")", con)
                                    cmd.Parameters.AddWithValue("?", rd1(1))
                                    cmd.Parameters.AddWithValue("?", rd1(2))
                                    cmd.ExecuteNonQuery()
                                End If
                            End While
                            rd1.Close()

                            ' rt_pri starts from slot 0. If nothing was collected, slot 0 is 0 and
                            ' the loop does not run, so 0 sends control to the MAC branch. For
                            ' example, [8192, 4096] gives 4096.
                            rt_pri = arrpricrpinfo(0)
                            For j As Integer = 0 To UBound(arrpricrpinfo, 1) - 1
                                If arrpricrpinfo(j) < rt_pri Then
                                    rt_pri = arrpricrpinfo(j)
                                End If
                            Next
                            ' A minimum of 0 (nothing found) or 32768 is decided by lowest MAC in
                            ' string order instead; for example "0000.0c05" beats "0000.0c11".
                            If rt_pri = 0 Or rt_pri = 32768 Then
                                rt_pri = 32768
                                totalstr = devvlnams(0)
                                For l As Integer = 0 To UBound(devvlnams, 1) - 1
                                    If devvlnams(l) < totalstr Then
                                        totalstr = devvlnams(l)
                                    End If
                                Next
                                ' The winning MAC is mapped back to a device name, and the far
                                ' switch only gets a root port when that device is neighbor i.
                                cmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                                cmd.Parameters.AddWithValue("?", If(totalstr, ""))
                                Dim rd6 As OleDbDataReader = cmd.ExecuteReader()
                                If rd6.HasRows Then
                                    rd6.Read()
                                    If rd6(0) = nextname(i) Then
                                        ' rd8(0) is the far switch's own interface toward neighbor
                                        ' i; it is stored as the root port of the far switch
                                        ' rd(1), and only the first matching link is used.
                                        cmd = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=?" _
                                                               & " and dev_num=" & nextdevnum, con)
                                        cmd.Parameters.AddWithValue("?", nextname(i))
                                        Dim rd8 As OleDbDataReader = cmd.ExecuteReader()
                                        If rd8.HasRows Then
                                            rd8.Read()
                                            cmd = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," _
                                                                   & True & "," & vlnum & ")", con)
                                            cmd.Parameters.AddWithValue("?", rd(1))
                                            cmd.Parameters.AddWithValue("?", rd8(0))
                                            cmd.ExecuteNonQuery()
                                        End If
                                        rd8.Close()
                                    End If
                                End If
                                rd6.Close()
                            Else
                                ' The name comes from the first vstp_details_pmt row with this
                                ' priority in this VLAN.
                                fin_dev = functofinddevnameforvstp(rt_pri, vlnum)

                                ' The name found by priority can be any switch in the VLAN with
                                ' that priority, not only one of the collected neighbors; a root
                                ' port is written only when it is neighbor i. fin_dev is
                                ' overwritten here, so the far switch is taken from rd(1) below.
                                If fin_dev = nextname(i) Then
                                    cmd = New OleDbCommand("select interface_name,next_interface_name from " _
                                                           & "interface_details_pmt where next_dev=?" _
                                                           & " and dev_num=" & nextdevnum, con)
                                    cmd.Parameters.AddWithValue("?", nextname(i))
                                    Dim rd7 As OleDbDataReader = cmd.ExecuteReader()
                                    If rd7.HasRows Then
                                        rd7.Read()
                                        cmd = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," _
                                                               & True & "," & vlnum & ")", con)
                                        cmd.Parameters.AddWithValue("?", rd(1))
                                        cmd.Parameters.AddWithValue("?", rd7(0))
                                        cmd.ExecuteNonQuery()
                                    End If
                                    rd7.Close()
                                End If
                            End If

                        End If

                    End If

                End While
                rd.Close()

            Next

        End If

    End Sub

    ''' <summary>
    ''' The return type is Object. It returns Nothing when there is no row, and that becomes 0 when
    ''' stored in the Long list of the caller.
    ''' </summary>
    Private Function func_tofindpriority(tdevname As String, vlannum As Integer)
        Dim priority
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        cmd = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", tdevname)
        rd = cmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            priority = rd(0)
        End If
        rd.Close()
        Return priority
    End Function

    ''' <summary>
    ''' This returns Nothing when no switch in the VLAN has this priority.
    ''' </summary>
    Private Function functofinddevnameforvstp(priority As Long, vlannum As Integer) As String
        Dim devname As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        ' The priority is concatenated into the SQL while the VLAN is a parameter; the name is
        ' from the first row the provider returns.
        cmd = New OleDbCommand("select dev_name from vstp_details_pmt where bridge_priority=" & priority & " and vlan_id=?", con)
        cmd.Parameters.AddWithValue("?", vlannum)
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            devname = rd(0)
        End If
        rd.Close()
        Return devname
    End Function

    ''' <summary>
    ''' s1 and s2 are "device#interface" for the two ends of a link, and each must contain "#" or
    ''' index 1 throws. The end with lower priority, then lower MAC, has its port row replaced by a
    ''' desport row; the other end's rows are left as they are.
    ''' </summary>
    Private Sub insertupdatestptblforpvst(s1 As String, s2 As String, vlannum As Integer)

        Dim arr_st1() As String = Split(s1, "#")
        Dim arr_st2() As String = Split(s2, "#")
        Dim pri1 As Long
        Dim pri2 As Long
        Dim cmd As OleDbCommand
        Dim devn1 As String = arr_st1(0)
        Dim intfn1 As String = arr_st1(1)
        Dim devn2 As String = arr_st2(0)
        Dim intfn2 As String = arr_st2(1)
        Dim rd As OleDbDataReader

        ' pri1 and pri2 stay 0 when a switch has no row, so such a switch wins against any switch
        ' with a positive priority.
        cmd = New OleDbCommand("select bridge_priority from " _
                               & "vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", devn1)
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            pri1 = rd(0)
        End If
        rd.Close()
        cmd = New OleDbCommand("select bridge_priority from " _
                       & "vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", devn2)
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            pri2 = rd(0)
        End If
        rd.Close()

        ' For example, pri1 4096 against pri2 32768 makes intfn1 on devn1 the designated port.
        If pri1 < pri2 Then
            ' The delete runs before the insert so that a port reached a second time, or already
            ' stored under another role, ends with a single desport row.
            cmd = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum=" & vlannum, con)
            cmd.Parameters.AddWithValue("?", devn1)
            cmd.Parameters.AddWithValue("?", intfn1)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & _
                                   True & "," & vlannum & ")", con)
            cmd.Parameters.AddWithValue("?", devn1)
            cmd.Parameters.AddWithValue("?", intfn1)
            cmd.ExecuteNonQuery()
        ElseIf pri2 < pri1 Then
            cmd = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum=" & vlannum, con)
            cmd.Parameters.AddWithValue("?", devn2)
            cmd.Parameters.AddWithValue("?", intfn2)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & _
                                   True & "," & vlannum & ")", con)
            cmd.Parameters.AddWithValue("?", devn2)
            cmd.Parameters.AddWithValue("?", intfn2)
            cmd.ExecuteNonQuery()
        ElseIf pri1 = pri2 Then
            Dim mac1, mac2 As String
            mac1 = functofndmacadd(devn1)
            mac2 = functofndmacadd(devn2)
            ' Equal MACs fall through to the Else branch, so devn2 wins a full tie.
            If mac1 < mac2 Then
                cmd = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum = " & vlannum, con)
                cmd.Parameters.AddWithValue("?", devn1)
                cmd.Parameters.AddWithValue("?", intfn1)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & _
                                       True & "," & vlannum & ")", con)
                cmd.Parameters.AddWithValue("?", devn1)
                cmd.Parameters.AddWithValue("?", intfn1)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("delete from tempvstp where devname=? and ports=?and vlannum=" & vlannum, con)
                cmd.Parameters.AddWithValue("?", devn2)
                cmd.Parameters.AddWithValue("?", intfn2)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & _
                                       True & "," & vlannum & ")", con)
                cmd.Parameters.AddWithValue("?", devn2)
                cmd.Parameters.AddWithValue("?", intfn2)
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns "name#mac" for the root of the VLAN, or "#" when no switch qualifies.
    ''' </summary>
    Private Function functofind_rootswitchforpvst(vlnum As Integer) As String

        Dim priority As Long
        Dim devnum As Integer
        Dim rootst As String = ""
        Dim count As Integer
        Dim rootswmac As String = ""
        Dim fin_rs As String
        Dim my_mac(0) As String

        Dim sfcmd As String

        ' The minimum is taken over vstp_details_pmt for this VLAN. The row read is the first
        ' vstp_details_temp row at that priority in this VLAN.
        sfcmd = "select dev_num,dev_name,bridge_priority from vstp_details_temp where vlan_id=? and bridge_priority=(select min(bridge_priority) from vstp_details_pmt where vlan_id=" & vlnum & ")"
        Dim cmd As OleDbCommand = New OleDbCommand(sfcmd, con)
        cmd.Parameters.AddWithValue("?", vlnum)
        ' With no row, priority stays 0 and rootst stays "", so the count below counts rows at
        ' priority 0.
        Dim rd As OleDbDataReader = cmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            devnum = rd(0)
            rootst = rd(1)
            priority = rd(2)
        End If
        rd.Close()

        ' The count decides the path: more than one switch at the lowest priority needs a MAC
        ' tie-break, and exactly one needs only its MAC.
        cmd = New OleDbCommand("select count(bridge_priority) from vstp_details_pmt where bridge_priority=" _
                               & priority & " and vlan_id=" & vlnum, con)
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            count = rd(0)
        End If
        rd.Close()

        If count <> 0 Then
            ' On a tie, the MACs of the switches in the VLAN at the lowest priority are collected,
            ' and the lowest MAC wins.
            If count > 1 Then

                ' roots and my_mac use the one-empty-slot pattern. my_mac grows once per name even
                ' when no MAC is found, so its indexes line up with roots and a missing MAC leaves
                ' that slot as Nothing.
                Dim roots(0) As String
                Dim rowcount As Integer = 0
                cmd = New OleDbCommand("select dev_name from vstp_details_pmt where vlan_id=" _
                                       & vlnum & " and bridge_priority=?", con)
                cmd.Parameters.AddWithValue("?", priority)
                rd = cmd.ExecuteReader
                While rd.Read
                    roots(UBound(roots, 1)) = rd(0)
                    ReDim Preserve roots(UBound(roots, 1) + 1)
                    rowcount = rowcount + 1
                End While
                rd.Close()

                If rowcount = 1 Then
                    rootst = roots(0)
                    cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", If(rootst, ""))
                    rd = cmd.ExecuteReader
                    If rd.HasRows Then
                        rd.Read()
                        rootswmac = rd(0)
                    End If
                    rd.Close()
                Else
                    For i As Integer = 0 To UBound(roots, 1) - 1
                        cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                        cmd.Parameters.AddWithValue("?", If(roots(i), ""))
                        rd = cmd.ExecuteReader
                        If rd.HasRows Then
                            rd.Read()
                            my_mac(UBound(my_mac, 1)) = rd(0)
                        End If
                        rd.Close()
                        ReDim Preserve my_mac(UBound(my_mac, 1) + 1)
                    Next
                    ' For example, A at 4096 with "0000.0c11" and B at 4096 with "0000.0c05" give
                    ' rootswmac "0000.0c05", and the lookup below turns it back into B.
                    rootswmac = my_mac(0)
                    For i As Integer = 0 To UBound(my_mac, 1) - 1
                        If my_mac(i) < rootswmac Then
                            rootswmac = my_mac(i)
                        End If
                    Next

                    cmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                    cmd.Parameters.AddWithValue("?", If(rootswmac, ""))
                    rd = cmd.ExecuteReader
                    If rd.HasRows Then
                        rd.Read()
                        rootst = rd(0)
                    End If
                    rd.Close()
                End If
            Else
                ' With exactly one switch, rootst from the first query is already the root, and
                ' only its MAC is fetched.
                If count = 1 Then
                    cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", If(rootst, ""))
                    rd = cmd.ExecuteReader
                    If rd.HasRows Then
                        rd.Read()
                        rootswmac = rd(0)
                    End If
                    rd.Close()
                End If
            End If
        End If

        ' For example "B#0000.0c05"; the caller splits this on "#".
        fin_rs = rootst & "#" & rootswmac
        Return fin_rs

    End Function

    ''' <summary>
    ''' Looks in stp_details_pmt, not the VLAN tables. It returns 0 when the name is not found, and
    ''' a Nothing name is searched as "".
    ''' </summary>
    Private Function functofnddevid(ByVal dev_name As String) As Integer
        Dim devnum As Integer
        Dim cmd As OleDbCommand = New OleDbCommand("select dev_num from stp_details_pmt where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(dev_name, ""))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            devnum = CType(rdr(0), Integer)
        End If
        rdr.Close()
        Return devnum

    End Function


#End Region

End Class
