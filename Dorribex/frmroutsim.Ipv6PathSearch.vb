' Searches for an IPv6 route from the source device to des_ip as a depth-first walk over the
' dev_names, IPV6_Info_pmt and interface_details_pmt tables through the shared OleDb connection
' con. condforipv6_l seeds the IpAddress stack with a device's usable addresses, and condforipv6_k
' pops them. fetch_otheripdet1_foripv6 follows each address's configured next hop and either
' reaches des_ip or pushes the next device's unused addresses through condtocheckforipv6_l1 and
' condforipv6_l1. Form-level arrays carry the state: path holds the current route, used_ip the
' visited addresses, and src_ipaddress the source device's own addresses, which
' functo_ret_srcipv6address fills and which must exist before a search starts. Steps report back
' as "True#k" or "False#k" strings carrying the updated stack index, and on success calculate_path
' is called.
Imports System.Data.OleDb

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' l is the expected number of candidate addresses on nexthop_dev. When l is 0 or less the
    ''' stack is empty: path is reset to one empty slot and k = -1 makes condforipv6_k exit at once.
    ''' </summary>
    Private Function condforipv6_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal uip_index1 As Integer, ByVal uip_index As Integer)

        If (l > 0) Then

            Dim command As New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ?", con)
            command.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            Dim reader As OleDbDataReader = command.ExecuteReader()
            ' IpAddress is resized to exactly l slots, so the number of addresses kept below must
            ' not exceed l.
            ReDim Preserve IpAddress(l - 1)
            Dim i As Integer = 0
            While reader.Read()
                Dim flg As Boolean
                flg = False
                Dim taghoprt As Boolean
                Dim nxtdev_ip As String
                Dim nxtdev_int As String
                If reader(1) <> "" And reader(1) <> "UA" Then
                    nxtdev_ip = reader(1)
                    nxtdev_int = reader(2)
                    flg = True
                    taghoprt = True
                End If

                ' An address is kept only when it is not the address the search arrived on, is not
                ' "UA" or empty, and is not "Unassigned" in any letter case (StrComp mode 1 is a
                ' text comparison).
                If (reader(1) <> nexthop_ip And reader(1) <> "UA" And reader(1) <> "") And (StrComp(reader(1), "Unassigned", 1) <> 0) And flg = True And taghoprt = True Then
                    IpAddress(i) = reader(1)
                    i = i + 1
                End If

            End While
            reader.Close()
            ' k is the index of the top of the stack; for example, three kept addresses give k = 2
            ' and none gives -1.
            Dim k As Integer = i - 1

            condforipv6_k(k, uip_index)
        Else
            Dim k As Integer = -1
            ReDim path(0)
            uip_index1 = 0
            condforipv6_k(k, uip_index)
        End If

    End Function
    ''' <summary>
    ''' Pops candidates from IpAddress at index k downward. The inner loop skips addresses already
    ''' in used_ip, trimming path back before each one, and pushes the first unused address onto
    ''' used_ip and path before following its hop.
    ''' </summary>
    Private Sub condforipv6_k(ByVal k As Integer, ByVal uip_index As Integer)
        Dim nexthop_ip, des_ipadd_str As String
        Dim k1 As Integer
        Dim isused As Boolean
        isused = False
        Dim dec_val As String = ""
        Dim flg As Boolean = False
        Dim temp_vals() As String
        While (k >= 0)
            nexthop_ip = IpAddress(k)
            isused = False
            While (k >= 0)
                nexthop_ip = IpAddress(k)
                Dim i As Integer = UBound(used_ip)
                For j As Integer = 0 To i
                    If nexthop_ip = used_ip(j) Then
                        isused = True
                        Exit For
                    End If
                Next
                ' A popped address that was visited before means the search backtracks. If it is
                ' the first hop, path resets to a single empty slot; otherwise path is cut to the
                ' entries before it.
                If (isused = True) Then
                    isused = False
                    If (path(0) = nexthop_ip) Then
                        ReDim path(0)
                    ElseIf (path(0) <> nexthop_ip) Then
                        Dim r As Integer = UBound(path)
                        For ri As Integer = 0 To r
                            If (path(ri) = nexthop_ip) Then
                                ReDim Preserve path(ri - 1)

                                Exit For
                            End If
                        Next
                    End If
                    k -= 1

                Else
                    uip_index = uip_index + 1
                    ' A reset path holds one empty slot, and a Nothing element compares equal to
                    ' "" here, so that slot is reused; otherwise the address is appended. Example:
                    ' path {""} gives k1 = 0 and path {"a","b"} gives k1 = 2.
                    If (path(UBound(path)) <> "") Then
                        k1 = UBound(path) + 1
                    Else
                        k1 = UBound(path)
                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(k1)
                    used_ip(uip_index) = nexthop_ip
                    path(k1) = nexthop_ip

                    Exit While
                End If
            End While
            ' k below zero means every candidate has been tried without reaching des_ip.
            If (k < 0) Then
                Exit While
            End If
            des_ipadd_str = ""
            des_ipadd_str = fetch_otheripdet1_foripv6(nexthop_ip, uip_index, k1, k)

            ' The reply has the form "flag#index". "True" converts to Boolean True, and the index
            ' replaces k because the callee may have pushed new candidates or backtracked. An
            ' empty reply leaves k unchanged, so the next pass finds IpAddress(k) in used_ip and
            ' backtracks past it.
            temp_vals = Split(des_ipadd_str, "#")
            If (des_ipadd_str <> "") Then
                flg = temp_vals(0)
                k = temp_vals(1)
            End If
            If flg = True Then
                calculate_path()
                Exit Sub
            End If

        End While
        ' Once the candidates are exhausted, the stack is cleared to a single slot.
        ReDim IpAddress(0)
        uip_index = uip_index + 1


    End Sub
    ''' <summary>
    ''' Follows one hop. It reads the row for src1_ip to get that row's next hop, and accepts the
    ''' hop only when it is not one of the source device's own addresses and route_subnetcal_foripv6
    ''' returns True. It then checks whether des_ip is reached, or else expands the next device.
    ''' When src1_ip has no row, or its next hop is "UA", "NA" or empty, neither branch runs and the
    ''' result is Nothing.
    ''' </summary>
    Private Function fetch_otheripdet1_foripv6(ByVal src1_ip As String, ByVal uip_index As Integer, ByVal uip_index2 As Integer, ByVal k As Integer) As String
        Dim rslt, des_ipadd_str, next_hopip, nxtDeviceName As String
        Dim nxtdev_ip, nxtdev_int, cmb_gen_str As String
        Dim strNxtIFaceName As String = ""
        rslt = ""
        des_ipadd_str = ""
        Dim nxtdevint As String
        Dim i As Integer = 0
        Dim return_str As String = ""
        Dim dec_flg As Boolean = False
        Dim flg As Boolean
        rslt = ""
        Dim command As New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.next_hopip,IPV6_Info_pmt.next_hop_dev,IPV6_Info_pmt.int_name,IPV6_Info_pmt.next_hop_intname FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where IPV6_Info_pmt.ip_fulladd = ? ", con)
        command.Parameters.AddWithValue("?", If(src1_ip, ""))
        Dim reader As OleDbDataReader = command.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            flg = False
            nxtDeviceName = reader(3)
            next_hopip = reader(2)

            nxtdevint = reader(4)
            strNxtIFaceName = reader(5)
            flg = True

        End If
        reader.Close()
        Dim rt_flg As Boolean
        rt_flg = False

        Dim l As Integer
        ' UBound needs src_ipaddress to already be an array.
        For l = 0 To UBound(src_ipaddress)

            If next_hopip = src_ipaddress(l) Then
                rt_flg = True
                Exit For
            End If

        Next
        Dim rtm_srch As Boolean
        Dim targetDeviceCompleted, tgrcheck, destcheck, destupcheck, hoprtcheck As Boolean


        ' The prefix check runs only for a real next-hop value; otherwise rtm_srch stays False.
        If (next_hopip <> "UA" And next_hopip <> "" And next_hopip <> "NA") Then
            rtm_srch = route_subnetcal_foripv6(next_hopip)


        End If

        ' These three checks are fixed to True, so only the next-hop value, rt_flg, rtm_srch and
        ' flg decide the branch.
        targetDeviceCompleted = True
        tgrcheck = True
        hoprtcheck = True

        ' On an accepted hop, the next-hop address is recorded as visited and appended to path,
        ' reusing a lone empty slot in the same way as condforipv6_k.
        If (next_hopip <> "UA" And next_hopip <> "" And next_hopip <> "NA" And rt_flg = False And rtm_srch = True And flg = True And targetDeviceCompleted = True And tgrcheck = True And hoprtcheck = True) Then
            uip_index = uip_index + 1
            If (path(UBound(path)) <> "") Then
                uip_index2 = UBound(path) + 1
            Else
                uip_index2 = UBound(path)
            End If

            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index2)
            used_ip(uip_index) = next_hopip
            path(uip_index2) = next_hopip


            ' The destination is reached directly when the next-hop address itself is des_ip.
            If (next_hopip = des_ip And flg = True And hoprtcheck = True) Then

                dec_flg = True
                return_str = dec_flg & "#" & (k)
                fetch_otheripdet1_foripv6 = return_str
            Else

                ' Otherwise the next device's interface table is scanned. des_ip on any of its
                ' other interfaces counts as reached only when interfaceup_check returns True for
                ' that address.
                Dim command1 As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
                command1.Parameters.AddWithValue("?", If(nxtDeviceName, ""))
                Dim reader1 As OleDbDataReader = command1.ExecuteReader()
                While reader1.Read()
                    flg = False
                    If (reader1(1) <> "" And reader1(1) <> "UA") And (reader1(1) <> next_hopip) Then
                        nxtdev_ip = reader1(1)
                        nxtdev_int = reader1(3)
                        flg = interfaceup_check(nxtdev_ip)
                        hoprtcheck = True
                    End If

                    If (reader1(1) = des_ip) And flg = True And hoprtcheck = True Then

                        dec_flg = True
                        return_str = dec_flg & "#" & (k)
                        fetch_otheripdet1_foripv6 = return_str
                        ' The reader is closed before the early return so it does not stay open on
                        ' con.
                        reader1.Close()
                        Exit Function
                    End If
                End While
                reader1.Close()
                Dim intj As Integer = 0
                ' Counting comes before pushing so that condforipv6_l1 can grow IpAddress by
                ' exactly that many slots. Both functions apply the same filter.
                intj = condtocheckforipv6_l1(nxtDeviceName, next_hopip, strNxtIFaceName)

                des_ipadd_str = condforipv6_l1(nxtDeviceName, next_hopip, strNxtIFaceName, intj, k)
                fetch_otheripdet1_foripv6 = des_ipadd_str
            End If

        ElseIf (next_hopip <> "UA" And next_hopip <> "" And next_hopip <> "NA") Then
            ' A real next hop that belongs to the source device or fails the prefix check is a
            ' dead end. k moves to the next candidate and the last path entry, the address the
            ' caller just pushed, is dropped. Example: path {"a","b"} becomes {"a"}, and a
            ' one-entry path becomes a single empty slot.
            k = k - 1

            uip_index2 = UBound(path) - 1
            If (uip_index2 < 0) Then
                ReDim path(0)
            Else
                ReDim Preserve path(uip_index2)
            End If
            return_str = dec_flg & "#" & (k)
            fetch_otheripdet1_foripv6 = return_str
            Exit Function

        End If
    End Function
    Private Function condtocheckforipv6_l1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strNxtIFaceName As String) As Integer
        'counts number of interfaces
        Dim l As Integer = 0
        Dim command As New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ? ", con)
        command.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
        Dim reader As OleDbDataReader = command.ExecuteReader()
        While reader.Read()
            Dim nxtdev_ip, nxtdev_int As String
            Dim flg As Boolean
            flg = False
            Dim taghoprt As Boolean
            If reader(1) <> "" And reader(1) <> "UA" Then
                nxtdev_ip = reader(1)
                nxtdev_int = reader(2)
                flg = True
                taghoprt = True
            End If
            ' This is the same filter as in condforipv6_l, plus skipping addresses already in
            ' used_ip, so the count matches what condforipv6_l1 will push.
            If (reader(1) <> nexthop_ip1 And reader(1) <> "UA" And reader(1) <> "") And (StrComp(reader(1), "Unassigned", 1) <> 0) And flg = True And taghoprt = True Then
                Dim is_used As Boolean = False
                For m As Integer = 0 To UBound(used_ip)
                    If reader(1) = used_ip(m) Then
                        is_used = True
                        Exit For
                    End If
                Next
                If is_used = False Then
                    l = l + 1
                End If
            End If
        End While
        reader.Close()
        condtocheckforipv6_l1 = l

    End Function
    ''' <summary>
    ''' With l &gt; 0, it appends the next device's unused addresses after the current last slot of
    ''' IpAddress and returns the new top index. With l = 0 the device offers nothing new: unless
    ''' the hop itself is des_ip with its interface up, it pops IpAddress(k) and trims path back
    ''' before it.
    ''' </summary>
    Private Function condforipv6_l1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal k As Integer) As String
        Dim l1, k1 As Integer
        Dim n, nexthop_ip As String
        Dim flg As Boolean
        Dim taghoprt As Boolean
        Dim nxtdev_ip, nxtdev_int, cmb_gen_str, dec_val As String
        dec_val = ""
        Dim dec_flg As Boolean = False
        If (l > 0) Then

            Dim command As New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ? ", con)
            command.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
            Dim reader As OleDbDataReader = command.ExecuteReader()
            ' Example: with UBound(IpAddress) = 2 and l = 3, l1 = 5 and writing starts at k1 = 3;
            ' after three addresses k1 = 6, so k becomes 5.
            l1 = l + UBound(IpAddress)
            k1 = UBound(IpAddress) + 1

            ReDim Preserve IpAddress(l1)
            While reader.Read()
                flg = False
                If reader(1) <> "" And reader(1) <> "UA" Then
                    nxtdev_ip = reader(1)
                    nxtdev_int = reader(2)
                    flg = True
                    taghoprt = True
                End If

                If (reader(1) <> nexthop_ip1 And reader(1) <> "UA" And reader(1) <> "") And (StrComp(reader(1), "Unassigned", 1) <> 0) And flg = True And taghoprt = True Then
                    Dim is_used As Boolean = False
                    For m As Integer = 0 To UBound(used_ip)
                        If reader(1) = used_ip(m) Then
                            is_used = True
                            Exit For
                        End If
                    Next
                    If is_used = False Then
                        IpAddress(k1) = reader(1)
                        k1 = k1 + 1
                    End If
                End If
            End While
            reader.Close()

            k = k1 - 1
        ElseIf (l = 0) Then
            flg = False
            nexthop_ip = nexthop_ip1
            If (nexthop_ip <> "" And nexthop_ip <> "UA") Then
                flg = interfaceup_check(nexthop_ip)
            End If

            If nexthop_ip1 = des_ip And flg = True Then

                dec_flg = True
                dec_val = dec_flg & "#" & (k)
                condforipv6_l1 = dec_val
                Exit Function
            End If

            ' n is the candidate whose expansion failed. path is cut to the entries before n,
            ' which drops n and the hop appended after it.
            n = IpAddress(k)

            k = k - 1
            For l1 = 0 To UBound(path)
                If n = path(l1) Then

                    If (l1 = 0) Then
                        ReDim path(0)
                    Else
                        ReDim Preserve path(l1 - 1)
                    End If
                    Exit For
                End If
            Next

        End If
        ' Both the push case and the dead-end case return "False#k"; the True case has already
        ' returned earlier.
        dec_val = dec_flg & "#" & (k)
        condforipv6_l1 = dec_val
    End Function
    ''' <summary>
    ''' Returns True when any IPv6 address of nexthop_dev other than nexthop_ip equals des_ip; the
    ''' loop stops at the first match.
    ''' </summary>
    Private Function fetch_otheripv6det(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strNxtIFaceName As String) As Boolean

        Dim des_check, taghoprt As Boolean

        Dim command As New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ?", con)
        command.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        Dim reader As OleDbDataReader = command.ExecuteReader()
        While reader.Read()
            Dim nxtdev_ip, nxtdev_int As String
            Dim flg As Boolean = False
            If (reader(1) <> "" And reader(1) <> "UA" And reader(1) <> nexthop_ip) Then
                nxtdev_ip = reader(1)
                nxtdev_int = reader(2)
                flg = False
                flg = True
                taghoprt = True
            End If

            If (reader(1) = des_ip) And flg = True And taghoprt = True Then
                des_check = True
                Exit While
            End If

        End While
        reader.Close()
        fetch_otheripv6det = des_check

    End Function
    ''' <summary>
    ''' Makes two passes over the same join. The first counts system_device rows with a real address
    ''' to size src_ipaddress, and the second fills the array in row order; the count is returned.
    ''' With no matching rows, src_ipaddress keeps its previous size and contents.
    ''' </summary>
    Private Function functo_ret_srcipv6address() As Integer

        Dim cmd_query1 As New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.next_hopip,IPV6_Info_pmt.next_hop_dev,IPV6_Info_pmt.next_hop_intname FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref", con)
        Dim cmd_query_reader1 As OleDbDataReader = cmd_query1.ExecuteReader()
        Dim k As Integer = 0
        While cmd_query_reader1.Read()
            If (cmd_query_reader1(0) = system_device) And (cmd_query_reader1(1) <> "") And (cmd_query_reader1(1) <> "UA") Then
                k += 1
            End If
        End While
        cmd_query_reader1.Close() 'to close the recordset 
        If k > 0 Then
            ReDim src_ipaddress(k - 1)
        End If

        ' The filter runs in code over all joined rows rather than in the SQL, so both passes must
        ' use identical conditions to keep k inside the array.
        cmd_query1 = New OleDbCommand("SELECT dev_names.dev_name, IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.next_hopip,IPV6_Info_pmt.next_hop_dev,IPV6_Info_pmt.next_hop_intname FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num=IPV6_Info_pmt.ref", con)
        cmd_query_reader1 = cmd_query1.ExecuteReader()

        k = 0

        While cmd_query_reader1.Read()
            If (cmd_query_reader1(0) = system_device) And (cmd_query_reader1(1) <> "") And (cmd_query_reader1(1) <> "UA") Then
                src_ipaddress(k) = cmd_query_reader1(1)
                k = k + 1
            End If

        End While
        cmd_query_reader1.Close() 'to close the recordset 
        functo_ret_srcipv6address = k
    End Function
    ''' <summary>
    ''' Compares prefixes: the first subnet_mask characters of converttobinary(cur_ipadd) against
    ''' the first next_hopmask characters of converttobinary of the row's next_hopip. Equal text
    ''' gives True. Example: masks of 64 and 64 compare the first 64 characters of each string. No
    ''' row, or an empty or "UA" next hop or mask, leaves Result False.
    ''' </summary>
    Private Function route_subnetcal_foripv6(ByVal cur_ipadd As String) As Boolean
        Dim Result As Boolean
        Dim str_comp_val As Integer
        Dim subnetmask, nexthop_ip_rt, next_hopneta, next_hopmask, cur_ipadd_cur, cur_ipadd_netA As String
        Dim cmd_query_conf As New OleDbCommand("SELECT subnet_mask,next_hopip, next_hopmask,ip_fulladd from IPV6_Info_pmt where ip_fulladd = ?", con)
        cmd_query_conf.Parameters.AddWithValue("?", If(cur_ipadd, ""))
        Dim cmd_query_reader_conf As OleDbDataReader = cmd_query_conf.ExecuteReader()
        If cmd_query_reader_conf.HasRows = True Then
            cmd_query_reader_conf.Read()
            subnetmask = cmd_query_reader_conf(0)
            If (cmd_query_reader_conf(1) <> "" And cmd_query_reader_conf(2) <> "") And (cmd_query_reader_conf(1) <> "UA" And cmd_query_reader_conf(2) <> "UA") Then

                nexthop_ip_rt = cmd_query_reader_conf(1)

                next_hopneta = converttobinary(nexthop_ip_rt)
                next_hopmask = cmd_query_reader_conf(2)
                cur_ipadd_cur = cur_ipadd
                cur_ipadd_netA = converttobinary(cur_ipadd_cur)
                cur_ipadd_netA = Strings.Left(cur_ipadd_netA, subnetmask)
                next_hopneta = Strings.Left(next_hopneta, next_hopmask)


                str_comp_val = StrComp(cur_ipadd_netA, next_hopneta, 1)


                If str_comp_val = 0 Then
                    Result = True
                Else
                    Result = False
                End If

            Else
                Result = False
            End If

        End If
        cmd_query_reader_conf.Close()
        route_subnetcal_foripv6 = Result
    End Function

End Class
