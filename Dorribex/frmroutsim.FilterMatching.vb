' Helpers for a simulated network device console. formatipv6add expands IPv6 text into eight
' four-digit groups, and converttobinary turns colon-separated hex groups into a bit string.
' route_trace_foripv6 builds traceroute text in cmd_status from paths that
' path_find_dynamic_foripv6 leaves in the shared arrays all_paths and all_paths_ind.
' input_output_filtercheck reads an interface's inbound or outbound access list from the database
' and lets ip_wildmask_check1 match each rule against the shared source_ip and des_ip, so both
' must be set before it is called. update_sourcenat_table stores source NAT settings taken from
' the parsed command words in commands.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal

Partial Public Class frmroutsim
    Inherits Form

    ''' <summary>
    ''' Builds a string of '0' and '1' characters, four per hex digit, reading four digits from each
    ''' colon-separated group, so it expects fully expanded groups such as those from formatipv6add.
    ''' Example: "2001:0010" gives "0010000000000001" followed by "0000000000010000". Text with no
    ''' colon returns "".
    ''' </summary>
    Private Function converttobinary(ByVal ipadd As String) As String
        Dim ipsplit_add() As String, octet_str As String, ipbin_add As String, bit_str As String
        Dim i, j As Integer
        ipbin_add = ""
        ipsplit_add = Split(ipadd, ":")
        If UBound(ipsplit_add) > 0 Then
            For i = 0 To UBound(ipsplit_add)
                octet_str = ipsplit_add(i) ' this variable generally contains 2 hex digits in this it will contain 4 hex digits
                j = 1
                ' One group of four hex digits is 16 bits, so exactly four characters are consumed
                ' per group.
                Do While j <= 4 'stop when convertion is done for 4 hex digits completing 1 ipv6 octet of 2 bytes
                    bit_str = Strings.Left(octet_str, 1)
                    ' The leading character of the remaining group is matched to its four-bit
                    ' pattern and appended.
                    Select Case bit_str
                        Case 0
                            bit_str = "0000"
                            ipbin_add = ipbin_add & bit_str
                        Case 1
                            bit_str = "0001"
                            ipbin_add = ipbin_add & bit_str
                        Case 2
                            bit_str = "0010"
                            ipbin_add = ipbin_add & bit_str
                        Case 3
                            bit_str = "0011"
                            ipbin_add = ipbin_add & bit_str
                        Case 4
                            bit_str = "0100"
                            ipbin_add = ipbin_add & bit_str
                        Case 5
                            bit_str = "0101"
                            ipbin_add = ipbin_add & bit_str
                        Case 6
                            bit_str = "0110"
                            ipbin_add = ipbin_add & bit_str
                        Case 7
                            bit_str = "0111"
                            ipbin_add = ipbin_add & bit_str
                        Case 8
                            bit_str = "1000"
                            ipbin_add = ipbin_add & bit_str
                        Case 9
                            bit_str = "1001"
                            ipbin_add = ipbin_add & bit_str
                        Case "A", "a"
                            bit_str = "1010"
                            ipbin_add = ipbin_add & bit_str
                        Case "B", "b"
                            bit_str = "1011"
                            ipbin_add = ipbin_add & bit_str
                        Case "C", "c"
                            bit_str = "1100"
                            ipbin_add = ipbin_add & bit_str
                        Case "D", "d"
                            bit_str = "1101"
                            ipbin_add = ipbin_add & bit_str
                        Case "E", "e"
                            bit_str = "1110"
                            ipbin_add = ipbin_add & bit_str
                        Case "F", "f"
                            bit_str = "1111"
                            ipbin_add = ipbin_add & bit_str
                    End Select
                    ' Drops the character just converted, so the next Left call reads the
                    ' following digit.
                    octet_str = Strings.Right(octet_str, Len(octet_str) - 1)
                    j = j + 1
                Loop
            Next i
        End If
        converttobinary = ipbin_add

    End Function
    ''' <summary>
    ''' Returns the address as eight colon-separated groups of four hex digits. Anything after "/"
    ''' is ignored. Without "::" each group is left-padded with zeros. With "::" the parts on either
    ''' side go through insertzeros, and the gap is filled with as many "0000" groups as the
    ''' combined length calls for.
    ''' </summary>
    Private Function formatipv6add(ByVal ip_add As String) As String
        Dim result, splitoneadd As String, intailadd() As String
        Dim ipsplit_add() As String, pos, i, ippartslen As Integer, ipfront, ipend, ipendfull, ipendfull1, ipsingle_str As String
        Dim ip_addpart1, ip_addpart2 As String
        ipend = ""
        result = ""
        ipendfull = ""
        ' Only the text before "/" is used, so a prefix length such as "/64" is dropped.
        ipsplit_add = Split(ip_add, "/")
        pos = InStr(ipsplit_add(0), "::")
        If pos = 0 Then
            ipsplit_add = Split(ipsplit_add(0), ":")
            If UBound(ipsplit_add) > 0 Then
                For i = 0 To UBound(ipsplit_add)
                    ' Left-pads each group to four digits, e.g. "1" becomes "0001" and "db8"
                    ' becomes "0db8".
                    If Len(ipsplit_add(i)) = 1 Then ipsplit_add(i) = "000" & ipsplit_add(i)
                    If Len(ipsplit_add(i)) = 2 Then ipsplit_add(i) = "00" & ipsplit_add(i)
                    If Len(ipsplit_add(i)) = 3 Then ipsplit_add(i) = "0" & ipsplit_add(i)
                    ' Each group is followed by a colon, so the text grows by five characters per
                    ' group.
                    result = result & ipsplit_add(i) & ":"
                Next i
            End If
            ' Zero groups are appended only when the built text is exactly 4, 9 or 14 characters
            ' long; any other length is left as it is.
            If Len(result) > 0 And Len(result) = 4 Then
                result = result & ":0000:0000:0000"
            ElseIf Len(result) > 0 And Len(result) = 9 Then
                result = result & ":0000:0000"
            ElseIf Len(result) > 0 And Len(result) = 14 Then
                result = result & ":0000"
            End If
            ' Removes the last trailing colon added by the loop. Example: "2001:db8:0:0:0:0:0:1"
            ' becomes "2001:0db8:0000:0000:0000:0000:0000:0001".
            result = Strings.Left(result, Len(result) - 1)

        ElseIf pos > 0 Then
            ' Element 0 holds the groups before "::" and element 1 the groups after it, which is
            ' empty when the address ends in "::".
            intailadd = Split(ipsplit_add(0), "::")

            splitoneadd = intailadd(0) & ":" & intailadd(1)
            ipfront = insertzeros(intailadd(0))
            ' ipend stays "" when nothing follows "::", and that selects the branch at the end of
            ' this method.
            If intailadd(1) <> "" Then ipend = insertzeros(intailadd(1))
            If ipend <> "" Then
                ipendfull1 = ipfront & ":" & ipend
            Else
                ipendfull1 = ipfront
            End If
            ' Each group takes four characters, plus one colon between groups, so a length of 4 +
            ' 5(n-1) means n groups are present. The filler holds 8 - n zero groups with colons at
            ' both ends: 4 gives seven groups, 9 gives six, down to 34, which gives one. Example:
            ' ipfront "2001:0db8" and ipend "0001" join to 14 characters, so five zero groups go
            ' in the middle.
            If Len(ipendfull1) = 4 Then
                ipendfull = ":0000:0000:0000:0000:0000:0000:0000:"
            ElseIf Len(ipendfull1) = 9 Then
                ipendfull = ":0000:0000:0000:0000:0000:0000:"
            ElseIf Len(ipendfull1) = 14 Then
                ipendfull = ":0000:0000:0000:0000:0000:"
            ElseIf Len(ipendfull1) = 19 Then
                ipendfull = ":0000:0000:0000:0000:"
            ElseIf Len(ipendfull1) = 24 Then
                ipendfull = ":0000:0000:0000:"
            ElseIf Len(ipendfull1) = 34 Then
                ipendfull = ":0000:"
            ElseIf Len(ipendfull1) = 29 Then
                ipendfull = ":0000:0000:"
            End If
            If ipend <> "" Then
                ipsingle_str = ipfront & ipendfull & ipend
                result = ipsingle_str
            Else
                ' With no tail, the filler's final colon would end the address, so it is cut off.
                ' Example: ipfront "fe80" becomes "fe80" followed by seven ":0000" groups.
                ip_addpart1 = ipfront & ipendfull
                ip_addpart1 = Strings.Left(ip_addpart1, Len(ip_addpart1) - 1)
                result = ip_addpart1
            End If
        End If
        formatipv6add = result
    End Function
    ''' <summary>
    ''' Returns True and fills cmd_status when a trace can be shown. The destination is first
    ''' checked against the local device's own IPv6 addresses and loopback. Otherwise a path search
    ''' runs, each hop of each found path is searched again, and the first path is printed as
    ''' numbered hops with fixed timings.
    ''' </summary>
    Private Function route_trace_foripv6(ByVal ip_add As String) As Boolean
        Dim tot_pathscount, i, k As Integer
        Dim path_start As Integer
        Dim instr_path As String
        ' Resets the shared index fields and records the destination in des_ip before any search
        ' runs.
        currentip_index = 0
        path_intiindex = 0
        des_ip = ip_add
        Dim cmdipv6_add As OleDbCommand
        Dim ipv6_rdinfo As OleDbDataReader
        route_trace_foripv6 = False
        ' The join pairs each device name with its IPv6 addresses through dev_num and ref, using
        ' the shared connection con.
        cmdipv6_add = New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref", con)
        ipv6_rdinfo = cmdipv6_add.ExecuteReader
        While ipv6_rdinfo.Read
            ' A destination that is one of system_device's own addresses, other than rows holding
            ' "UA", needs no hops, so only the header line is written.
            If ipv6_rdinfo.Item(1) = des_ip And ipv6_rdinfo.Item(0) = system_device And ipv6_rdinfo.Item(1) <> "UA" Then
                route_trace_foripv6 = True
                cmd_status = vbNewLine & "Tracing route to  " & ip_add & " , 30 hops max, 40 byte packets"
                ' The reader is closed here because the jump skips the Close call after the loop.
                ipv6_rdinfo.Close()
                GoTo routefound
            ElseIf des_ip = "::1" Or des_ip = "0000:0000:0000:0000:0000:0000:0000:0001" Or des_ip = "0:0:0:0:0:0:0:1" Then
                route_trace_foripv6 = True
                cmd_status = vbNewLine & "Tracing route to  " & ip_add & " , 30 hops max, 40 byte packets"

                ipv6_rdinfo.Close()
                GoTo routefound
            End If
        End While
        ipv6_rdinfo.Close()
        tot_pathscount = 0
        ' Clears the path store before the search: all_paths_ind starts as the single index 0 and
        ' all_paths as one empty slot.
        ReDim all_paths_ind(tot_pathscount)
        all_paths_ind(tot_pathscount) = 0
        ReDim all_paths(0)
        path_find_dynamic_foripv6()
        i = 1
        ' all_paths_ind(i - 1) and all_paths_ind(i) bound path number i - 1 in all_paths. UBound
        ' is re-read on every pass, so indexes added during the loop are visited too.
        Do While i <= UBound(all_paths_ind)
            ' Steps backward through the path two entries at a time, from two before its end index
            ' down to its start. Example: start 0 and end 6 give k = 4, 2, 0.
            For k = all_paths_ind(i) - 2 To all_paths_ind(i - 1) Step -2
                ip_prev = ""
                path_intiindex = all_paths_ind(i - 1)
                ' The destination entry itself is not searched from again.
                If all_paths(k) <> des_ip Then
                    ip_current = all_paths(k)
                    currentip_index = k
                    ' ip_current, ip_next and ip_prev are shared fields set just before the nested
                    ' search. ip_prev is filled only when k is past the path's start and the
                    ' previous entry is not the destination.
                    ip_next = all_paths(k + 1)
                    If k > all_paths_ind(i - 1) And k > 0 Then
                        If all_paths(k - 1) <> des_ip Then ip_prev = all_paths(k - 1)
                    End If
                    path_find_dynamic_foripv6()
                End If
            Next k
            i = i + 1
        Loop

        ip_next = ""
        ip_prev = ""
        ip_current = ""
        Dim rem_cmdstrin As String
        Dim strinsert As String
        path_start = all_paths_ind(0)
        ' The first path runs from all_paths_ind(0) up to one before all_paths_ind(1). With only
        ' one index, leaset_path_end keeps whatever value it already held.
        If UBound(all_paths_ind) > 0 Then leaset_path_end = all_paths_ind(1) - 1

        If leaset_path_end > 0 Then
            If UBound(all_paths) > 0 Then
                For k = path_start To leaset_path_end
                    ' Each hop line is numbered k + 1 and carries fixed 0.500 ms timings.
                    cmd_status = cmd_status & vbNewLine & k + 1 & " " & all_paths(k) & " 0.500 ms 0.500 ms 0.500 ms "
                    route_trace_foripv6 = True
                Next k
            End If
            If route_trace_foripv6 = True Then
                If all_paths(k - 1) = ip_add Then
                Else
                    cmd_status = cmd_status & vbNewLine & k + 1 & " " & ip_add & " 0.500 ms 0.500 ms 0.500 ms "
                End If
                ' The header is put in front only after the hop lines exist, because cmd_status
                ' was built hop by hop.
                instr_path = "Tracing route to  " & ip_add & ", 30 hops max, 40 byte packets"
                cmd_status = instr_path & cmd_status
            End If
        Else
            ' No usable first path means no trace, so the result is False.
            route_trace_foripv6 = False
        End If
' Target for the local-address and loopback cases, where cmd_status holds only the header line.
routefound:
    End Function
    ''' <summary>
    ''' Returns False for any arguments.
    ''' </summary>
    Private Function condtocheck_staticrouting(ByVal nexthop_dev As String, ByVal current_dev_int() As String, ByVal current_dev As String, ByVal used_ip() As String) As Boolean
        condtocheck_staticrouting = False
    End Function
    ''' <summary>
    ''' Returns True when traffic may pass the interface that owns ipadd, checking its inbound or
    ''' outbound filter as boundtype says. The interface is found by address, the direction's filter
    ''' name is read, and then the first rule in ACL_pmt whose addresses match decides the outcome.
    ''' </summary>
    Private Function input_output_filtercheck(ByVal ipadd As String, ByVal boundtype As String) As Boolean
        Dim filtname_str, nextfilt_name As String
        Dim sfromip_ddress, tosip_ddress, ssfromipaddress, dstoip_ddress As String
        Dim result_stred As Boolean
        Dim cmd As OleDbCommand
        Dim cmdrd As OleDbDataReader
        Dim intf_name As String = ""
        Dim ref As Integer
        Dim filter_dirc As String = ""
        ' Allowing is the default, so an unknown interface or an interface with no filter lets
        ' traffic through.
        input_output_filtercheck = True
        cmd = New OleDbCommand("select interface_name,dev_num from interface_details_pmt where interface_ip=?", con)
        cmd.Parameters.AddWithValue("@interface_ip", If(ipadd, ""))
        cmdrd = cmd.ExecuteReader
        ' When ipadd belongs to no interface, intf_name stays "" and ref stays 0, and the filter
        ' query runs with those values.
        If cmdrd.HasRows Then
            cmdrd.Read()
            intf_name = cmdrd.Item(0)
            ref = cmdrd.Item(1)
        End If
        cmdrd.Close()
        ' boundtype picks the filter_input column for "inbound_check" and filter_output for
        ' "outbound_check".
        If boundtype = "inbound_check" Then
            cmd = New OleDbCommand("SELECT filter_input from ACLfilterinout_pmt where int_name=? and ref=?", con)
            cmd.Parameters.AddWithValue("@int_name", intf_name)
            cmd.Parameters.AddWithValue("@ref", ref)
            cmdrd = cmd.ExecuteReader
        ElseIf boundtype = "outbound_check" Then
            cmd = New OleDbCommand("SELECT filter_output from ACLfilterinout_pmt where int_name=? and ref=?", con)
            cmd.Parameters.AddWithValue("@int_name", intf_name)
            cmd.Parameters.AddWithValue("@ref", ref)
            cmdrd = cmd.ExecuteReader
        End If

        If cmdrd.HasRows Then
            cmdrd.Read()
            filter_dirc = cmdrd.Item(0)
            ' Once a filter is named, the default flips to deny, so traffic passes only if a
            ' matching rule accepts it.
            If filter_dirc <> "" Then
                input_output_filtercheck = False
            End If
        End If
        cmdrd.Close()
        ' No filter name for this direction means the rule scan is skipped and traffic is allowed.
        If input_output_filtercheck = True Or filter_dirc = "" Then
            GoTo nofiltersetInterface
        End If
        cmd = New OleDbCommand("SELECT * FROM  ACL_pmt where filter_name=?", con)
        cmd.Parameters.AddWithValue("@filter_name", filter_dirc)
        cmdrd = cmd.ExecuteReader
        ' A filter name with no rules in ACL_pmt allows traffic.
        If Not cmdrd.HasRows Then
            cmdrd.Read()
            input_output_filtercheck = True
            GoTo checkifutherfiltersets
        End If
        ' Rules are read in reader order, and the first one whose addresses match decides through
        ' Exit While. If no rule matches, the deny set earlier stands.
        While cmdrd.Read()
            sfromip_ddress = IIf(IsDBNull(cmdrd.Item(2)), "", cmdrd.Item(2))
            If sfromip_ddress = "" Then sfromip_ddress = "0.0.0.0"
            ssfromipaddress = IIf(IsDBNull(cmdrd.Item(3)), "", cmdrd.Item(3))
            If ssfromipaddress = "" Then
                ssfromipaddress = "255.255.255.255"
            Else
                ssfromipaddress = con_bits_toipadd_format(ssfromipaddress)
            End If
            tosip_ddress = IIf(IsDBNull(cmdrd.Item(4)), "", cmdrd.Item(4))
            If tosip_ddress = "" Then tosip_ddress = "0.0.0.0"
            dstoip_ddress = IIf(IsDBNull(cmdrd.Item(5)), "", cmdrd.Item(5))
            If dstoip_ddress = "" Then
                dstoip_ddress = "255.255.255.255"
            Else
                dstoip_ddress = con_bits_toipadd_format(dstoip_ddress)
            End If
            nextfilt_name = IIf(IsDBNull(cmdrd.Item(6)), "", cmdrd.Item(6))
            filtname_str = IIf(IsDBNull(cmdrd.Item(7)), "", cmdrd.Item(7))
            ' Arguments go in the order address, address, mask, mask, matching the parameters of
            ' ip_wildmask_check1.
            If ip_wildmask_check1(sfromip_ddress, tosip_ddress, ssfromipaddress, dstoip_ddress) Then
                nextfilt_name = IIf(IsDBNull(cmdrd.Item(8)), "", cmdrd.Item(8))
                ' Column 8 is the action, and an empty action counts as accept ("ac").
                If nextfilt_name = "" Then nextfilt_name = "ac"
                ' Column 7 is the protocol. Empty or "ip" matches any command, "tcp" matches only
                ' telnet, "icmp" matches ping or traceroute, and any other value matches nothing.
                ' commands(0) is the command word being simulated.
                If (filtname_str <> "") Then
                    If (filtname_str = "tcp") Then
                        If commands(0) = "telnet" Then
                            result_stred = True
                        End If
                    Else
                        If filtname_str = "ip" Then
                            result_stred = True
                        ElseIf filtname_str = "icmp" Then
                            If commands(0) = "ping" Or commands(0) = "traceroute" Then
                                result_stred = True
                            End If
                        End If
                    End If
                Else
                    result_stred = True
                End If
                ' "rej" denies whatever the protocol. An accept whose protocol does not match
                ' leaves the earlier deny. Example: action "ac", protocol "tcp" and command ping
                ' give False.
                If nextfilt_name = "ac" And result_stred = True Then
                    input_output_filtercheck = True
                ElseIf nextfilt_name = "rej" Then
                    input_output_filtercheck = False
                End If
                Exit While
            End If
        End While
checkifutherfiltersets:
        cmdrd.Close()
' Placed after the Close call because the reader was already closed when this jump is taken.
nofiltersetInterface:
    End Function
    Private Function ip_wildmask_check1(ByVal ip_swild As String, ByVal ip_dwild As String, ByVal swildmask As String, ByVal dwildmask As String) As Boolean
        Dim s1Binary_add, s1Binary_mask, dstrbinary_add, des_brcn As String
        Dim s1Binary_addofff, s1Binary_maskoff, dstrbinary_addoff As String
        ip_wildmask_check1 = True
        ' Despite their names, these two variables hold the dotted interface masks of source_ip
        ' and des_ip, and each is "" when the address belongs to no interface.
        s1Binary_add = fetch_interfacemask(source_ip)
        s1Binary_mask = fetch_interfacemask(des_ip)
        s1Binary_addofff = subnetanding(source_ip, s1Binary_add)
        dstrbinary_addoff = subnetanding(ip_swild, swildmask)
        s1Binary_maskoff = subnetanding(des_ip, s1Binary_mask)
        des_brcn = subnetanding(ip_dwild, dwildmask)
        Dim statuscompare As Integer
        If dstrbinary_addoff <> "0.0.0.0" Then
            ' StrComp returns 0 only when both combined addresses are equal as text, ignoring
            ' case.
            statuscompare = StrComp(s1Binary_addofff, dstrbinary_addoff, vbTextCompare)
            If statuscompare = 0 Then
                ip_wildmask_check1 = True
            Else
                ip_wildmask_check1 = False
                ' A source mismatch ends the check before the destination is looked at.
                GoTo purgeonoperation
            End If
        End If
        If des_brcn <> "0.0.0.0" Then
            statuscompare = StrComp(s1Binary_maskoff, des_brcn, vbTextCompare)
            If statuscompare = 0 Then
                ip_wildmask_check1 = True
            Else
                ip_wildmask_check1 = False
            End If
        End If
purgeonoperation:

    End Function
    ''' <summary>
    ''' Returns the mask of the first interface whose address equals interfacedevip, after
    ''' con_bits_toipadd_format, or "" when no interface has that address.
    ''' </summary>
    Private Function fetch_interfacemask(ByVal interfacedevip As String) As String
        fetch_interfacemask = ""
        Dim cmd1 As OleDbCommand
        Dim fetchinterfacemask As OleDbDataReader
        cmd1 = New OleDbCommand("select interface_mask from interface_details_pmt where interface_ip=?", con)
        cmd1.Parameters.AddWithValue("@interface_ip", If(interfacedevip, ""))
        fetchinterfacemask = cmd1.ExecuteReader
        If fetchinterfacemask.HasRows Then
            fetchinterfacemask.Read()
            fetch_interfacemask = fetchinterfacemask.Item(0)
            fetch_interfacemask = con_bits_toipadd_format(fetch_interfacemask)
        End If
        fetchinterfacemask.Close()
    End Function
    'OLD CHECKING ROUTINES
    Private Function ip_wildmask_check(ByVal ip_swild As String, ByVal ip_dwild As String, ByVal swildmask As String, ByVal dwildmask As String) As Boolean
        ' The older wildcard check. It expands six dotted addresses into 32-element bit arrays and
        ' compares them bit by bit. Index 0 holds the most significant bit of the first octet.
        Dim s1str_deci As Integer
        Dim s1Binary_add(31), dstrbinary_addmask(31), s1Binary_mask(31), dstrbinary_wild(31), des_brcn(31), dstrbinary_addmaskoff(31) As Byte
        Dim s1str_split_oct() As String
        Dim s1str_singleoct As Integer
        Dim dstr_split_oct() As String
        Dim maskstr_split_oct() As String
        Dim maskstr_dsplitoct() As String
        Dim maskstr_smask() As String
        Dim maskstr_dmaskiip() As String
        Dim i_pointer As Integer
        Dim oct_pointer As Integer
        s1str_split_oct = Split(source_ip, ".")
        dstr_split_oct = Split(des_ip, ".")
        maskstr_split_oct = Split(ip_swild, ".")
        maskstr_dsplitoct = Split(ip_dwild, ".")
        maskstr_smask = Split(swildmask, ".")
        maskstr_dmaskiip = Split(dwildmask, ".")
        i_pointer = 31
        ' Octets are handled from last to first. Repeated Mod 2 and \ 2 write bits from the
        ' octet's low end upward, and unwritten high bits stay 0. Example: 5 sets index 31 to 1,
        ' 30 to 0 and 29 to 1, leaving 24 to 28 at 0. The pointer then moves to oct_pointer * 8 -
        ' 1, the last bit of the previous octet.
        For oct_pointer = 3 To 0 Step -1
            s1str_singleoct = s1str_split_oct(oct_pointer)
AFA12:
            s1Binary_add(i_pointer) = s1str_singleoct Mod 2
            i_pointer = i_pointer - 1
            s1str_deci = s1str_singleoct \ 2
            If s1str_deci = 0 Or s1str_deci = 1 Then
                s1Binary_add(i_pointer) = s1str_deci
                i_pointer = (oct_pointer * 8) - 1
            Else
                s1str_singleoct = s1str_deci
                GoTo AFA12
            End If
        Next
        i_pointer = 31
        ' The same conversion for des_ip, into dstrbinary_addmask.
        For oct_pointer = 3 To 0 Step -1
            s1str_singleoct = dstr_split_oct(oct_pointer)
AFA13:
            dstrbinary_addmask(i_pointer) = s1str_singleoct Mod 2
            i_pointer = i_pointer - 1
            s1str_deci = s1str_singleoct \ 2
            If s1str_deci = 0 Or s1str_deci = 1 Then
                dstrbinary_addmask(i_pointer) = s1str_deci
                i_pointer = (oct_pointer * 8) - 1
            Else
                s1str_singleoct = s1str_deci
                GoTo AFA13
            End If
        Next
        i_pointer = 31
        ' The same conversion for the rule source address ip_swild, into s1Binary_mask.
        For oct_pointer = 3 To 0 Step -1
            s1str_singleoct = maskstr_split_oct(oct_pointer)
AFA14:
            s1Binary_mask(i_pointer) = s1str_singleoct Mod 2
            i_pointer = i_pointer - 1
            s1str_deci = s1str_singleoct \ 2
            If s1str_deci = 0 Or s1str_deci = 1 Then
                s1Binary_mask(i_pointer) = s1str_deci
                i_pointer = (oct_pointer * 8) - 1
            Else
                s1str_singleoct = s1str_deci
                GoTo AFA14
            End If
        Next
        i_pointer = 31
        ' The same conversion for the rule destination address ip_dwild, into dstrbinary_wild.
        For oct_pointer = 3 To 0 Step -1
            s1str_singleoct = maskstr_dsplitoct(oct_pointer)
AFA15:
            dstrbinary_wild(i_pointer) = s1str_singleoct Mod 2
            i_pointer = i_pointer - 1
            s1str_deci = s1str_singleoct \ 2
            If s1str_deci = 0 Or s1str_deci = 1 Then
                dstrbinary_wild(i_pointer) = s1str_deci
                i_pointer = (oct_pointer * 8) - 1
            Else
                s1str_singleoct = s1str_deci
                GoTo AFA15
            End If
        Next
        'mask binary
        i_pointer = 31
        ' The same conversion for the source wildcard mask swildmask, into des_brcn.
        For oct_pointer = 3 To 0 Step -1
            s1str_singleoct = maskstr_smask(oct_pointer)
AFA16:
            des_brcn(i_pointer) = s1str_singleoct Mod 2
            i_pointer = i_pointer - 1
            s1str_deci = s1str_singleoct \ 2
            If s1str_deci = 0 Or s1str_deci = 1 Then
                des_brcn(i_pointer) = s1str_deci
                i_pointer = (oct_pointer * 8) - 1
            Else
                s1str_singleoct = s1str_deci
                GoTo AFA16
            End If
        Next
        i_pointer = 31
        ' The same conversion for the destination wildcard mask dwildmask, into
        ' dstrbinary_addmaskoff.
        For oct_pointer = 3 To 0 Step -1
            s1str_singleoct = maskstr_dmaskiip(oct_pointer)
AFA17:
            dstrbinary_addmaskoff(i_pointer) = s1str_singleoct Mod 2
            i_pointer = i_pointer - 1
            s1str_deci = s1str_singleoct \ 2
            If s1str_deci = 0 Or s1str_deci = 1 Then
                dstrbinary_addmaskoff(i_pointer) = s1str_deci
                i_pointer = (oct_pointer * 8) - 1
            Else
                s1str_singleoct = s1str_deci
                GoTo AFA17
            End If
        Next
        ip_wildmask_check = True
        For i_pointer = 0 To 31
            If des_brcn(i_pointer) = 0 Then
                If s1Binary_add(i_pointer) <> s1Binary_mask(i_pointer) Then
                    ip_wildmask_check = False
                    GoTo checkstatus_rturn
                End If
            End If
            If dstrbinary_addmaskoff(i_pointer) = 0 Then
                If dstrbinary_addmask(i_pointer) <> dstrbinary_wild(i_pointer) Then
                    ip_wildmask_check = False
                    GoTo checkstatus_rturn
                End If
            End If
        Next
checkstatus_rturn:
    End Function

    ''' <summary>
    ''' Applies a parsed source NAT command. When commands(3) is "rule-set", commands(4) names the
    ''' rule set, which is created if missing, and then one field is set from the later words. When
    ''' it is "pool", the pool table is updated and then saved to file.
    ''' </summary>
    Private Sub update_sourcenat_table()
        Dim devnum As Integer
        Dim cmd As OleDbCommand
        ' Rows are scoped by ref to the device number of system_device.
        devnum = function_toretdevicenumber(system_device)
        If commands(3) <> "" Then
            If commands(3) = "rule-set" Then

                ' For an existing rule set only the update runs. Otherwise a row is inserted at
                ' once and then given the same update, so the first command both creates and
                ' configures the set.
                If check_rulesetexists("sourcenat_temp", devnum) Then
                    ' commands(5) picks the field, commands(6) the kind and commands(7) the value.
                    ' Example: words "rule-set", "rs1", "from", "zone", "trust" from index 3 set
                    ' from_zonename to "trust" for rs1.
                    If commands(5) = "from" Then
                        If commands(6) = "zone" Then
                            cmd = New OleDbCommand("update sourcenat_temp set from_zonename=? where ref=? and ruleset_name=?", con)
                            cmd.Parameters.AddWithValue("@from_zonename", If(commands(7), ""))
                            cmd.Parameters.AddWithValue("@ref", devnum)
                            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "interface" Then
                            cmd = New OleDbCommand("update sourcenat_temp set from_interfacename=? where ref=? and ruleset_name=?", con)
                            cmd.Parameters.AddWithValue("@from_interfacename", If(commands(7), ""))
                            cmd.Parameters.AddWithValue("@ref", devnum)
                            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            cmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "to" Then
                        ' For "to", commands(7) is stored as the zone name whatever commands(6)
                        ' holds.
                        cmd = New OleDbCommand("update sourcenat_temp set to_zonename=? where ref=? and ruleset_name=?", con)
                        cmd.Parameters.AddWithValue("@to_zonename", If(commands(7), ""))
                        cmd.Parameters.AddWithValue("@ref", devnum)
                        cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                        cmd.ExecuteNonQuery()
                    ElseIf commands(5) = "rule" Then
                        update_sourcenatfor_rule(devnum)
                    End If
                Else
                    ' The new row holds only the rule set name and device number until the update
                    ' below fills one field.
                    cmd = New OleDbCommand("insert into sourcenat_temp (ruleset_name,ref) values(?,?)", con)
                    cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                    cmd.Parameters.AddWithValue("@ref", devnum)
                    cmd.ExecuteNonQuery()
                    If commands(5) = "from" Then
                        If commands(6) = "zone" Then
                            cmd = New OleDbCommand("update sourcenat_temp set from_zonename=? where ref=? and ruleset_name=?", con)
                            cmd.Parameters.AddWithValue("@from_zonename", If(commands(7), ""))
                            cmd.Parameters.AddWithValue("@ref", devnum)
                            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "interface" Then
                            cmd = New OleDbCommand("update sourcenat_temp set from_interfacename=? where ref=? and ruleset_name=?", con)
                            cmd.Parameters.AddWithValue("@from_interfacename", If(commands(7), ""))
                            cmd.Parameters.AddWithValue("@ref", devnum)
                            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            cmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "to" Then
                        cmd = New OleDbCommand("update sourcenat_temp set to_zonename=? where ref=? and ruleset_name=?", con)
                        cmd.Parameters.AddWithValue("@to_zonename", If(commands(7), ""))
                        cmd.Parameters.AddWithValue("@ref", devnum)
                        cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                        cmd.ExecuteNonQuery()
                    ElseIf commands(5) = "rule" Then
                        update_sourcenatfor_rule(devnum)
                    End If
                End If

            ElseIf commands(3) = "pool" Then
                ' The pool is updated first, then the pool data is written to file.
                update_sourcenatpool_table(devnum)
                save_sourcenatpool_tofile()
            End If

        End If
    End Sub

End Class
