' Simulates reachability checks over a device topology held in an OLE DB database, and walks a
' text configuration file. AddStatement reads the temporary configuration file block by block,
' matching nested Begin/End headers against a space-separated path, and rewrites the file through
' a second temporary file. route_ping and route_ping_foripv6 first look for a directly matching
' interface row; otherwise they reset the shared all_paths arrays, call a path search and read its
' result back from all_paths. path_find_dynamic hops from each source address to the next
' interface address, gating each hop on subnet, interface, protocol and filter checks, and records
' hops in the shared used_ip and path arrays. The helpers read single values from the device,
' interface and VLAN tables over the shared connection con.
Imports System.Management
Imports System.IO
Imports System.Reflection.Emit
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Net.Sockets
Imports JuniperGNC
Partial Public Class frmroutsim
    Inherits Form

    ''' <summary>
    ''' Locates the block named by search_string inside the system_device block of jconfig_tmp.jcf
    ''' and looks in it for a child block headed "Begin " &amp; strStmtToSearch. Each matched header
    ''' line is appended to cmds_show, so cmds_show must already be dimensioned before the call.
    ''' Every line written goes to jconfig_tmp1.jcf, which is then copied back over jconfig_tmp.jcf.
    ''' </summary>
    Sub AddStatement(ByVal search_string As String, ByVal strStmtToSearch As String)
        Dim cmd_split(), LineFrmFile_Actual, LineFrmFile_Range As String
        Dim str_file_line_str As String = ""
        Dim search_string_rev() As String, search_string_temp() As String
        Dim intfilecounter, max_match_count As Integer
        Dim search_string_temp_cpy As String = ""
        Dim TempStmt_cnt, TempStmt_Status As Integer
        Dim TempStmt As String = ""

        ' The trailing space makes cmd_split end with an empty element, giving one more slot than
        ' the path has tokens; "interfaces ge-0/0/0" becomes {"interfaces", "ge-0/0/0", ""}.
        Dim search_string_new As String = search_string & " "
        If (search_string <> "") Then
            cmd_split = Split(search_string_new, " ", , vbBinaryCompare)
        Else
            ' Splitting a single space yields two empty elements, so cmd_split(0) exists for the
            ' comparison below; search_string is then put back to empty.
            search_string = " "
            cmd_split = Split(search_string, " ", , vbBinaryCompare)
            search_string = ""
        End If

        ' Both values get the "Begin " prefix so they can be compared directly with whole trimmed
        ' header lines read from the file.
        strStmtToSearch = "Begin " & strStmtToSearch
        LineFrmFile_Actual = system_device
        LineFrmFile_Actual = "Begin " & LineFrmFile_Actual
        LineFrmFile_Range = ""
        ' FreeFile is called again after the first open, so the input and output handles differ.
        Dim int_origdevfile As Integer = FreeFile()
        FileOpen(int_origdevfile, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        Dim int_topologyfile As Integer = FreeFile()
        FileOpen(int_topologyfile, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        Do Until EOF(int_origdevfile)
            LineFrmFile_Range = LineInput(int_origdevfile)
            ' Lines before the device header are copied unchanged by the Else branch below.
            If LineFrmFile_Range = LineFrmFile_Actual Then
                PrintLine(int_topologyfile, LineFrmFile_Range)
                ' This loop reads to the end of the file, so only the first header equal to "Begin
                ' " & system_device is searched; the outer loop ends after it.
                Do Until EOF(int_origdevfile)
                    LineFrmFile_Range = LineInput(int_origdevfile)
                    ' InStr is a substring test, so any line containing "Begin" counts as an
                    ' opening header and any line containing "End" counts as a closer.
                    If InStr(LineFrmFile_Range, "Begin") <> 0 Then
                        search_string_rev = Split(Trim(LineFrmFile_Range), " ", , CompareMethod.Binary)
                        ' Builds the candidate path for this header. With no prior match it is the
                        ' tokens after "Begin"; after a match it is the matched prefix plus those
                        ' tokens, so "Begin ge-0/0/0" under a matched "interfaces" yields
                        ' "interfaces ge-0/0/0".
                        If (str_file_line_str = "") Then
                            If UBound(search_string_rev) > 0 Then
                                search_string_temp_cpy = search_string_rev(1)
                            End If
                            For intfilecounter = 2 To UBound(search_string_rev)
                                search_string_temp_cpy = search_string_temp_cpy & " " & search_string_rev(intfilecounter)
                            Next
                        Else
                            search_string_temp_cpy = str_file_line_str
                            For intfilecounter = 1 To UBound(search_string_rev)
                                search_string_temp_cpy = search_string_temp_cpy & " " & search_string_rev(intfilecounter)
                            Next
                        End If
                        search_string_temp = Split(search_string_temp_cpy, " ", , CompareMethod.Binary)
                        ' max_match_count = 0 means the scan is not inside a rejected block. Each
                        ' rejected header raises it and each End lowers it, so children of a
                        ' non-matching block are never compared.
                        If InStr(search_string, search_string_temp_cpy, CompareMethod.Binary) <> 0 And max_match_count = 0 Then
                            ' The last token must equal the search token at the same depth,
                            ' because InStr alone would accept partial tokens. For the search
                            ' "interfaces ge-0/0/0.1", the candidate "interfaces ge-0/0/0" is a
                            ' substring, but cmd_split(1) is "ge-0/0/0.1" and so the candidate is
                            ' rejected.
                            If cmd_split(UBound(search_string_temp)) = search_string_temp(UBound(search_string_temp)) Then
                                ' Keeps the matched prefix so that the next deeper header is built
                                ' on top of it.
                                str_file_line_str = search_string_temp_cpy
                                ReDim Preserve Me.cmds_show(UBound(Me.cmds_show) + 1)
                                Me.cmds_show(UBound(Me.cmds_show)) = LineFrmFile_Range
                                ' The candidate equals the whole search path, ignoring case, so
                                ' this header opens the target block.
                                If StrComp(search_string, search_string_temp_cpy, CompareMethod.Text) = 0 Then
                                    PrintLine(int_topologyfile, LineFrmFile_Range)
                                    TempStmt_cnt = 0
                                    TempStmt_Status = 0
                                    ' Scans the target block's contents. TempStmt_cnt tracks how
                                    ' deep the scan is in nested blocks, so only an End at depth 0
                                    ' closes the target block.
                                    Do Until EOF(int_origdevfile)

                                        LineFrmFile_Range = LineInput(int_origdevfile)
                                        TempStmt = Trim(LineFrmFile_Range)
                                        ' The statement's header was found. The rest of the file
                                        ' is copied and the scan stops, and the outer loop also
                                        ' ends because the input is at EOF.
                                        If TempStmt = strStmtToSearch Then
                                            PrintLine(int_topologyfile, LineFrmFile_Range)
                                            Do Until EOF(int_origdevfile)
                                                LineFrmFile_Range = LineInput(int_origdevfile)
                                                PrintLine(int_topologyfile, LineFrmFile_Range)
                                            Loop
                                            Exit Do

                                        ElseIf (InStr(TempStmt, "Begin") <> 0) Then
                                            PrintLine(int_topologyfile, LineFrmFile_Range)
                                            TempStmt_cnt = TempStmt_cnt + 1
                                        ElseIf ((InStr(TempStmt, "End") <> 0) And (TempStmt_cnt <> 0)) Then
                                            PrintLine(int_topologyfile, LineFrmFile_Range)
                                            TempStmt_cnt = TempStmt_cnt - 1

                                        ElseIf ((InStr(TempStmt, "End") <> 0) And (TempStmt_cnt = 0)) Then
                                            Do Until EOF(int_origdevfile)
                                                LineFrmFile_Range = LineInput(int_origdevfile)
                                                PrintLine(int_topologyfile, LineFrmFile_Range)
                                            Loop
                                            Exit Do
                                        Else
                                            PrintLine(int_topologyfile, LineFrmFile_Range)
                                        End If

                                    Loop
                                Else
                                    PrintLine(int_topologyfile, LineFrmFile_Range)
                                End If
                            Else
                                PrintLine(int_topologyfile, LineFrmFile_Range)
                                max_match_count = max_match_count + 1
                            End If
                        Else
                            PrintLine(int_topologyfile, LineFrmFile_Range)
                            max_match_count = max_match_count + 1
                        End If

                    ElseIf (InStr(LineFrmFile_Range, "End") <> 0) And (max_match_count <> 0) Then
                        max_match_count = max_match_count - 1
                        PrintLine(int_topologyfile, LineFrmFile_Range)
                    ElseIf (InStr(LineFrmFile_Range, "End") <> 0) And (max_match_count = 0) Then
                        PrintLine(int_topologyfile, LineFrmFile_Range)
                    Else
                        PrintLine(int_topologyfile, LineFrmFile_Range)
                    End If
                Loop
            Else
                PrintLine(int_topologyfile, LineFrmFile_Range)
            End If
        Loop

        ' Both files are closed before they are reopened with their roles swapped, because the
        ' temporary copy must be complete before it is written back over the original.
        FileClose(int_origdevfile)
        FileClose(int_topologyfile)
        int_origdevfile = FreeFile()
        FileOpen(int_origdevfile, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        int_topologyfile = FreeFile()
        FileOpen(int_topologyfile, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)


        Do Until EOF(int_topologyfile)

            LineFrmFile_Range = LineInput(int_topologyfile)
            PrintLine(int_origdevfile, LineFrmFile_Range)
        Loop

        FileClose(int_origdevfile)
        FileClose(int_topologyfile)
        ' The flag is set on every call, whether or not a matching block was found.
        config_modified = True
    End Sub

    ''' <summary>
    ''' Returns True when the destination is reachable. A directly matching interface row is
    ''' accepted first, and path_find_dynamic is the fallback. On a direct match, a success message
    ''' is left in cmd_status.
    ''' </summary>
    Private Function route_ping() As Boolean
        Dim intdesipnum As Integer
        Dim strdesipname As String

        Dim strsourceipadd As String = ""

        route_ping = False
        intdesipnum = 0
        Dim intinterfacenum As Integer = 0
        ' dev_used_ind decides which device name and address pair the direct-match scan below
        ' looks for.
        If dev_used_ind = 3 Then

            intdesipnum = fetch_destinationdevicenum(des_ip)
            strdesipname = fetch_destinationdevicename(intdesipnum)

            Dim intdesdevindex As Integer = fetchdeviceindex(strdesipname)
            ' The source device's first usable address is compared with des_ip. In both outcomes
            ' the address looked up becomes des_ip, but only a different subnet switches the
            ' device name to system_device.
            If (intdesdevindex = 3) Then
                Dim intsrcdevnum As Integer = function_toretdevicenumber(system_device)
                Dim strsrcdevname As String = fetch_destinationdevicename(intsrcdevnum)
                strsourceipadd = fetch_srcipaddress(intsrcdevnum)
                If (check_source_destination_samesubnet(strsourceipadd, des_ip) = False) Then
                    strdesipname = system_device
                    strsourceipadd = des_ip
                Else
                    strsourceipadd = des_ip
                End If
            Else
                strsourceipadd = des_ip
            End If


        ElseIf dev_used_ind = 1 Or dev_used_ind = 2 Then
            intdesipnum = fetch_destinationdevicenum(des_ip)
            strdesipname = fetch_destinationdevicename(intdesipnum)
            Dim desname As String = strdesipname
            Dim intdesdevindex As Integer = fetchdeviceindex(strdesipname)
            ' Any other device index falls back to looking for des_ip on system_device.
            If (intdesdevindex = 3) Then '' Check for the redundancy incase of details fetched from system device is L3 switch that redirects to router
                '' It for instance to check a device connected to other than  Global router

                Dim intsrcdevnum As Integer = function_toretdevicenumber(system_device)
                strdesipname = fetch_destinationdevicename(intsrcdevnum)
                strsourceipadd = fetch_srcipaddress(intsrcdevnum)
                If (check_source_destination_samesubnet(strsourceipadd, des_ip) = False) Then
                    strdesipname = system_device
                    strsourceipadd = des_ip
                End If

            Else
                strdesipname = system_device
                strsourceipadd = des_ip
            End If

        Else
            strdesipname = system_device
            strsourceipadd = des_ip
        End If
        ' Scans every interface row joined to its device name; the first row matching the chosen
        ' pair decides the result without a path search.
        Dim cmd As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)

        Dim dr As OleDbDataReader 'Datareader object that reads the database
        dr = cmd.ExecuteReader

        Do While dr.Read

            ' Requires the address, the device name and an active int_status; rows whose address
            ' is "UA" are skipped.
            If dr(1) = strsourceipadd And dr(0) = strdesipname And dr(1) <> "UA" And dr(2) = True Then
                ' A direct match is reported as reachable only if check_samevlan also passes;
                ' otherwise the function returns False at once.
                If check_samevlan() Then


                    ' The reply text is fixed, not measured.
                    cmd_status = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"

                    route_ping = True
                    dr.Close()
                    Exit Function
                Else


                    route_ping = False
                    dr.Close()
                    Exit Function

                End If

            End If

        Loop
        dr.Close()
        ' all_paths_ind and all_paths are cut back to one element before the search so that
        ' results from an earlier call cannot count.
        Dim hackip As Integer = 0

        ReDim Me.all_paths_ind(hackip)
        Me.all_paths_ind(hackip) = 0
        ReDim Me.all_paths(0)
        path_find_dynamic()

        ' A UBound of 0 means only the initial slot exists, so the search recorded no path.
        If UBound(Me.all_paths) <= 0 Then
            route_ping = False
        Else
            route_ping = True

        End If

        ' The hop trackers are cleared only on this path; the early returns above leave them as
        ' they were.
        ip_next = ""
        ip_prev = ""
        ip_current = ""


    End Function
    Private Function check_source_destination_samesubnet(ByVal strtmpsrcip As String, ByVal strtmpdesip As String) As Boolean
        Dim stdsubnetip As String = "255.255.255.0"
        Dim intsamesubnetcom As Integer
        If strtmpsrcip <> "UA" And strtmpsrcip <> "NA" And strtmpsrcip <> "" Then
            strtmpsrcip = subnetanding(strtmpsrcip, stdsubnetip)
        End If
        If strtmpdesip <> "UA" And strtmpdesip <> "NA" And strtmpdesip <> "" Then
            strtmpdesip = subnetanding(strtmpdesip, stdsubnetip)
        End If

        intsamesubnetcom = StrComp(strtmpsrcip, strtmpdesip, CompareMethod.Text)
        If intsamesubnetcom = 0 Then
            check_source_destination_samesubnet = True
        Else
            check_source_destination_samesubnet = False
        End If
    End Function
    ''' <summary>
    ''' Returns the device's first interface address that is not 'UA', in whatever order the
    ''' database returns rows; with no such row, the result is Nothing.
    ''' </summary>
    Private Function fetch_srcipaddress(ByVal intdevnum As Integer) As String
        Dim strsrcipaddress As String
        Dim cmds As New OleDbCommand("select interface_ip from interface_details_pmt where dev_num=" & intdevnum & " and interface_ip<>'UA'", con)
        Dim drs As OleDbDataReader
        drs = cmds.ExecuteReader
        If drs.HasRows Then
            drs.Read()
            strsrcipaddress = drs(0)
        End If
        drs.Close()
        fetch_srcipaddress = strsrcipaddress
    End Function
    ''' <summary>
    ''' Returns the column at ordinal 1 of the dev_names row for the number, or an empty string when
    ''' there is no row.
    ''' </summary>
    Private Function fetch_destinationdevicename(ByVal intdevnum As Integer) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strdevname As String
        strdevname = ""
        cmd = New OleDbCommand("select * from dev_names where dev_num=" & intdevnum, con)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            strdevname = dr(1)
        End If
        dr.Close()
        fetch_destinationdevicename = strdevname
    End Function
    ''' <summary>
    ''' Returns the value at column ordinal 10 of the first interface row with this address, or 0
    ''' when none matches. OLE DB binds the "?" markers by position, so the parameter name is not
    ''' used.
    ''' </summary>
    Private Function fetch_destinationdevicenum(ByVal strdestip As String) As Integer

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intdevnum As Integer

        intdevnum = 0
        cmd = New OleDbCommand("select * from interface_details_pmt where interface_ip=?", con)
        cmd.Parameters.AddWithValue("@interface_ip", If(strdestip, ""))

        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            intdevnum = dr(10)
        End If
        dr.Close()
        fetch_destinationdevicenum = intdevnum

    End Function
    ''' <summary>
    ''' Performs the IPv6 version of route_ping, using IPV6_Info_pmt. It accepts a row giving des_ip
    ''' on system_device, or a loopback destination written in any of three forms, and otherwise
    ''' runs path_find_dynamic_foripv6.
    ''' </summary>
    Private Function route_ping_foripv6() As Boolean



        Dim cmd As New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref", con)
        route_ping_foripv6 = False
        Dim dr As OleDbDataReader 'Datareader object that reads the database
        Dim num As Integer = 0
        Dim bln_res As Integer = 0
        dr = cmd.ExecuteReader
        Do While dr.Read

            If dr(1) = des_ip And dr(0) = system_device And dr(1) <> "UA" Then
                cmd_status = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"

                route_ping_foripv6 = True
                dr.Close()
                Exit Function
            ElseIf des_ip = "::1" Or des_ip = "0000:0000:0000:0000:0000:0000:0000:0001" Or des_ip = "0:0:0:0:0:0:0:1" Then
                cmd_status = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                route_ping_foripv6 = True
                dr.Close()
                Exit Function
            End If
        Loop
        dr.Close()
        Dim hackip As Integer = 0

        ' The shared path arrays are reset in the same way as in route_ping before the IPv6 search
        ' fills them.
        ReDim Me.all_paths_ind(hackip)
        Me.all_paths_ind(hackip) = 0
        ReDim Me.all_paths(0)
        path_find_dynamic_foripv6()

        If UBound(Me.all_paths) <= 0 Then
            route_ping_foripv6 = False
        Else
            route_ping_foripv6 = True

        End If

        ip_next = ""
        ip_prev = ""
        ip_current = ""


    End Function
    ''' <summary>
    ''' Reads the protocol code of an interface from interface_details_temp. It expects at least one
    ''' row for the address and returns the first row's value.
    ''' </summary>
    Private Function functo_retsourceprotocol(ByVal srcint_ip As String) As String
        Dim strreturnvalue As String
        Dim cmd As New OleDbCommand("SELECT interface_protocol from interface_details_temp where interface_ip = ?  ", con)
        cmd.Parameters.AddWithValue("@interface_ip", If(srcint_ip, ""))

        Dim dr As OleDbDataReader 'Datareader object that reads the database


        dr = cmd.ExecuteReader

        dr.Read()
        strreturnvalue = dr("interface_protocol")
        dr.Close()
        Return strreturnvalue

    End Function
    ''' <summary>
    ''' Searches hop by hop from each source address filled in by functo_ret_srcipaddress. used_ip
    ''' gathers every address visited across all sources, path holds the current source's hops, and
    ''' i and j index their last elements. The search stops once calculate_path is reached;
    ''' otherwise condtocheckfor_l and condfor_l continue from the current hop.
    ''' </summary>
    Sub path_find_dynamic()

        Dim int_size As Integer
        Dim src_ip As String
        Dim srcprotocol As String


        Dim int_interface_used, bln_check As Boolean
        Dim j As Integer

        Dim next_ip_add As String = ""
        Dim bln_returnvalue As Boolean
        Dim i As Integer

        Dim bln_import_check, bln_export_check, bln_ospf_check As Boolean
        Dim x As Integer


        Dim strnexthopdevname As String = ""


        Dim inputvrfname As String = ""
        Dim intdestindex As Integer
        Dim same_ip_used As Boolean = False

        Dim interfacegroup As String = ""
        Dim interfacename As String = ""
        Dim ifl3interface As Boolean = True
        Dim ip_add_has_vlan As Boolean = False
        ReDim path(0)
        ReDim used_ip(0)
        Dim condtocheckfor_loop As Integer

        ' A count of 0 or less means there are no source addresses, and only the message at the
        ' end is set.
        condtocheckfor_loop = functo_ret_srcipaddress()
        If condtocheckfor_loop > 0 Then
            For x = 0 To UBound(src_ipaddress)
                src_ip = src_ipaddress(x)
                source_ip = src_ip
                ' Per-source state is reset here so a hop found for the previous source cannot
                ' leak into this one.
                srcprotocol = ""
                srcprotocol = functo_retsourceprotocol(src_ip)
                j = 0
                same_ip_used = False
                ifl3interface = True
                ip_add_has_vlan = False
                next_ip_add = ""
                strnexthopdevname = ""
                inputvrfname = ""
                ' used_ip keeps earlier entries across sources, while path is restarted with a
                ' single slot for each source.
                ReDim Preserve used_ip(i)
                ReDim path(j)





                For int_size = 0 To UBound(Me.used_ip) 'Traversing through the used_ip array
                    ' A source already visited is not looked up again; next_ip_add stays empty, so
                    ' the hop gate below fails for it.
                    If src_ip = used_ip(int_size) Then


                        same_ip_used = True
                        Exit For
                    End If

                Next
                If same_ip_used = False Then
                    used_ip(i) = src_ip 'Assiging Source_ip to the used_ip array
                    path(j) = src_ip


                    Dim cmd As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? and interface_details_pmt.int_status = true", con)
                    cmd.Parameters.AddWithValue("@interface_ip", If(src_ip, ""))
                    '' Fetch the details from the table with the vhen condition satisfied

                    Dim dr As OleDbDataReader 'Datareader object that reads the database

                    dr = cmd.ExecuteReader
                    interfacegroup = ""

                    If dr.HasRows Then
                        dr.Read()
                        ' Reads the next device, the next address, the group and the interface
                        ' name. The value at ordinal 7 is next_interface_name and is passed on as
                        ' inputvrfname.
                        strnexthopdevname = dr(3)


                        next_ip_add = dr(2)
                        intdestindex = fetchdeviceindex(strnexthopdevname)
                        interfacegroup = dr(6)
                        interfacename = dr(4)
                        inputvrfname = dr(7)
                        ' When the next device has index 2 and the link has no address ("NA"), the
                        ' address is taken from the VLAN table for that interface. Such an address
                        ' skips the interface and route checks below in favour of a subnet
                        ' comparison.
                        If intdestindex = 2 And next_ip_add = "NA" Then
                            next_ip_add = fetch_ipaddressfrom_vlantable(strnexthopdevname, inputvrfname)
                            ifl3interface = check_l3interface(strnexthopdevname, inputvrfname)
                            If next_ip_add <> "UA" And next_ip_add <> "" And next_ip_add <> "NA" Then
                                ip_add_has_vlan = True
                            End If
                        End If


                    End If


                    dr.Close()


                End If
                int_interface_used = False
                If next_ip_add <> "UA" And next_ip_add <> "" And next_ip_add <> "NA" And ip_add_has_vlan = False Then
                    int_interface_used = interfaceup_check(next_ip_add)



                    bln_check = route_subnetcal(next_ip_add)

                ElseIf ip_add_has_vlan = True Then
                    bln_check = check_source_destination_samesubnet(src_ip, next_ip_add) '' check for the same subnet

                    int_interface_used = True
                End If

                bln_returnvalue = False
                ' A next hop equal to any source address is rejected, which keeps the search from
                ' returning to its start.
                For intsrcindex As Integer = 0 To UBound(Me.src_ipaddress)

                    If next_ip_add = Me.src_ipaddress(intsrcindex) Then
                        bln_returnvalue = True
                        Exit For
                    End If
                Next


                bln_import_check = True
                ' For protocol "r", the import check runs only when the interface has a group;
                ' without one the hop is rejected.
                If srcprotocol = "r" Then
                    bln_import_check = False
                    If interfacegroup <> "" Then
                        bln_import_check = import_check(interfacename)

                    End If
                End If


                bln_export_check = True


                If srcprotocol = "r" Then
                    bln_export_check = False
                    If next_ip_add <> "UA" And next_ip_add <> "" And next_ip_add <> "NA" Then

                        bln_export_check = export_check(next_ip_add, strnexthopdevname)
                    End If
                End If


                bln_ospf_check = True


                ' For protocol "o", any non-empty next hop must also pass ospf_cond_check.
                If srcprotocol = "o" And next_ip_add <> "" Then

                    bln_ospf_check = False

                    bln_ospf_check = ospf_cond_check(src_ip, next_ip_add, interfacename, inputvrfname)

                End If


                in_check = True
                in_check = input_output_filtercheck(next_ip_add, "inbound_check")

                ' Every check must hold for the hop to be recorded; a failed check leaves this
                ' source with no further hops.
                If next_ip_add <> "UA" And next_ip_add <> "" And next_ip_add <> "NA" And bln_returnvalue = False And bln_check = True And int_interface_used = True And bln_import_check = True And bln_export_check = True And bln_ospf_check = True And in_check = True And ifl3interface = True Then
                    i = i + 1
                    j = j + 1
                    j = j

                    ReDim Preserve used_ip(i)
                    ReDim Preserve path(j)
                    used_ip(i) = next_ip_add 'Collecting all the ip addresses used in  one cycle
                    path(j) = next_ip_add 'Collecting all the ip addresses generated in one cycle

                    ' The path is complete when the hop is the destination itself, or when
                    ' fetch_otheripdet reports that the next device reaches it.
                    If next_ip_add = des_ip Then

                        calculate_path()
                        Exit Sub
                    ElseIf fetch_otheripdet(strnexthopdevname, next_ip_add, srcprotocol, inputvrfname) = True Then
                        calculate_path()
                        Exit Sub


                    Else

                        ' condtocheckfor_l computes a count for the next device, and condfor_l
                        ' continues the search from this hop with the current i and j.
                        condtocheckfor_loop = condtocheckfor_l(strnexthopdevname, next_ip_add, srcprotocol, inputvrfname)
                        condfor_l(strnexthopdevname, next_ip_add, srcprotocol, inputvrfname, condtocheckfor_loop, j, i)
                    End If

                End If
            Next
        Else
            Me.cmd_status = "Configuration is not committed to the database"
        End If
    End Sub
    ''' <summary>
    ''' Maps a device and interface to a VLAN name, then returns the value at column ordinal 10 of
    ''' that VLAN's row in vlan_details_pmt, or "UA" when there is no row or the value is empty.
    ''' </summary>
    Private Function fetch_ipaddressfrom_vlantable(ByVal strtmpdevname As String, ByVal strtmpintname As String) As String
        Dim dev_num As Integer
        Dim intvlannumnextip As String = ""
        Dim strvlanname As String
        Dim cmds As OleDbCommand
        Dim drs As OleDbDataReader
        Dim strreturnvalue As String
        dev_num = function_toretdevicenumber(strtmpdevname)
        strvlanname = fetch_vlannameofthe_interface(dev_num, strtmpintname)
        cmds = New OleDbCommand("select * from vlan_details_pmt where dev_ref=" & dev_num & " and vlan_name=?", con)
        cmds.Parameters.AddWithValue("@vlan_name", If(strvlanname, ""))
        drs = cmds.ExecuteReader
        If drs.HasRows Then
            drs.Read()
            intvlannumnextip = drs(10)
        End If
        If intvlannumnextip = "" Then
            intvlannumnextip = "UA"
        End If
        strreturnvalue = intvlannumnextip
        drs.Close()
        Return strreturnvalue
    End Function
    ''' <summary>
    ''' Returns the value at column ordinal 10 of the device's first VLAN row whose address differs
    ''' from the one given, or "UA" when there is no such row or the value is empty. It has no
    ''' declared return type, so the result is an Object.
    ''' </summary>
    Private Function fetch_ipaddressforswitch_fromvlantable(ByVal strtmpdevname As String, ByVal strtmpipadd As String)
        Dim dev_num As Integer
        Dim intvlannumnextip As String = ""
        Dim cmds As OleDbCommand
        Dim drs As OleDbDataReader
        Dim strreturnvalue
        dev_num = function_toretdevicenumber(strtmpdevname)
        cmds = New OleDbCommand("select * from vlan_details_pmt where dev_ref=" & dev_num & " and address<>?", con)
        cmds.Parameters.AddWithValue("@address", If(strtmpipadd, ""))
        drs = cmds.ExecuteReader
        If drs.HasRows Then
            drs.Read()
            intvlannumnextip = drs(10)
        End If
        If intvlannumnextip = "" Then
            intvlannumnextip = "UA"
        End If
        strreturnvalue = intvlannumnextip
        drs.Close()
        Return strreturnvalue
    End Function

    ''' <summary>
    ''' Looks up the interface's VLAN in vlan_details_temp and returns True only when a row exists
    ''' and its value at column ordinal 6 is neither empty nor "UA".
    ''' </summary>
    Private Function check_l3interface(ByVal strtmpdevname As String, ByVal strtmpintname As String) As Boolean
        Dim dev_num As Integer
        Dim intvlannumnextip As String = ""
        Dim strvlanname As String
        Dim cmds As OleDbCommand
        Dim drs As OleDbDataReader
        Dim straddress, strdevname As String
        straddress = ""
        strdevname = ""
        dev_num = function_toretdevicenumber(strtmpdevname)
        check_l3interface = True
        strvlanname = fetch_vlannameofthe_interface(dev_num, strtmpintname)
        cmds = New OleDbCommand("select * from vlan_details_temp where dev_ref=" & dev_num & " and vlan_name=?", con)
        cmds.Parameters.AddWithValue("@vlan_name", If(strvlanname, ""))
        drs = cmds.ExecuteReader
        If drs.HasRows Then
            drs.Read()
            intvlannumnextip = drs(6)
        End If
        drs.Close()
        If intvlannumnextip <> "" Then
            If intvlannumnextip = "UA" Then
                check_l3interface = False
            End If
        Else
            check_l3interface = False
        End If

    End Function

End Class
