Imports Microsoft.VisualBasic.PowerPacks
Imports System.IO
Imports System.Data.OleDb
Imports System.Management

Partial Public Class frmroutsim
    Inherits Form

    'function definition for loop to check nexthop details
    Private Sub condfor_k(ByVal k As Integer, ByVal uip_index As Integer, ByVal strSrcIFaceProt As String)
        ' Depth-first walk over the candidate addresses in IpAddress, from index k down to 0. Each
        ' pass takes the highest-index address that is not yet in used_ip, records it in used_ip
        ' and path, and hands it to fetch_otheripdet1. That function replies "flag#k": the flag
        ' says whether the destination was reached and k gives the index to try next. Addresses
        ' already in used_ip are treated as dead branches, so path is cut back to the hops before
        ' them and k moves down.
        Dim entry_chk As Boolean
        Dim ip_chkrslt As String
        Dim i As Integer
        Dim c As String = ""
        Dim intc As Integer
        Dim cresult() As String
        ' Declared without a type, so it is inferred as Boolean from False. It keeps its last
        ' value across passes whenever fetch_otheripdet1 returns an empty reply.
        Dim destip_chkflg = False
        While k >= 0
            ip_chkrslt = IpAddress(k)
            entry_chk = False
            ' This inner loop moves down past used candidates. It exits either with k on a fresh
            ' address that was just appended to path, or with k below 0.
            While k >= 0
                ip_chkrslt = IpAddress(k)
                ' This is a linear scan, and used_ip grows by one entry for every address visited,
                ' so each lookup costs more as the search goes on.
                For i = 0 To UBound(used_ip)
                    If ip_chkrslt = used_ip(i) Then
                        entry_chk = True
                        Exit For
                    End If
                Next
                If entry_chk = True Then
                    entry_chk = False
                    ' Backtracking truncates path to the hops before the used address. Index 0 is
                    ' handled separately because ReDim Preserve path(i - 1) with i = 0 would ask
                    ' for an upper bound of -1; instead path becomes a single empty slot, so the
                    ' loop below only ever sees i of 1 or more.
                    If path(0) = ip_chkrslt Then
                        ReDim path(0)
                    Else
                        For i = 0 To UBound(path)
                            If path(i) = ip_chkrslt Then
                                ReDim Preserve path(i - 1)
                                Exit For
                            End If
                        Next
                    End If
                    k -= 1
                Else
                    uip_index += 1
                    ' After a reset, path holds one empty slot, so the first hop reuses that slot
                    ' instead of leaving an empty entry at the front. Example: path {""} gives
                    ' intc = 0, while path {"A"} gives intc = 1.
                    If path(UBound(path)) <> "" Then
                        intc = UBound(path) + 1
                    Else
                        intc = UBound(path)
                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(intc)
                    used_ip(uip_index) = ip_chkrslt
                    path(intc) = ip_chkrslt
                    Exit While
                End If
            End While
            ' Every remaining candidate was already used, so there is nothing left to expand and
            ' the walk stops.
            If k < 0 Then
                Exit While
            End If
            ' uip_index and k are passed by value, yet fetch_otheripdet1 grows used_ip and path
            ' directly and may append further candidates to IpAddress. The only way its new
            ' position comes back is the returned string.
            c = fetch_otheripdet1(ip_chkrslt, strSrcIFaceProt, uip_index, intc, k)
            ' Resynchronises the local counter with used_ip, because the call above may have
            ' extended it.
            uip_index = UBound(used_ip)
            cresult = Split(c, "#")
            ' An empty reply (Nothing compares equal to "") leaves k unchanged. On the next pass
            ' IpAddress(k) is found in used_ip, so path is trimmed and k moves down. A reply such
            ' as "False#3" parses to the flag False and k = 3.
            If c <> "" Then
                destip_chkflg = CBool(cresult(0))
                k = CInt(cresult(1))
            End If
            ' calculate_path is reached only once the destination flag is set. Returning straight
            ' away skips the clearing of IpAddress below.
            If destip_chkflg = True Then
                calculate_path()
                Exit Sub
            End If
        End While
        ' The search ran out of candidates without reaching the destination, so the candidate list
        ' is cleared to one empty slot.
        ReDim IpAddress(0)
        uip_index += 1
    End Sub
    'function to fetch detils is destination is reached or next hop details need to be checked
    Private Function fetch_otheripdet1(ByVal src1_ip As String, ByVal strSrcIFaceProt As String, ByVal uip_index As Integer, ByVal uip_index2 As Integer, ByVal k As Integer) As String
        ' Examines one hop. It finds the interface that owns src1_ip, takes that interface's
        ' next-hop address and next device, and runs the subnet, import/export, inbound-filter and
        ' OSPF checks against them. It replies "True#k" when the destination is the next hop or
        ' one of the next device's interfaces. It replies "False#k" with a new candidate index
        ' when the search must go on or back off, and Nothing when there is no usable next hop.
        Dim fetch_frmdevirecord As OleDbCommand
        Dim reader_fetch As OleDbDataReader
        Dim ipchk_dev_nme As String = ""
        Dim ipchk_nexthop_ip As String = ""
        Dim ipchk_nexthop_inface As String = ""
        Dim input_strinform As String = ""
        Dim int_grprec_flag As Boolean = False
        Dim intinput_ipadd As Integer
        Dim ip_chk4 As Boolean
        Dim ip_chk5 As Boolean
        Dim ip_chk6 As Boolean
        Dim ip_chk7 As Boolean
        Dim ip_chk8 As Boolean
        Dim nxt_dev_inface As String
        Dim condtocheck_forl1 As Integer = 0
        Dim fresult As String = ""
        Dim destip_chkflg As Boolean = False
        Dim is_vlan As Boolean = True
        Dim checknext_dev1 As String = ""
        Dim ipgrp_avaliable As Boolean = False
        Dim ipaddress_field As String = ""
        Dim src_ip_addressprop As String = ""

        input_strinform = ""
        ' Items are read by position below, so the column order matters: 2 is next_interface_ip, 3
        ' next_dev, 4 interface_name, 6 interface_group and 7 next_interface_name.
        fetch_frmdevirecord = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? ", con)
        fetch_frmdevirecord.Parameters.AddWithValue("?", If(src1_ip, ""))
        reader_fetch = fetch_frmdevirecord.ExecuteReader()
        If reader_fetch.HasRows Then
            reader_fetch.Read()
            ipgrp_avaliable = False
            ' ipchk_dev_nme holds the name of the next device (next_dev), not the device that owns
            ' src1_ip. checknext_dev1 holds the local interface name.
            ipchk_dev_nme = reader_fetch.Item(3)
            ipchk_nexthop_ip = reader_fetch.Item(2)
            input_strinform = reader_fetch.Item(6)
            checknext_dev1 = reader_fetch.Item(4)
            ipchk_nexthop_inface = reader_fetch.Item(7)
            ' An empty or "UA" value marks an interface with no next-hop address. For these,
            ' ipgrp_avaliable stays False, which later keeps the search from advancing.
            If ipchk_nexthop_ip <> "" And ipchk_nexthop_ip <> "UA" Then
                ipaddress_field = ipchk_nexthop_ip
                ipgrp_avaliable = interfaceup_check(ipaddress_field)
            End If
        Else
            ' src1_ip is not a physical interface address, so it is resolved as a VLAN address
            ' instead, and then through vlan_interfacedet_pmt to the interface carrying that VLAN.
            reader_fetch.Close()
            fetch_frmdevirecord = New OleDbCommand("select * from vlan_details_pmt where address=?", con)
            fetch_frmdevirecord.Parameters.AddWithValue("?", If(src1_ip, ""))
            reader_fetch = fetch_frmdevirecord.ExecuteReader
            If reader_fetch.HasRows Then
                reader_fetch.Read()
                ' Column 8 supplies the device reference and column 1 the VLAN name for the next
                ' query. Both are read by position from select *, so the column layout of
                ' vlan_details_pmt must not change.
                intinput_ipadd = reader_fetch.Item(8)
                src_ip_addressprop = reader_fetch.Item(1)
            End If
            reader_fetch.Close()
            If src_ip_addressprop <> "" And src_ip_addressprop <> "UA" Then
                ' dev_ref is an Integer read from the table and concatenated into the SQL, while
                ' the VLAN name is passed as a parameter.
                fetch_frmdevirecord = New OleDbCommand("select * from vlan_interfacedet_pmt where vlan_name=? and dev_ref=" & intinput_ipadd, con)
                fetch_frmdevirecord.Parameters.AddWithValue("?", src_ip_addressprop)
                reader_fetch = fetch_frmdevirecord.ExecuteReader
                If reader_fetch.HasRows Then
                    reader_fetch.Read()
                    checknext_dev1 = reader_fetch.Item(0)
                End If
                reader_fetch.Close()
            End If
            ' checknext_dev1 can be non-empty here only if the VLAN lookup found an interface,
            ' because the first lookup branch did not run.
            If checknext_dev1 <> "" Then
                fetch_frmdevirecord = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_name = ? ", con)
                fetch_frmdevirecord.Parameters.AddWithValue("?", checknext_dev1)
                reader_fetch = fetch_frmdevirecord.ExecuteReader()
                If reader_fetch.HasRows Then
                    reader_fetch.Read()
                    ' A VLAN match counts as available without calling interfaceup_check. Setting
                    ' int_grprec_flag and ip_chk5 to True skips the subnet test below. is_vlan is
                    ' decided by checkl3_interface_defined_forswitch, using the device that owns
                    ' the matched interface.
                    ipgrp_avaliable = True
                    is_vlan = checkl3_interface_defined_forswitch(reader_fetch.Item(0), src1_ip)
                    ipchk_dev_nme = reader_fetch.Item(3)
                    ipchk_nexthop_ip = reader_fetch.Item(2)
                    input_strinform = reader_fetch.Item(6)
                    checknext_dev1 = reader_fetch.Item(4)
                    ipchk_nexthop_inface = reader_fetch.Item(7)
                    int_grprec_flag = True
                    ip_chk5 = True
                End If
            End If
        End If
        ' Closes whichever reader is still open; closing an OleDbDataReader that is already closed
        ' has no effect.
        reader_fetch.Close()
        'checking input_ipadd is already considered or not
        ip_chk4 = False
        ' ip_chk4 becomes True when the next hop is one of the source addresses. That refuses the
        ' advance below.
        For b = 0 To UBound(src_ipaddress)
            If ipchk_nexthop_ip = src_ipaddress(b) Then
                ip_chk4 = True
                Exit For
            End If
        Next
        'checking assigned ip subnet in switch table
        If ipchk_nexthop_ip <> "UA" And ipchk_nexthop_ip <> "" And ipchk_nexthop_ip <> "NA" And int_grprec_flag = False Then
            ip_chk5 = route_subnetcal(src1_ip)
        End If
        'checking input and output of export and import filter
        ip_chk6 = True
        ' The import and export checks apply only when strSrcIFaceProt is "r"; for any other
        ' protocol both flags stay True. Under "r", an interface with an empty group fails the
        ' import check outright.
        If strSrcIFaceProt = "r" Then
            ip_chk6 = False
            If input_strinform <> "" Then
                ip_chk6 = import_check(checknext_dev1)
            End If
        End If
        ip_chk7 = True
        If strSrcIFaceProt = "r" Then
            ip_chk7 = False
            If ipchk_nexthop_ip <> "UA" And ipchk_nexthop_ip <> "" And ipchk_nexthop_ip <> "NA" Then
                ip_chk7 = export_check(ipchk_nexthop_ip, ipchk_dev_nme)
            End If
        End If
        'checking input filter in nexthop 
        in_check = input_output_filtercheck(ipchk_nexthop_ip, "inbound_check")
        'ospf condition-
        ip_chk8 = True
        ' For "o", the source address and local interface are checked against the next hop and its
        ' interface name.
        If strSrcIFaceProt = "o" Then
            ip_chk8 = False
            ip_chk8 = ospf_cond_check(src1_ip, ipchk_nexthop_ip, checknext_dev1, ipchk_nexthop_inface)
        End If
        'if ipaddress is having import and export filter not applied then add it to ipaddress
        If ipchk_nexthop_ip <> "UA" And ipchk_nexthop_ip <> "" And ipchk_nexthop_ip <> "NA" And ip_chk4 = False And ip_chk5 = True And ipgrp_avaliable = True And ip_chk6 = True And ip_chk7 = True And ip_chk8 = True And in_check = True And is_vlan = True Then
            uip_index += 1
            ' Uses the same append rule as condfor_k: reuse a single empty slot, otherwise add a
            ' new one.
            If path(UBound(path)) <> "" Then
                uip_index2 = UBound(path) + 1
            Else
                uip_index2 = UBound(path)
            End If
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index2)
            used_ip(uip_index) = ipchk_nexthop_ip
            path(uip_index2) = ipchk_nexthop_ip
            ' The destination is the next hop itself. k is returned unchanged, and condfor_k then
            ' calls calculate_path.
            If ipchk_nexthop_ip = des_ip And ipgrp_avaliable = True And ip_chk8 = True Then
                destip_chkflg = True
                fresult = destip_chkflg & "#" & k
                Return fresult
            Else
                ' If the next hop is not the destination, each interface of the next device is
                ' tested as a possible destination before the search expands further.
                fetch_frmdevirecord = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
                fetch_frmdevirecord.Parameters.AddWithValue("?", If(ipchk_dev_nme, ""))
                reader_fetch = fetch_frmdevirecord.ExecuteReader()
                While reader_fetch.Read()
                    ipgrp_avaliable = False
                    ' ipgrp_avaliable is cleared for every row. A row with an empty, "UA" or
                    ' next-hop address therefore can never match des_ip below.
                    If reader_fetch.Item(1) <> "" And reader_fetch.Item(1) <> "UA" And reader_fetch.Item(1) <> ipchk_nexthop_ip Then
                        ipaddress_field = reader_fetch.Item(1)
                        nxt_dev_inface = reader_fetch.Item(3)
                        ipgrp_avaliable = interfaceup_check(ipaddress_field)
                        ip_chk8 = True
                        If strSrcIFaceProt = "o" Then
                            ip_chk8 = False
                            ip_chk8 = ospf_area_cond_check(ipchk_nexthop_ip, ipaddress_field, ipchk_nexthop_inface, nxt_dev_inface)
                        End If
                    End If
                    ' The reader is closed here because this early return bypasses the Close after
                    ' the loop.
                    If (reader_fetch.Item(1) = des_ip And ipgrp_avaliable = True) And ip_chk8 = True Then
                        destip_chkflg = True
                        fresult = destip_chkflg & "#" & k
                        reader_fetch.Close()
                        Return fresult
                    End If
                End While
                reader_fetch.Close()
                ' condtocheckfor_l1 counts the next device's eligible, unused interfaces.
                ' condfor_l1 uses that count to size the extension of IpAddress, so both functions
                ' must apply the same filter. Note that they take the address and interface-name
                ' arguments in different positions.
                condtocheck_forl1 = condtocheckfor_l1(ipchk_dev_nme, strSrcIFaceProt, ipchk_nexthop_ip, ipchk_nexthop_inface)
                fresult = condfor_l1(ipchk_dev_nme, ipchk_nexthop_ip, strSrcIFaceProt, ipchk_nexthop_inface, condtocheck_forl1, k)
                Return fresult
            End If
        ElseIf ipchk_nexthop_ip <> "UA" And ipchk_nexthop_ip <> "" And ipchk_nexthop_ip <> "NA" Then
            ' A next hop exists but failed a check. The address just tried is abandoned, k moves
            ' to the candidate below it, and the hop that condfor_k appended is dropped. Example:
            ' path {"A","B"} becomes {"A"}, and path {"A"} becomes {""}.
            k -= 1
            uip_index2 = UBound(path) - 1
            If uip_index2 < 0 Then
                ReDim path(0)
            Else
                ReDim Preserve path(uip_index2)
            End If
            fresult = destip_chkflg & "#" & k
            Return fresult
        End If
        ' There is no next hop ("UA", "NA", empty, or no matching row). Returning Nothing makes
        ' condfor_k keep k, so it backs off on its next pass.
        Return Nothing
    End Function
    'function to check the interface of nexthop device matches the destination of not
    Private Function condfor_liszero(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal k As Integer) As Boolean
        ' Reports whether the next hop is the destination and its interface is up. If not, path is
        ' cut back to the hops before IpAddress(k). k is passed by value, so its decrement is not
        ' seen by the caller; only the Boolean is returned.
        Dim destip_chkflg As Boolean
        Dim ipaddress_field As String
        Dim ipgrp_avail As Boolean
        Dim c11 As Integer
        Dim d As String
        destip_chkflg = False
        ipgrp_avail = False
        ipaddress_field = nexthop_ip1
        If ipaddress_field <> "" And ipaddress_field <> "UA" Then
            ipgrp_avail = interfaceup_check(ipaddress_field)
        End If
        If nexthop_ip1 = des_ip And ipgrp_avail = True Then
            destip_chkflg = True
        Else
            d = IpAddress(k)
            k -= 1
            'Remove already considered ip4address from arraysent as input for calculation of next device details
            For c11 = 0 To UBound(path)
                If path(c11) = d Then
                    ReDim Preserve path(c11 - 1)
                    Exit For
                End If
            Next
        End If
        Return destip_chkflg
    End Function
    ''' <summary>
    ''' Continues the search from the next device. With l &gt; 0, it appends that device's eligible,
    ''' unused interface addresses to the end of IpAddress and returns k at the last one appended,
    ''' so condfor_k explores the newest candidates first. With l = 0, it reports the destination if
    ''' the next hop is the destination and is up; otherwise it abandons IpAddress(k) and returns k
    ''' one lower.
    ''' </summary>
    Private Function condfor_l1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal k As Integer) As String
        Dim fetch_frmdevirecord1 As OleDbCommand
        Dim reader_fetch1 As OleDbDataReader
        Dim destip_chkflg_lc As Boolean
        Dim used_ipchk As Boolean
        Dim iplc As Integer
        Dim k2 As Integer
        Dim ip_chk3 As Boolean
        Dim ipaddress_field_lc As String
        Dim ipgrp_avail_lc As Boolean
        Dim nxt_dev_inface_lc As String
        Dim ip_chk8_lc As Boolean
        Dim fresult_l = ""

        If l > 0 Then
            destip_chkflg_lc = False
            fetch_frmdevirecord1 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt" & _
                                                    ".interface_ip,interface_details_pmt.int_status,interface_details_p" & _
                                                    "mt.interface_name FROM dev_names INNER JOIN interface_details_pm" & _
                                                    "t ON dev_names.dev_num = interface_details_pmt.dev_num where dev" & _
                                                    "_names.dev_name = ? ", con)
            fetch_frmdevirecord1.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
            reader_fetch1 = fetch_frmdevirecord1.ExecuteReader()
            ' This creates l new slots after the current end. Example: UBound(IpAddress) = 2 and l
            ' = 2 give iplc = 4 and k2 = 3, so entries go to indexes 3 and 4 and k becomes 4.
            iplc = l + UBound(IpAddress)
            k2 = UBound(IpAddress) + 1
            ' l must equal the number of rows accepted below. condtocheckfor_l1 computes it with
            ' the same tests, which keeps k2 within iplc.
            ReDim Preserve IpAddress(iplc)
            While reader_fetch1.Read()
                ipgrp_avail_lc = False
                ' Empty and "UA" addresses skip the up and OSPF tests. That leaves ipgrp_avail_lc
                ' False, so the row is rejected below.
                If reader_fetch1.Item(1) <> "" And reader_fetch1.Item(1) <> "UA" Then
                    ipaddress_field_lc = reader_fetch1.Item(1)
                    nxt_dev_inface_lc = reader_fetch1.Item(3)
                    ipgrp_avail_lc = interfaceup_check(ipaddress_field_lc)
                    ip_chk8_lc = True
                    If strSrcIFaceProt = "o" Then
                        ip_chk8_lc = False
                        ip_chk8_lc = ospf_area_cond_check(nexthop_ip1, ipaddress_field_lc, strNxtIFaceName, nxt_dev_inface_lc)
                    End If
                End If
                ' The next hop's own address is excluded here, and so is "Unassigned" in any
                ' letter case.
                If (reader_fetch1.Item(1) <> nexthop_ip1) And (reader_fetch1.Item(1) <> "UA" And reader_fetch1.Item(1) <> "") And (StrComp(reader_fetch1.Item(1), "Unassigned", CompareMethod.Text) <> 0) And ipgrp_avail_lc = True And ip_chk8_lc = True Then
                    used_ipchk = False
                    ' Addresses already in used_ip are not queued again, so a visited interface is
                    ' never revisited from this point.
                    For lc = 0 To UBound(used_ip)
                        If reader_fetch1.Item(1) = used_ip(lc) Then
                            used_ipchk = True
                            Exit For
                        End If
                    Next
                    If used_ipchk = False Then
                        IpAddress(k2) = reader_fetch1.Item(1)
                        k2 += 1
                    End If
                End If
            End While
            reader_fetch1.Close()
            ' If nothing qualified, k2 is still UBound + 1, so k ends at the old last index and
            ' the walk continues with the older candidates.
            k = k2 - 1
        ElseIf l = 0 Then
            ip_chk3 = False
            ipaddress_field_lc = nexthop_ip1
            If ipaddress_field_lc <> "" And ipaddress_field_lc <> "UA" Then
                ip_chk3 = interfaceup_check(ipaddress_field_lc)
            End If
            If nexthop_ip1 = des_ip And ip_chk3 = True Then
                destip_chkflg_lc = True
                fresult_l = destip_chkflg_lc & "#" & k
                Return fresult_l
            Else
                ' e5 is the candidate that led here. path is cut back to the hops before it, and a
                ' match at index 0 leaves one empty slot.
                Dim e5 As String = IpAddress(k)
                k -= 1
                For i = 0 To UBound(path)
                    If path(i) = e5 Then
                        If i = 0 Then
                            ReDim path(0)
                        Else
                            ReDim Preserve path(i - 1)
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
        ' Both the l > 0 branch and the non-destination case of l = 0 arrive here, always with the
        ' flag False.
        fresult_l = destip_chkflg_lc & "#" & k
        Return fresult_l
    End Function
    'check no. of interfaces of the nexthop device except the one given by user
    Private Function condtocheckfor_l1(ByVal nexthop_dev1 As String, ByVal strSrcIFaceProt As String, ByVal nexthop_ip1 As String, ByVal strNxtIFaceName As String) As Integer
        ' Counts the interfaces of nexthop_dev1 that could become new candidates. An interface
        ' counts if it has a real address other than nexthop_ip1, is not "UA" or "Unassigned", is
        ' up according to interfaceup_check, passes ospf_area_cond_check when the protocol is "o",
        ' and is absent from used_ip. Returns 0 when the device has no rows.
        Dim a111 As Integer = 0
        Dim fetch_frmdevirecord111 As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details" & _
                                                    "_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN in" & _
                                                    "terface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where de" & _
                                                    "v_names.dev_name = ? ", con)
        fetch_frmdevirecord111.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
        Dim reader_fetch111 = fetch_frmdevirecord111.ExecuteReader()
        While reader_fetch111.Read()
            Dim ipgrp_avail_a1 As Boolean = False
            Dim ipaddress_field_a1 As String
            Dim nxt_dev_inface_a1 As String
            Dim ip_chk8_a1 As Boolean
            ' Rows with empty or "UA" addresses skip the tests and keep ipgrp_avail_a1 False, so
            ' they are never counted.
            If reader_fetch111.Item(1) <> "" And reader_fetch111.Item(1) <> "UA" Then
                ipaddress_field_a1 = reader_fetch111.Item(1)
                nxt_dev_inface_a1 = reader_fetch111.Item(3)
                ipgrp_avail_a1 = interfaceup_check(ipaddress_field_a1)
                ip_chk8_a1 = True
                If strSrcIFaceProt = "o" Then
                    ip_chk8_a1 = False
                    ip_chk8_a1 = ospf_area_cond_check(nexthop_ip1, ipaddress_field_a1, strNxtIFaceName, nxt_dev_inface_a1)
                End If
            End If
            If (reader_fetch111.Item(1) <> nexthop_ip1) And (reader_fetch111.Item(1) <> "UA" And reader_fetch111.Item(1) <> "") And (StrComp(reader_fetch111.Item(1), "Unassigned", CompareMethod.Text) <> 0) And ipgrp_avail_a1 = True And ip_chk8_a1 = True Then
                Dim used_ipchk As Boolean
                used_ipchk = False
                ' The used_ip check runs only for rows that passed every other test, so visited
                ' interfaces are left out of the count.
                For a1 = 0 To UBound(used_ip)
                    If reader_fetch111.Item(1) = used_ip(a1) Then
                        used_ipchk = True
                        Exit For
                    End If
                Next
                If used_ipchk = False Then
                    a111 += 1
                End If
            End If
        End While
        reader_fetch111.Close()
        Return a111
    End Function
    'function to collect the interfaces of nexthop device and continue the path search
    Private Sub condfor_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal uip_index1 As Integer, ByVal uip_index As Integer)
        ' Starts a search from a device. It fills IpAddress from index 0 with the device's
        ' candidate addresses and passes the top index to condfor_k. For devices where
        ' fetchdeviceindex returns 2, a single address from the VLAN table is tried first, and the
        ' interface query is used only when that address is unusable. l sizes IpAddress and must
        ' be at least the number of accepted interfaces, or writing IpAddress(i2) goes out of
        ' range.
        Dim fetch_frmdevirecord1 As OleDbCommand
        Dim reader_fetch1 As OleDbDataReader
        Dim fip_add As String
        Dim nxt_dev_inface_lc As String
        Dim ipgrp_avail_lc As Boolean
        Dim k2 As Integer
        Dim i2 As Integer
        Dim ip_chk8_lc As Boolean
        Dim chkian_switch As Boolean = False
        Dim dev_dev_type As Integer

        dev_dev_type = fetchdeviceindex(nexthop_dev)
        If dev_dev_type = 2 And l > 0 Then
            ' ReDim Preserve keeps any older values in slots that are not overwritten. Only
            ' indexes up to k2 are read afterwards.
            ReDim Preserve IpAddress(l - 1)
            i2 = 0
            fip_add = fetch_ipaddressforswitch_fromvlantable(nexthop_dev, nexthop_ip)
            If fip_add <> "UA" And fip_add <> "" And fip_add <> "NA" Then
                chkian_switch = True
            End If
            ' When the VLAN address equals nexthop_ip, chkian_switch is still True, so the
            ' interface query is skipped. k2 = -1 then makes condfor_k end at once.
            If fip_add <> nexthop_ip And chkian_switch = True Then
                IpAddress(i2) = fip_add
                i2 += 1
            End If
            k2 = i2 - 1
        ElseIf dev_dev_type = 2 And l = 0 Then
            ' With l = 0 there are no candidates. path is reset to one empty slot, and condfor_k
            ' is entered with k = -1, which only clears IpAddress.
            k2 = -1
            ReDim path(0)
            uip_index1 = 0

        End If
        If chkian_switch = False Then
            If l > 0 Then
                fetch_frmdevirecord1 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_p" & _
                                                        "mt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN inter" & _
                                                        "face_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_n" & _
                                                        "ames.dev_name = ?", con)
                fetch_frmdevirecord1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                reader_fetch1 = fetch_frmdevirecord1.ExecuteReader()
                ReDim Preserve IpAddress(l - 1)
                i2 = 0
                While reader_fetch1.Read()
                    ipgrp_avail_lc = False
                    If reader_fetch1.Item(1) <> "" And reader_fetch1.Item(1) <> "UA" Then
                        fip_add = reader_fetch1.Item(1)
                        nxt_dev_inface_lc = reader_fetch1.Item(3)
                        ipgrp_avail_lc = interfaceup_check(fip_add)
                        ip_chk8_lc = True
                        If strSrcIFaceProt = "o" Then
                            ip_chk8_lc = False
                            ip_chk8_lc = ospf_area_cond_check(nexthop_ip, fip_add, strNxtIFaceName, nxt_dev_inface_lc)
                        End If
                    End If
                    ' Unlike condfor_l1 and condtocheckfor_l1, this filter also rejects "NA".
                    If (reader_fetch1.Item(1) <> nexthop_ip) And (reader_fetch1.Item(1) <> "UA" And reader_fetch1.Item(1) <> "" And reader_fetch1.Item(1) <> "NA") And (StrComp(reader_fetch1.Item(1), "Unassigned", CompareMethod.Text) <> 0) And ipgrp_avail_lc = True And ip_chk8_lc = True Then
                        IpAddress(i2) = reader_fetch1.Item(1)
                        i2 += 1
                    End If
                End While
                reader_fetch1.Close()
                ' Example: three qualifying interfaces fill indexes 0 to 2, so k2 = 2 and
                ' condfor_k starts from the last one read.
                k2 = i2 - 1
            Else
                k2 = -1
                ReDim path(0)
                uip_index1 = 0
            End If
        End If
        ' condfor_k starts at k2 and works downward. With k2 = -1 it skips the walk entirely.
        condfor_k(k2, uip_index, strSrcIFaceProt)

    End Sub
End Class
