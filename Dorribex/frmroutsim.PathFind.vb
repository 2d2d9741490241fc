' Searches the device and interface tables for a chain of interface addresses leading from the
' current system device to des_ip, and switches the session to a telnet target while logging the
' hop. path_find takes each source interface in turn and follows next_interface_ip links. When a
' link runs out, it takes further up interfaces from a stack kept in IpAddress, and it cuts path
' back when it meets an address already used. It shares path, used_ip, src_ipaddress and IpAddress
' with calculate_path, interfaceup_check and route_subnetcal, and it closes each reader on con
' before opening the next. resolve_telneted_device switches user_device and system_device,
' rebuilds the prompt and inserts a row into userlogin_info.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing is returned: on success calculate_path is called while path holds the hops, from
    ''' path(0), a source address, to the last address added. The search for that source then stops.
    ''' </summary>
    Public Sub path_find()
        ' i indexes the last filled slot of used_ip and only grows during a call, so used_ip
        ' gathers the addresses recorded for all sources. j indexes the last slot of path, x
        ' counts rows, and y is the top of the IpAddress stack.
        Dim i, j, y, x As Integer, flag, flag1, route_ok As Boolean
        Dim conn1, ref_ip, next_hop, next_ip, tmp_ip, res_ip As String
        ref_ip = ""
        conn1 = ""
        ' path and used_ip start each call as one empty slot; IpAddress is reset only after a
        ' source's search ends without reaching des_ip.
        ReDim path(0)
        ReDim used_ip(0)
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDbDataReader

        ' First of two passes over the same join: it only counts this device's interfaces that
        ' have an address, skipping empty and "UA", so that src_ipaddress can be sized before the
        ' second pass fills it. Both passes must use the same filter, or the fill would run past
        ' the array.
        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        rdr = cmd.ExecuteReader()
        x = 0
        While rdr.Read
            If rdr.Item(0) = system_device And (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") Then
                x = x + 1
            End If

        End While
        rdr.Close()

        ' With no usable interface x stays 0, src_ipaddress keeps its earlier size and the search
        ' below does not run.
        If x > 0 Then
            ReDim src_ipaddress(x - 1)
        End If

        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        rdr = cmd.ExecuteReader()
        x = 0
        While rdr.Read
            If rdr.Item(0) = system_device And (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") Then
                src_ipaddress(x) = rdr.Item(1)                              'storing all source device ips in an array
                x = x + 1
            End If
        End While
        rdr.Close()


        If x > 0 Then                                                   'loop until all source ips are used 
            ' Each source address starts a fresh path, but used_ip is kept, so a source already
            ' recorded as a hop from an earlier source is not searched again.
            For int1 = 0 To UBound(src_ipaddress)
                res_ip = src_ipaddress(int1)
                source_ip = res_ip

                j = 0
                flag1 = False
                ReDim Preserve used_ip(i)
                ReDim path(j)
                For int2 = 0 To UBound(used_ip)
                    If res_ip = used_ip(int2) Then                             'if source is used already dont follow the path
                        flag1 = True
                        Exit For
                    End If
                Next
                If flag1 = False Then

                    used_ip(i) = res_ip
                    path(j) = res_ip
                    ' Looks up the source's own row: next_dev (column 3) is the device at the far
                    ' end of the link and next_interface_ip (column 2) is its address, which
                    ' becomes the first hop.
                    cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?", con)
                    ' OLE DB binds ? parameters by position, and If(..., "") passes an empty
                    ' string in place of Nothing.
                    cmd.Parameters.AddWithValue("?", If(res_ip, ""))
                    rdr = cmd.ExecuteReader()
                    ' If no row matches, ref_ip and next_hop keep their values from the previous
                    ' source; ref_ip starts empty.
                    If rdr.HasRows Then
                        rdr.Read()
                        next_hop = rdr.Item(3)
                        ref_ip = rdr.Item(2)
                    End If
                    rdr.Close()
                    flag = False
                    ' UA, empty and NA mark a link with no remote address; then flag stays False
                    ' and the hop below is rejected whatever route_ok holds.
                    If ref_ip <> "UA" And ref_ip <> "" And ref_ip <> "NA" Then
                        flag = interfaceup_check(ref_ip)
                        route_ok = route_subnetcal(ref_ip)
                    End If
                    flag1 = False
                    ' A first hop that lands on another of this device's own interfaces is not
                    ' followed.
                    For int2 = 0 To UBound(src_ipaddress)
                        If ref_ip = src_ipaddress(int2) Then
                            flag1 = True
                            Exit For
                        End If
                    Next
                    ' Example: source A whose remote B is assigned, not local, routable by
                    ' route_subnetcal and up by interfaceup_check gives path = {A, B}, with i and
                    ' j each raised by one.
                    If ref_ip <> "UA" And ref_ip <> "" And ref_ip <> "NA" And flag1 = False And route_ok = True And flag = True Then
                        i = i + 1
                        j = j + 1

                        j = j
                        ReDim Preserve used_ip(i)
                        ReDim Preserve path(j)
                        used_ip(i) = ref_ip
                        path(j) = ref_ip
                        ' Exit For leaves the whole source loop, so any remaining sources are not
                        ' searched.
                        If ref_ip = des_ip Then
                            calculate_path()                               'final des ip is reached then end path finding
                            Exit For
                        End If
                        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                        rdr = cmd.ExecuteReader()

                        While rdr.Read
                            ' This scans every interface in the table, but only a row of next_hop,
                            ' the device that owns ref_ip, whose ip equals des_ip with its
                            ' interface up counts as reached. flag is not reset per row here, so a
                            ' row that is skipped keeps the previous row's result.
                            If (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") And rdr.Item(1) <> ref_ip Then
                                next_ip = rdr.Item(1)
                                flag = interfaceup_check(next_ip)
                            End If
                            ' GoTo loop1 skips the rest of this source's search and continues with
                            ' the next source.
                            If rdr.Item(1) = des_ip And flag = True And rdr.Item(0) = next_hop Then
                                calculate_path()                               'final des ip is reached then end path finding
                                rdr.Close()
                                GoTo loop1
                            End If
                        End While

                        rdr.Close()


                        ' Counts candidate next hops: every interface in the whole table, of any
                        ' device, that is up and has an address other than ref_ip. "Unassigned" is
                        ' matched without regard to case. The count sizes IpAddress, which then
                        ' serves as a stack of addresses still to try.
                        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                        rdr = cmd.ExecuteReader()
                        x = 0
                        While rdr.Read          'if ref ip is a source ip and not next hop ip
                            flag = False
                            If rdr.Item(1) <> "" And rdr.Item(1) <> "UA" Then
                                next_ip = rdr.Item(1)
                                flag = interfaceup_check(next_ip)
                            End If
                            If rdr.Item(1) <> ref_ip And rdr.Item(1) <> "UA" And rdr.Item(1) <> "" And StrComp(rdr.Item(1), "Unassigned", CompareMethod.Text) <> 0 And flag = True Then

                                x = x + 1
                            End If
                        End While
                        rdr.Close()
                        If x > 0 Then                               'ref ip is source ip holding for more than one hop ip
                            cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                            rdr = cmd.ExecuteReader()
                            ' The second pass must match the first one row for row; afterwards y
                            ' points at the last stored candidate, the top of the stack.
                            ReDim Preserve IpAddress(x - 1)
                            x = 0
                            While rdr.Read          'if ref ip is a source ip and holding for more than 1 hop ip
                                flag = False
                                If rdr.Item(1) <> "" And rdr.Item(1) <> "UA" Then
                                    next_ip = rdr.Item(1)
                                    flag = interfaceup_check(next_ip)
                                End If
                                If rdr.Item(1) <> ref_ip And rdr.Item(1) <> "UA" And rdr.Item(1) <> "" And StrComp(rdr.Item(1), "Unassigned", CompareMethod.Text) <> 0 And flag = True Then        'storing all next hop ips in an array which are in same subn
                                    IpAddress(x) = rdr.Item(1)
                                    x = x + 1
                                End If
                            End While
                            y = x - 1
                            rdr.Close()
                        Else
                            ' With no candidates the path is cleared and the loop below does not
                            ' run.
                            y = -1                       'if in same array next hop device is not found then taking the next hop form the recent path reached array
                            ReDim path(0)
                            j = 0
                        End If
                        ' Depth-first search with y as the top of the stack. A chosen entry is
                        ' recorded, but y is not lowered. When the search later comes back to that
                        ' index, the entry is found in used_ip and path is cut back to just before
                        ' it; this is how the search backs up.
                        While y >= 0                                                'loop until 0 index ie till first value of array is reached
                            next_ip = IpAddress(y)
                            flag1 = False
                            While y >= 0
                                next_ip = IpAddress(y)
                                For int2 = 0 To UBound(used_ip)                    'if next hop ip is used already or not
                                    If next_ip = used_ip(int2) Then
                                        flag1 = True
                                        Exit For
                                    End If
                                Next
                                If flag1 = True Then                               'if next hop ip used previously then revert back
                                    flag1 = False
                                    ' If path(0) matches, the whole path is dropped, leaving one
                                    ' empty slot. Otherwise path is cut to the entries before
                                    ' next_ip: path = {A, B, C} with next_ip = B leaves {A}. If
                                    ' next_ip is not in path, path is unchanged.
                                    If path(0) = next_ip Then
                                        ReDim path(0)
                                    Else
                                        For int3 = 0 To UBound(path)
                                            If path(int3) = next_ip Then
                                                ReDim Preserve path(int3 - 1)
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    y = y - 1
                                Else                                               'if next hop ip is not used already 
                                    i = i + 1
                                    ' After a reset, path holds one empty slot, which compares
                                    ' equal to "" here; that slot is filled instead of appending
                                    ' after it.
                                    If path(UBound(path)) <> "" Then
                                        j = UBound(path) + 1
                                    Else
                                        j = UBound(path)
                                    End If

                                    ReDim Preserve used_ip(i)
                                    ReDim Preserve path(j)
                                    used_ip(i) = next_ip
                                    path(j) = next_ip
                                    ' Exit While leaves only the inner loop, with y still pointing
                                    ' at the entry just taken.
                                    Exit While


                                End If
                            End While
                            ' y below 0 means every stacked candidate has been tried.
                            If y < 0 Then              'if next hop ip is 0 then the path search is discontinued
                                Exit While
                            End If
                            ' Follows the chosen interface's link: conn1 gets its
                            ' next_interface_ip and next_hop its next_dev. If no row matches,
                            ' conn1 and flag keep their earlier values.
                            cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? ", con)
                            cmd.Parameters.AddWithValue("?", If(next_ip, ""))
                            rdr = cmd.ExecuteReader()
                            If rdr.HasRows Then
                                rdr.Read()
                                flag = False
                                next_hop = rdr.Item(3)
                                conn1 = rdr.Item(2)
                                If conn1 <> "" And conn1 <> "UA" Then
                                    tmp_ip = conn1               ' next ipconfig remote ip
                                    flag = interfaceup_check(tmp_ip)
                                End If
                            End If
                            rdr.Close()
                            flag1 = False
                            For int2 = 0 To UBound(src_ipaddress)       'if ref_ip is same as src ip
                                If conn1 = src_ipaddress(int2) Then
                                    flag1 = True
                                    Exit For
                                End If
                            Next
                            ' Unlike the first hop, the route check here is made on next_ip, the
                            ' local end, not on conn1.
                            If conn1 <> "UA" And conn1 <> "" And conn1 <> "NA" Then
                                route_ok = route_subnetcal(next_ip)
                            End If
                            ' Each accepted link adds a pair to path, the local next_ip and then
                            ' its remote conn1: A, B, then C, D for a second link.
                            If conn1 <> "UA" And conn1 <> "" And conn1 <> "NA" And flag1 = False And route_ok = True And flag = True Then
                                i = i + 1
                                If path(UBound(path)) <> "" Then
                                    j = UBound(path) + 1
                                Else
                                    j = UBound(path)
                                End If

                                ReDim Preserve used_ip(i)
                                ReDim Preserve path(j)
                                used_ip(i) = conn1
                                path(j) = conn1

                                cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                                rdr = cmd.ExecuteReader()
                                ' Here any up interface with address des_ip ends the search,
                                ' without the next_hop device test used for the first hop.
                                While rdr.Read   'checking if final destination is reached or not
                                    flag = False
                                    If rdr.Item(1) <> "" And rdr.Item(1) <> "UA" Then
                                        next_ip = rdr.Item(1)
                                        flag = interfaceup_check(next_ip)
                                    End If
                                    If rdr.Item(1) = des_ip And flag = True Then
                                        calculate_path()                               'final des ip is reached then end path finding
                                        rdr.Close()
                                        GoTo loop1
                                    End If
                                End While
                                rdr.Close()
                                ' Counts fresh candidates, skipping conn1 and every address
                                ' already in used_ip.
                                cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                                rdr = cmd.ExecuteReader()
                                x = 0
                                While rdr.Read          'if ref ip is a source ip and not next hop ip
                                    flag = False
                                    If rdr.Item(1) <> "" And rdr.Item(1) <> "UA" Then
                                        next_ip = rdr.Item(1)
                                        flag = interfaceup_check(next_ip)
                                    End If
                                    If rdr.Item(1) <> conn1 And rdr.Item(1) <> "UA" And rdr.Item(1) <> "" And StrComp(rdr.Item(1), "Unassigned", CompareMethod.Text) <> 0 And flag = True Then         'storing the next hop ip held by ref ip and not wen available if it is used
                                        flag1 = False
                                        For int4 = 0 To UBound(used_ip)
                                            If rdr.Item(1) = used_ip(int4) Then
                                                flag1 = True
                                                Exit For
                                            End If
                                        Next
                                        If flag1 = False Then
                                            x = x + 1
                                        End If

                                    End If
                                End While
                                rdr.Close()
                                If x > 0 Then                              'if next ip holds other next hop ips then storing it in array
                                    cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                                    rdr = cmd.ExecuteReader()
                                    ' New candidates are pushed above the current end of
                                    ' IpAddress. Example: with UBound(IpAddress) = 2 and x = 2,
                                    ' the array grows to 0..4, slots 3 and 4 are filled and y
                                    ' becomes 4. Entries between the old y and the old end were
                                    ' already taken, so popping them later only cuts path back.
                                    y = x + UBound(IpAddress)
                                    x = UBound(IpAddress) + 1

                                    ReDim Preserve IpAddress(y)
                                    While rdr.Read          'if ref ip is a source ip and holding for more than 1 hop ip
                                        flag = False
                                        If rdr.Item(1) <> "" And rdr.Item(1) <> "UA" Then
                                            next_ip = rdr.Item(1)
                                            flag = interfaceup_check(next_ip)
                                        End If
                                        If rdr.Item(1) <> conn1 And rdr.Item(1) <> "UA" And rdr.Item(1) <> "" And StrComp(rdr.Item(1), "Unassigned", CompareMethod.Text) <> 0 And flag = True Then        'storing all next hop ips in an array which are in same subn 
                                            flag1 = False
                                            For int4 = 0 To UBound(used_ip)
                                                If rdr.Item(1) = used_ip(int4) Then
                                                    flag1 = True
                                                    Exit For
                                                End If
                                            Next
                                            If flag1 = False Then
                                                IpAddress(x) = rdr.Item(1)
                                                x = x + 1
                                            End If

                                        End If
                                    End While
                                    rdr.Close()
                                    y = x - 1
                                ElseIf x = 0 Then
                                    ' No fresh candidate: if conn1 is des_ip and up, the search
                                    ' succeeds.
                                    flag = False
                                    tmp_ip = conn1
                                    If tmp_ip <> "" And tmp_ip <> "UA" Then
                                        flag = interfaceup_check(tmp_ip)
                                    End If
                                    If conn1 = des_ip And flag = True Then 'if final destination is reached or not
                                        calculate_path()                               'final des ip is reached then end path finding
                                        GoTo loop1
                                    End If
                                    Dim chk_path As String
                                    ' Otherwise this is a dead end: the entry at y is popped and
                                    ' path is cut to the entries before it.
                                    chk_path = IpAddress(y)
                                    y = y - 1
                                    For int2 = 0 To UBound(path)
                                        If path(int2) = chk_path Then    'if pathfinder dint find a next device to follow
                                            If int2 = 0 Then
                                                ReDim path(0)
                                            Else
                                                ReDim Preserve path(int2 - 1)
                                            End If
                                            Exit For
                                        End If

                                    Next
                                End If

                            ElseIf conn1 <> "UA" And conn1 <> "" And conn1 <> "NA" Then   'if reference ip and next ip is same as that of next ips subnet and not reference
                                ' A remote that is assigned but fails the source, route or up test
                                ' pops the entry and drops the last element of path, the next_ip
                                ' just added. When conn1 has no address, y is left as is, so the
                                ' next pass finds IpAddress(y) in used_ip and backs up.
                                y = y - 1

                                j = UBound(path) - 1
                                ReDim Preserve path(j)

                            End If
                        End While
                        ' Reached only when the stack runs out; the success jumps to loop1 leave
                        ' IpAddress as it was until the next source resizes it.
                        ReDim IpAddress(0)
                        ' Moves i past the last filled slot so the next source gets a new slot in
                        ' used_ip.
                        i = i + 1                                        'for final destination ip and device to be stored in array
                    End If
                End If
' Target of the GoTo jumps taken after calculate_path; control resumes with the next source.
loop1:
            Next

        End If
    End Sub
    ''' <summary>
    ''' Makes the telnet target the current device. The previous user and system device names go
    ''' into tel_from_use_dev and tel_from_sys_dev, then user_device and system_device are switched,
    ''' the prompt is rebuilt and a login row is written.
    ''' </summary>
    Public Sub resolve_telneted_device(ByVal telnet_dev_name As String)
        Dim i As Integer
        Dim telneted_ipdev As String
        Dim count_dev As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim ipdev As String = ""
        ' count_dev bounds the scan of user_System_devices_map, which is read with system names in
        ' row 0 and user names in row 1, one column per device.
        cmd = New OleDbCommand("select count(dev_name) from dev_names", con)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows Then
            rdr.Read()
            count_dev = CInt(rdr.Item(0))
        End If
        rdr.Close()

        ' Without ping_host the target comes from des_ip: the device owning that interface becomes
        ' system_device and its user name is looked up. With ping_host, telnet_dev_name is a user
        ' name and is mapped the other way.
        If ping_host = False Then
            cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?  ", con)
            cmd.Parameters.AddWithValue("?", If(des_ip, ""))
            rdr = cmd.ExecuteReader
            rdr.Read()
            tel_from_use_dev = user_device
            tel_from_sys_dev = system_device
            system_device = rdr.Item(0)
            telneted_ipdev = rdr.Item(0)
            rdr.Close()
            ' If no column matches, user_device keeps its previous value.
            For i = 0 To count_dev - 1
                If user_System_devices_map(0, i) = system_device Then
                    user_device = user_System_devices_map(1, i)
                    Exit For
                End If
            Next
        Else
            tel_from_use_dev = user_device
            tel_from_sys_dev = system_device
            user_device = telnet_dev_name
            telneted_ipdev = telnet_dev_name
            ' If no column matches, system_device keeps its previous value.
            For i = 0 To count_dev - 1
                If user_System_devices_map(1, i) = user_device Then
                    system_device = user_System_devices_map(0, i)
                    Exit For
                End If
            Next

        End If
        ' Example: telneted_ipdev = R2 gives cli_prompt "user@R2>". It holds the system name in
        ' the des_ip case and the user name in the ping_host case.
        user_host = "user@" & telneted_ipdev
        prompt = ">"
        cli_prompt = user_host & prompt
        Dim devfrom, time As String
        devfrom = tel_from_use_dev
        ' 24-hour clock, for example 14:05:09.
        time = Now.ToString("HH:mm:ss")
        ' Picks the originating device's interface whose next_dev is the telnet target. Without a
        ' match, ipdev ends as the last row's address, and it stays empty when that device has no
        ' rows.
        cmd = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.next_dev from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(tel_from_sys_dev, ""))
        rdr = cmd.ExecuteReader
        While rdr.Read
            If rdr.Item(1) = telneted_ipdev Then
                ipdev = rdr.Item(0)
                Exit While
            End If
            ipdev = rdr.Item(0)
        End While
        rdr.Close()
        Dim tel_dev_no As Integer
        Dim teldev As String

        ' If no device has the name in telneted_ipdev, tel_dev_no stays 0 and that 0 is logged.
        cmd = New OleDbCommand("select dev_num,dev_name from dev_names where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(telneted_ipdev, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            tel_dev_no = CInt(rdr.Item(0))
            teldev = rdr.Item(1)
        End If
        rdr.Close()
        ' Parameters bind by position to user_name, time_info, tty_from and ref: the originating
        ' user device, the time, the local interface address and the target's dev_num.
        cmd = New OleDbCommand("insert into userlogin_info (user_name,time_info,tty_from,ref) values (?,?,?,?)", con)
        cmd.Parameters.AddWithValue("?", If(devfrom, ""))
        cmd.Parameters.AddWithValue("?", time)
        cmd.Parameters.AddWithValue("?", If(ipdev, ""))
        cmd.Parameters.AddWithValue("?", tel_dev_no)
        cmd.ExecuteNonQuery()

    End Sub

End Class
