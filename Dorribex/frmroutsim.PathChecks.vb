' These routines check next hops for the routing simulator. Each one queries the OLE DB database
' through the shared connection con, using form fields such as system_device, des_ip, path and
' all_paths. condtocheckfor_l and fetch_otheripdet scan the interfaces of a next-hop device. For
' each interface row they call interfaceup_check and, for OSPF source interfaces,
' ospf_area_cond_check, while their own reader is still open. route_subnetcal and ospf_cond_check
' test a single link. calculate_path joins the recorded prefix in all_paths with the new path
' array and appends the result once.
Imports System.Data.OleDb
Imports System.Math
Imports stdole
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    Private Function condtocheckfor_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String) As Integer
        Dim strreturn As OleDbCommand
        Dim retreader As OleDbDataReader
        Dim strtmpip, strtmpiface As String
        Dim binterfaceup, bconditiontochek As Boolean
        Dim intreturn As Integer = 0
        Dim intdev_index As Integer
        Dim bisswitch_check_reqd As Boolean = False
        Dim strswitchip As String
        intdev_index = fetchdeviceindex(nexthop_dev)
        ' Only device index 2 takes the VLAN-table branch. If that table returns a usable address,
        ' the result is 1 when the address differs from nexthop_ip and 0 when it matches.
        If intdev_index = 2 Then
            strswitchip = fetch_ipaddressforswitch_fromvlantable(nexthop_dev, nexthop_ip)
            If strswitchip <> "UA" And strswitchip <> "" And strswitchip <> "NA" Then
                bisswitch_check_reqd = True
            End If
            If strswitchip <> nexthop_ip And bisswitch_check_reqd Then
                intreturn = intreturn + 1
            End If
        End If
        ' The interface table is scanned only when the VLAN branch did not yield a usable address,
        ' so the switch case never adds to a table count.
        If bisswitch_check_reqd = False Then
            strreturn = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
            strreturn.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            retreader = strreturn.ExecuteReader
            Do While retreader.Read
                ' Only the up flag is reset per row. The area flag keeps its earlier value on
                ' placeholder rows, but those rows already fail the address tests at the count
                ' step.
                binterfaceup = False
                If retreader(1) <> "" And retreader(1) <> "UA" And retreader(1) <> "NA" Then
                    strtmpip = retreader(1)
                    strtmpiface = retreader(3)
                    binterfaceup = interfaceup_check(strtmpip)
                    bconditiontochek = True
                    If strSrcIFaceProt = "o" Then
                        bconditiontochek = False
                        ' The next hop is passed as the first address and the candidate interface
                        ' as the second, so areas are compared from the next-hop interface towards
                        ' each sibling interface.
                        bconditiontochek = ospf_area_cond_check(nexthop_ip, strtmpip, strNxtIFaceName, strtmpiface)

                    End If
                End If

                If retreader(1) <> nexthop_ip And (retreader(1) <> "UA" And retreader(1) <> "" And retreader(1) <> "NA") And StrComp(retreader(1), "Unassigned", CompareMethod.Text) <> 0 And binterfaceup = True And bconditiontochek = True Then
                    intreturn = intreturn + 1
                End If
            Loop
            retreader.Close()
        End If

        Return intreturn
    End Function
    ''' <summary>
    ''' Returns True unless the first vlan_details_temp row for this device number and address holds
    ''' "UA" in its seventh column. Having no row, or any other value, keeps the default True.
    ''' </summary>
    Private Function checkl3_interface_defined_forswitch(ByVal strtmpdev As String, ByVal strtmpip As String) As Boolean
        Dim strswitchl3comamnd As OleDbCommand
        Dim strswitchl3reader As OleDbDataReader
        Dim strswiitchl3_iptype As String = ""
        Dim intdevref As Integer
        checkl3_interface_defined_forswitch = True
        intdevref = function_toretdevicenumber(strtmpdev)
        ' The device number is inlined as text, while the address binds to the positional ?
        ' placeholder. OLE DB matches parameters by order, so the "@address" name is only a label.
        strswitchl3comamnd = New OleDbCommand("select * from vlan_details_temp where dev_ref=" & intdevref & " and address=?", con)
        strswitchl3comamnd.Parameters.AddWithValue("@address", If(strtmpip, ""))
        strswitchl3reader = strswitchl3comamnd.ExecuteReader
        If strswitchl3reader.HasRows Then
            strswitchl3reader.Read()
            strswiitchl3_iptype = strswitchl3reader(6)
        End If
        strswitchl3reader.Close()
        If strswiitchl3_iptype <> "" Then
            If strswiitchl3_iptype = "UA" Then
                checkl3_interface_defined_forswitch = False
            End If

        End If

    End Function
    ''' <summary>
    ''' Returns True when des_ip is reached through nexthop_dev. This holds when the switch VLAN
    ''' address equals des_ip and its L3 interface is defined, or when an interface row equals
    ''' des_ip, is up and passes the OSPF area rule. Every other path leaves the default False.
    ''' </summary>
    Private Function fetch_otheripdet(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String) As Boolean
        Dim strreturn As OleDbCommand
        Dim retreader As OleDbDataReader
        Dim strtmpip, strtmpiface As String
        Dim binterfaceup, bconditiontochek, bl3_switchif As Boolean
        Dim intdev_index As Integer
        Dim bisswitch_check_reqd As Boolean = False
        Dim strswitchip As String
        intdev_index = fetchdeviceindex(nexthop_dev)
        ' For a switch with a usable VLAN address that is not des_ip, the method returns False
        ' without scanning the interface table, because bisswitch_check_reqd stays True.
        If intdev_index = 2 Then
            strswitchip = fetch_ipaddressforswitch_fromvlantable(nexthop_dev, nexthop_ip)
            If strswitchip <> "UA" And strswitchip <> "" And strswitchip <> "NA" Then
                bl3_switchif = checkl3_interface_defined_forswitch(nexthop_dev, nexthop_ip)
                bisswitch_check_reqd = True
            End If
            If strswitchip = des_ip And bisswitch_check_reqd = True And bl3_switchif = True Then
                fetch_otheripdet = True
                Exit Function
            End If
        End If
        If bisswitch_check_reqd = False Then
            strreturn = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
            strreturn.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            retreader = strreturn.ExecuteReader
            Do While retreader.Read
                ' The next hop's own address is excluded here, so only a different interface on
                ' the same device can match des_ip.
                If retreader(1) <> "" And retreader(1) <> "UA" And retreader(1) <> nexthop_ip And retreader(1) <> "NA" Then
                    strtmpip = retreader(1)
                    strtmpiface = retreader(3)
                    binterfaceup = False
                    binterfaceup = interfaceup_check(strtmpip)
                    bconditiontochek = True
                    If strSrcIFaceProt = "o" Then
                        bconditiontochek = False
                        bconditiontochek = ospf_area_cond_check(nexthop_ip, strtmpip, strNxtIFaceName, strtmpiface)

                    End If
                End If
                If retreader(1) = des_ip And binterfaceup = True And bconditiontochek = True Then
                    fetch_otheripdet = True
                    ' The reader is closed before the early exit so the shared connection can run
                    ' the next command.
                    retreader.Close()
                    Exit Function
                End If
            Loop
            retreader.Close()
        End If

    End Function
    ''' <summary>
    ''' Decides whether OSPF may pass between two interfaces. Both addresses must have protocol "o".
    ''' Interfaces in the same area pass. Interfaces in different areas pass only when both areas
    ''' have con_to_backbone set, the first area type is D or S, and the second is D, S or T.
    ''' </summary>
    Function ospf_area_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim strDevNum, strNxtDevNum, strAreaNum, strAreaNumT As Integer
        Dim strAreaType, strAreaTypeT As String
        strAreaType = ""
        strAreaTypeT = ""
        ospf_area_cond_check = False
        'check if strIp is an ospf interface

        Dim Sel_Cmd As OleDbCommand
        Dim Sel_Reader As OleDbDataReader
        ' system_device must match a dev_names row, because the reader is read without a row
        ' check. The number fetched here is always replaced at the next query before any later
        ' use.
        Sel_Cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        Sel_Cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        Sel_Reader.Read()
        strDevNum = Sel_Reader("dev_num")
        Sel_Reader.Close()
        ' strIp must have an interface_details_pmt row, since Read's result is not checked before
        ' the protocol field is used.
        Sel_Cmd = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_ip", If(strIp, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        Sel_Reader.Read()
        If Sel_Reader("interface_protocol") = "o" Then
            ospf_area_cond_check = True
            strDevNum = Sel_Reader("dev_num")
        End If
        Sel_Reader.Close()

        'if strIp is an ospf interface then check whether strNxtHopIp is ospf interface also
        If ospf_area_cond_check = False Then
            Exit Function
        End If
        ospf_area_cond_check = False
        Sel_Cmd = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_ip", If(strNxtHopIP, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        Sel_Reader.Read()
        If Sel_Reader("interface_protocol") = "o" Then
            ospf_area_cond_check = True
            strNxtDevNum = Sel_Reader("dev_num")
        End If
        Sel_Reader.Close()

        'if strNxtHopIP is ospf interface check
        If ospf_area_cond_check = False Then
            Exit Function
        End If
        'if both the ip's are ospf then making the result false for below usage
        ospf_area_cond_check = False
        'finding out which area numbers strIface has
        Sel_Cmd = New OleDbCommand("SELECT area_pmt.area_num,area_pmt.area_type FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = " & strDevNum & " and ospf_interfaces_pmt.interface_name = ?  ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        If Sel_Reader.HasRows Then
            Sel_Reader.Read()
            strAreaNum = Sel_Reader(0)
            strAreaType = Sel_Reader(1)
        End If
        Sel_Reader.Close()

        ' Get the Area Numbers of current_ipadd & next ip
        Sel_Cmd = New OleDbCommand("SELECT area_pmt.area_num,area_pmt.area_type FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = " & strNxtDevNum & " and ospf_interfaces_pmt.interface_name = ?  ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_name", If(strNxtIFace, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        If Sel_Reader.HasRows Then
            Sel_Reader.Read()
            strAreaNumT = Sel_Reader(0)
            strAreaTypeT = Sel_Reader(1)
        End If
        Sel_Reader.Close()

        'if both the devices have the same area then area_type don't have any role
        ' Return True
        If strAreaNum = strAreaNumT Then
            ospf_area_cond_check = True
            Exit Function


        End If
        'if they are diff areas then check whether they are con_to_backbone
        Sel_Cmd = New OleDbCommand("SELECT con_to_backbone FROM area_pmt where dev_num = " & strDevNum & " and area_num = " & strAreaNum, con)
        Sel_Reader = Sel_Cmd.ExecuteReader
        Sel_Reader.Read()
        ' Return false if cur_ip is not con_to_backbone
        If Sel_Reader("con_to_backbone") = False Then

            Sel_Reader.Close()
            Exit Function

        End If
        Sel_Reader.Close()

        'check for nxt_ip
        Sel_Cmd = New OleDbCommand("SELECT con_to_backbone FROM area_pmt where dev_num = " & strNxtDevNum & " and area_num = " & strAreaNumT & "  ", con)
        Sel_Reader = Sel_Cmd.ExecuteReader
        Sel_Reader.Read()
        ' Return True if nxt_ip is con_to_backbone
        If Sel_Reader("con_to_backbone") = True Then
            ospf_area_cond_check = True

            Sel_Reader.Close()

        End If
        Sel_Reader.Close()

        If ospf_area_cond_check = False Then
            Exit Function
        End If
        'if both are ospf interfaces in diff areas with con_to_backbone areas
        'next check will be about area_type
        'if area_type is t in either case it wont pass through the interface
        'area_type can be d_not_oa or stub_natoo_oa
        ospf_area_cond_check = False
        ' Example: types "S" and "T" give True. "T" and "D" give False, because a T area is
        ' accepted only on the second side.
        If (strAreaType = "D" Or strAreaType = "S") And (strAreaTypeT = "D" Or strAreaTypeT = "S" Or strAreaTypeT = "T") Then

            ospf_area_cond_check = True

        End If

    End Function
    ''' <summary>
    ''' Builds a candidate path from the recorded prefix in all_paths (path_intiindex up to
    ''' currentip_index minus 1, skipping des_ip) followed by path. It appends the candidate to
    ''' all_paths only if it is not already stored and no prefix entry reappears in path.
    ''' </summary>
    Private Sub calculate_path()
        Dim bispathprinted As Boolean
        Dim path_ctr, i, temp_path_ctr, temparr_ctr As Integer
        Dim temp_path_beforecurindex_index As Integer
        Dim the_first_element_of_temp_path As String
        'ctr=control variable for the elements of the all_paths loop

        'ctr=control variable for the elements of the temp_path loop
        ReDim temp_path(UBound(path) + (currentip_index - path_intiindex))
        temp_path_beforecurindex_index = 0

        'transfering the portion of the path before the current_ipadd from all_paths  to temp_path
        For path_ctr = path_intiindex To currentip_index - 1
            If all_paths(path_ctr) <> des_ip Then
                temp_path(temp_path_beforecurindex_index) = all_paths(path_ctr)
                temp_path_beforecurindex_index = temp_path_beforecurindex_index + 1
            End If
        Next

        'transfering the path after the current_ipadd from path to temp_path
        For i = 0 To UBound(path)
            temp_path(temp_path_beforecurindex_index) = path(i)
            temp_path_beforecurindex_index = temp_path_beforecurindex_index + 1

        Next

        'checking whether the temp_path already exists in all_paths by comparing the first element of temp_path with first elements of all_paths
        the_first_element_of_temp_path = temp_path(0)
        ' path_exists is a form-level flag. It is left True only when every later element of
        ' temp_path matched consecutive entries of all_paths.
        path_exists = False
        For path_ctr = 0 To UBound(all_paths)
            ' When the first element is found at position k, temp_path(1) onward is compared with
            ' all_paths(k+1) onward. The loop variable itself is advanced, so after a mismatch the
            ' scan resumes beyond the compared stretch.
            If the_first_element_of_temp_path = all_paths(path_ctr) Then
                'ctr contains the index where the path is going to be started and if the similar path is found then ctr is
                'increased to ctr+1 and then compared with the other elements of the temp_path with da other elements of all_paths
                path_ctr = path_ctr + 1
                temparr_ctr = UBound(temp_path)
                For i = 1 To temparr_ctr
                    If temp_path(i) = all_paths(path_ctr) Then
                        path_exists = True
                        path_ctr = path_ctr + 1
                    Else
                        path_exists = False
                        Exit For
                    End If
                Next
            End If
            If path_exists = True Then
                Exit For
            End If
        Next
        bispathprinted = False
        'loop for checking the previously printed paths
        For path_ctr = path_intiindex To currentip_index - 1
            If all_paths(path_ctr) <> des_ip Then
                For temp_path_ctr = 0 To UBound(path)
                    If path(temp_path_ctr) = all_paths(path_ctr) Then
                        bispathprinted = True
                        Exit For
                    End If
                Next
            End If
        Next

        If bispathprinted = False And path_exists = False Then

            temparr_ctr = UBound(all_paths)

            ' Example: old bound 9, a 3-element path and a prefix of 2 give a new bound of 9 + 2 +
            ' 1 + 2 = 14. Writing starts at the old bound held in temparr_ctr.
            ReDim Preserve all_paths(UBound(path) + UBound(all_paths) + 1 + (currentip_index - path_intiindex)) ' need  to be careful here!!!!
            'adding da beginning of da all_path to all_path(temp_path_ctr) to preserve da values of da all_paths in ipman
            For path_ctr = path_intiindex To currentip_index - 1
                If all_paths(path_ctr) <> des_ip Then
                    all_paths(temparr_ctr) = all_paths(path_ctr)
                    temparr_ctr = temparr_ctr + 1
                End If
            Next
            For temp_path_ctr = 0 To UBound(path)
                'transfering the path from before da current_ipadd to all_paths before adding da remaining path
                all_paths(temparr_ctr) = path(temp_path_ctr)
                temparr_ctr = temparr_ctr + 1
            Next
            'Giving an index value for the path in all_paths_ind
            ReDim Preserve all_paths_ind(UBound(all_paths_ind) + 1)
            ' all_paths_ind gains one entry holding the new upper bound of all_paths for the path
            ' just added.
            all_paths_ind(UBound(all_paths_ind)) = UBound(all_paths)

        End If
    End Sub
    ''' <summary>
    ''' Same-area OSPF test. It returns True only when both addresses have protocol "o" and their
    ''' interfaces share an area number. The local ospf_check only steers the early exits; the
    ''' result comes from assigning the function name, so every exit before that returns False.
    ''' </summary>
    Function ospf_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim ospf_check As Boolean = False
        Dim strDevNum, strNxtDevNum, strAreaNum, strAreaNumT As Integer

        'check if strIp is an ospf interface

        Dim Sel_Cmd As OleDbCommand
        Dim Sel_Reader As OleDbDataReader
        ' As in ospf_area_cond_check, the system_device lookup must find a row. Its number is
        ' replaced when strIp proves to be OSPF.
        Sel_Cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        Sel_Cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        Sel_Reader.Read()
        strDevNum = Sel_Reader("dev_num")
        Sel_Reader.Close()
        Sel_Cmd = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_ip", If(strIp, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        Sel_Reader.Read()
        If Sel_Reader("interface_protocol") = "o" Then
            ospf_check = True
            strDevNum = Sel_Reader("dev_num")
        End If
        Sel_Reader.Close()

        'if strIp is an ospf interface then check whether strNxtHopIp is ospf interface also
        If ospf_check = False Then
            Exit Function
        End If
        ospf_check = False
        Sel_Cmd = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_ip", If(strNxtHopIP, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        Sel_Reader.Read()
        If Sel_Reader("interface_protocol") = "o" Then
            ospf_check = True
            strNxtDevNum = Sel_Reader("dev_num")
        End If
        Sel_Reader.Close()

        'if strNxtHopIP is ospf interface check
        If ospf_check = False Then
            Exit Function
        End If
        'if both the ip's are ospf then making ospf_check = false for below usage
        ospf_check = False
        'check whether both are in same areas scenario=1
        Sel_Cmd = New OleDbCommand("SELECT area_pmt.area_num FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = " & strDevNum & " and ospf_interfaces_pmt.interface_name = ?  ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        If Sel_Reader.HasRows Then
            Sel_Reader.Read()
            strAreaNum = Sel_Reader(0)
        End If
        Sel_Reader.Close()
        Sel_Cmd = New OleDbCommand("SELECT area_pmt.area_num FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = " & strNxtDevNum & " and ospf_interfaces_pmt.interface_name = ?  ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_name", If(strNxtIFace, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader

        If Sel_Reader.HasRows Then
            Sel_Reader.Read()
            strAreaNumT = Sel_Reader(0)
        End If
        Sel_Reader.Close()

        ' Missing area rows leave both numbers at 0, which also counts as the same area.
        If strAreaNum = strAreaNumT Then
            ospf_cond_check = True
        End If

    End Function
    ''' <summary>
    ''' Returns True when current_ipadd and the next_interface_ip stored on its row fall in the same
    ''' subnet. Each address is masked octet by octet with its own mask, and the two dotted results
    ''' are compared.
    ''' </summary>
    Function route_subnetcal(ByVal current_ipadd As String) As Boolean

        Dim current_interface_mask, next_interface_ip, next_interface_mask As String
        Dim second_subnet_add, first_subnet_add As String
        Dim intsubnet_compare, next_ip_mask As Integer
        Dim current_interface_mask_arr(), next_interface_mask_arr() As String
        Dim current_ipadd_arr() As String
        current_interface_mask = ""

        ' The address must have four dot-separated parts, since the loops below index parts 0 to
        ' 3.
        current_ipadd_arr = Split(current_ipadd, ".")

        Dim Sel_Cmd As OleDbCommand
        Dim Sel_Reader As OleDbDataReader
        Sel_Cmd = New OleDbCommand("SELECT interface_mask,next_interface_ip, next_interface_mask from interface_details_pmt where interface_ip = ?", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_ip", If(current_ipadd, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader

        If Sel_Reader.HasRows Then
            Sel_Reader.Read()
            current_interface_mask = Sel_Reader(0)


        End If
        ' The stored mask is converted before splitting, and the four-part loop needs the result
        ' in dotted form. If the address has no row, the mask starts as "".
        current_interface_mask = con_bits_toipadd_format(current_interface_mask)
        current_interface_mask_arr = Split(current_interface_mask, ".")
        second_subnet_add = CLng(current_ipadd_arr(0)) And CLng(current_interface_mask_arr(0))
        'computing the subnet_add of the curipadd
        For next_ip_mask = 1 To 3
            second_subnet_add = second_subnet_add + "." & (CLng(current_ipadd_arr(next_ip_mask)) And CLng(current_interface_mask_arr(next_ip_mask)))
        Next
        Dim next_ip_arr() As String
        Dim dimensions_ctr As Integer
        ' This reads the same row as the mask above, so current_ipadd must have a row. A pair is
        ' rejected when either field holds a marker, "", "UA" or "NA".
        If (Sel_Reader(1) <> "" And Sel_Reader(2) <> "") And (Sel_Reader(1) <> "UA" And Sel_Reader(2) <> "UA") And (Sel_Reader(1) <> "NA" And Sel_Reader(2) <> "NA") Then
            next_interface_ip = Sel_Reader(1)
            next_interface_mask = Sel_Reader(2)
            next_ip_arr = Split(next_interface_ip, ".")
            next_interface_mask = con_bits_toipadd_format(next_interface_mask)
            next_interface_mask_arr = Split(next_interface_mask, ".")
            'computing the first subnet_add 
            first_subnet_add = CLng(next_ip_arr(0)) And CLng(next_interface_mask_arr(0))
            For dimensions_ctr = 1 To 3

                first_subnet_add = first_subnet_add + "." & (CLng(next_ip_arr(dimensions_ctr)) And CLng(next_interface_mask_arr(dimensions_ctr)))
            Next

            intsubnet_compare = StrComp(second_subnet_add, first_subnet_add, CompareMethod.Text)
            If intsubnet_compare = 0 Then
                route_subnetcal = True
            Else
                route_subnetcal = False
            End If
        Else
            route_subnetcal = False
        End If
        ' The reader stays open until here because the neighbour fields come from the same row as
        ' the mask.
        Sel_Reader.Close()
    End Function

    ''' <summary>
    ''' Returns int_status of the first row for ip_add, implicitly converted to Boolean. An address
    ''' with no row returns the default False.
    ''' </summary>
    Public Function interfaceup_check(ByVal ip_add As String) As Boolean

        Dim Sel_Cmd As OleDbCommand
        Dim Sel_Reader As OleDbDataReader
        Sel_Cmd = New OleDbCommand("SELECT int_status from interface_details_pmt where interface_ip = ? ", con)
        Sel_Cmd.Parameters.AddWithValue("@interface_ip", If(ip_add, ""))
        Sel_Reader = Sel_Cmd.ExecuteReader
        If Sel_Reader.HasRows Then
            Sel_Reader.Read()
            interfaceup_check = Sel_Reader(0)
        End If
        Sel_Reader.Close()

    End Function
    ''' <summary>
    ''' Fills src_ipaddress with the interface addresses of system_device and returns how many it
    ''' found. The filtering is done in code over the full join, excluding only "" and "UA", so an
    ''' "NA" address is kept.
    ''' </summary>
    Private Function functo_ret_srcipaddress() As Integer
        Dim srcipctr As Integer
        Dim Sel_Cmd As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        Dim Sel_Reader As OleDbDataReader
        srcipctr = 0
        Sel_Reader = Sel_Cmd.ExecuteReader
        While Sel_Reader.Read
            If Sel_Reader(0) = system_device And (Sel_Reader(1) <> "" And Sel_Reader(1) <> "UA") Then
                srcipctr = srcipctr + 1
            End If
        End While
        Sel_Reader.Close()
        ' With no match, src_ipaddress keeps whatever it held before and the method returns 0.
        If srcipctr > 0 Then
            ReDim src_ipaddress(srcipctr - 1)
        End If
        ' The second pass must see the same rows as the counting pass. The array was sized from
        ' that count, so an extra matching row would index past its bound.
        Sel_Cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        Sel_Reader = Sel_Cmd.ExecuteReader
        srcipctr = 0
        While Sel_Reader.Read
            If Sel_Reader(0) = system_device And (Sel_Reader(1) <> "" And Sel_Reader(1) <> "UA") Then
                src_ipaddress(srcipctr) = Sel_Reader(1)
                srcipctr = srcipctr + 1
            End If
        End While
        Sel_Reader.Close()
        functo_ret_srcipaddress = srcipctr
    End Function

End Class
