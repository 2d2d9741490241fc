' Builds the text of a router configuration for the device named in system_device, reading its
' settings from database tables over the shared connection con. Each builder first turns the
' device name into a device number, then runs one query per section and joins indented,
' brace-delimited blocks with vbCrLf. functo_retroutingoptionsdet produces the routing-options
' block and takes static routes from fetch_staticroutedet. functo_dispbgpnegdet produces the
' protocols block from the RIP, OSPF and BGP helpers plus two check results, then appends the
' firewall and DHCP blocks. Each nesting level adds five spaces of indentation, and the string
' 'UA' marks an unset value in several tables.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form
#Region "functo retrevie Route option negative details"
    Private Function functo_retroutingoptionsdet() As String
        Dim int_system_dev_num As Integer
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim long_as_value As Long
        Dim int_auto_rou_id_value As String = ""
        Dim retstr As String = ""
        ' Finds the device number by matching system_device with LIKE and reads only the first
        ' row. The number is then concatenated into the later queries.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)

        rs = cmd.ExecuteReader()
        rs.Read()
        int_system_dev_num = rs("dev_num")
        rs.Close()
        ' Column 0 of BGP_details_pmt holds the AS number and column 1 the router id. Only the
        ' first row is read; with no row, both keep their defaults.
        cmd = New OleDbCommand("select * from BGP_details_pmt where dev_num=" & int_system_dev_num, con)
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            long_as_value = rs(0)
            int_auto_rou_id_value = rs(1)
        End If
        If int_auto_rou_id_value = "" Then 'condition added on November 09 2009 
            int_auto_rou_id_value = "UA"
        End If

        rs.Close()
        Dim static_results As String
        static_results = fetch_staticroutedet(int_system_dev_num)

        ' long_as_value is a Long, so comparing it with Nothing compares it with 0, and an AS of 0
        ' counts as absent. The four branches cover AS present or absent and router id set or
        ' 'UA'. For example, AS 65000 with router id 'UA' gives a block with only the
        ' autonomous-system line, plus the static block when there is one.
        If long_as_value <> Nothing And int_auto_rou_id_value = "UA" Then
            If static_results <> "" Then
                retstr = "     routing-options{" & vbCrLf & Space(10) & "autonomous-system " & long_as_value & vbCrLf & static_results & vbCrLf & Space(5) & "}"
            Else
                retstr = "     routing-options{" & vbCrLf & Space(10) & "autonomous-system " & long_as_value & vbCrLf & Space(5) & "}"

            End If
        ElseIf long_as_value <> Nothing And int_auto_rou_id_value <> "UA" Then 'condition added on November 09 2009 
            If static_results <> "" Then
                retstr = "     routing-options{" & vbCrLf & Space(10) & "autonomous-system " & long_as_value & vbCrLf & Space(10) & "router-id " & int_auto_rou_id_value & vbCrLf & static_results & vbCrLf & Space(5) & "}"
            Else
                retstr = "     routing-options{" & vbCrLf & Space(10) & "autonomous-system " & long_as_value & vbCrLf & Space(10) & "router-id " & int_auto_rou_id_value & vbCrLf & Space(5) & "}"
            End If

        ElseIf long_as_value = Nothing And int_auto_rou_id_value <> "UA" Then 'condition added on November 09 2009 
            If static_results <> "" Then
                retstr = "     routing-options{" & vbCrLf & Space(10) & "router-id " & int_auto_rou_id_value & vbCrLf & static_results & vbCrLf & Space(5) & "}"
            Else
                retstr = "     routing-options{" & vbCrLf & Space(10) & "router-id " & int_auto_rou_id_value & vbCrLf & Space(5) & "}"
            End If
        Else
            ' With no AS, no router id and no static routes, retstr stays empty, so the caller
            ' gets "".
            If static_results <> "" Then
                retstr = "     routing-options{" & vbCrLf & static_results & vbCrLf & Space(5) & "}"
            End If
        End If
        Return retstr
    End Function
    Private Function fetch_staticroutedet(ByVal intdevnum As Integer) As String
        Dim str_dest As String
        Dim str_op_mask As String
        Dim str_next_hop As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim retStr As String = ""
        cmd = New OleDbCommand("select * from static_routes_pmt where dev_num=" & intdevnum, con)
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            retStr = Space(10) & "static{"
            While rs.Read
                str_dest = rs(0)
                str_op_mask = rs(1)
                str_next_hop = rs(2)
                retStr = retStr & vbCrLf & Space(15) & "route " & str_dest & "/" & str_op_mask & " " & "next-hop " & str_next_hop
            End While
            retStr = retStr & vbCrLf & Space(10) & "}"
            ' The result is returned by assigning to the function name. Both branches set it
            ' before the reader is closed.
            fetch_staticroutedet = retStr
        Else
            retStr = ""
            fetch_staticroutedet = retStr
        End If
        rs.Close()

    End Function
#End Region

#Region "functo retrevie Route option positive details"
    ''' <summary>
    ''' Builds the protocols block in a fixed order: rip, ospf, bgp, then the MPLS and LDP check
    ''' strings, then the firewall and DHCP blocks after the closing brace. All helper results are
    ''' fetched before any text is assembled.
    ''' </summary>
    Private Function functo_dispbgpnegdet() As String
        Dim intdev_num As Integer
        Dim strbgpgroupname As String
        Dim strbgptypename As String
        Dim strbgppeeradd As String
        Dim lngbgppeeras As Long
        Dim rt_details1 As String = ""
        Dim rt_details2 As String = ""
        Dim rt_details3 As String = ""
        Dim rt_details4 As String = ""
        Dim cmd As OleDbCommand
        Dim rs1, rs2 As OleDbDataReader
        Dim group_type As String
        lngbgppeeras = 0
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)

        rs1 = cmd.ExecuteReader()
        rs1.Read()
        intdev_num = rs1("dev_num")
        rs1.Close()
        rt_details1 = fetchrip_det(intdev_num)
        rt_details2 = fetchospf_det(intdev_num)
        rt_details3 = check_mplsprotocolenabled()
        rt_details4 = check_ldpprotocolenabled()
        ' The rip and ospf wrappers are written even when their helpers return "", so empty "rip{"
        ' and "ospf{" blocks still appear.
        functo_dispbgpnegdet = Space(5) & "protocols{" & vbCrLf & Space(10) & "rip{" & vbCrLf & rt_details1 & vbCrLf & Space(10) & "}" & vbCrLf & Space(10) & "ospf{" & vbCrLf & rt_details2 & vbCrLf & Space(10) & "}" & vbCrLf & Space(10) & "bgp{"
        Dim str_fet_value As String
        ' Each distinct group and type pair becomes one group block, and pairs with 'UA' in either
        ' column are skipped. The inner query filters only by group name, so a name stored with
        ' two types gives two blocks that list the same peers.
        cmd = New OleDbCommand("select distinct group_name,type_name from BGP_negdetails_pmt where dev_num=" & intdev_num & " and group_name<>'UA' and type_name<>'UA'", con)
        rs1 = cmd.ExecuteReader()
        While rs1.Read
            functo_dispbgpnegdet = functo_dispbgpnegdet & vbCrLf & Space(15) & "group " & rs1(0) & "{" & vbCrLf & Space(20) & "type " & rs1(1)
            ' The group name from the outer reader is bound as the parameter, while the device
            ' number is concatenated into the text.
            cmd = New OleDbCommand("select peer_address,peer_as from BGP_negdetails_pmt where dev_num=" & intdev_num & " and group_name=?", con)
            cmd.Parameters.AddWithValue("?", rs1(0))
            lngbgppeeras = 0
            rs2 = cmd.ExecuteReader
            While rs2.Read
                ' The first peer read writes peer-as at group level. After that, each peer is
                ' compared with the group's AS. For example, peers with
                ' AS 100, 100 and 200 give "peer-as 100", two bare neighbor lines, and then
                ' "neighbor ... { peer-as 200 }".
                If lngbgppeeras = 0 Then
                    functo_dispbgpnegdet = functo_dispbgpnegdet & vbCrLf & Space(20) & "peer-as " & rs2(1) & vbCrLf & Space(20) & "neighbor " & rs2(0)
                ElseIf lngbgppeeras <> 0 Then
                    If rs2(1) = lngbgppeeras Then
                        functo_dispbgpnegdet = functo_dispbgpnegdet & vbCrLf & Space(20) & "neighbor " & rs2(0)
                    Else
                        functo_dispbgpnegdet = functo_dispbgpnegdet & vbCrLf & Space(20) & "neighbor " & rs2(0) & " {" & vbCrLf & Space(25) & "peer-as " & rs2(1) & vbCrLf & Space(20) & "}"

                    End If

                End If
                ' This keeps the group's AS, taken from its first peer, for the comparisons that
                ' follow. It is reset at the start of each group.
                If lngbgppeeras = 0 Then lngbgppeeras = rs2(1)

            End While
            rs2.Close()
            ' Closes the current group block after its last peer.
            functo_dispbgpnegdet = functo_dispbgpnegdet + vbCrLf & Space(15) & "}"
        End While
        rs1.Close()
        ' Closes bgp, then adds the MPLS and LDP strings inside protocols before closing it.
        functo_dispbgpnegdet = functo_dispbgpnegdet + vbCrLf & Space(10) & "}"
        functo_dispbgpnegdet = functo_dispbgpnegdet & vbCrLf & rt_details3 & vbCrLf & rt_details4 & vbCrLf & Space(5) & "}"
        Dim sresult As String
        ' The firewall and DHCP blocks are added below the protocols block, each only when its
        ' builder returned text.
        sresult = functoret_acldet()

        Dim dhcp_results As String
        dhcp_results = functoret_dhcpdet()
        '' firewall gets printed at this place
        If sresult <> "" Then
            functo_dispbgpnegdet = functo_dispbgpnegdet & vbCrLf & sresult
        End If
        If dhcp_results <> "" Then
            functo_dispbgpnegdet = functo_dispbgpnegdet & vbCrLf & dhcp_results
        End If

    End Function
    ''' <summary>
    ''' Builds a DHCP service block from the first DHCP_Details_temp row for this device whose
    ''' subnet is not 'UA'. With no such row it returns "".
    ''' </summary>
    Private Function functoret_dhcpdet() As String
        functoret_dhcpdet = ""
        Dim int_sysdevno As Integer
        Dim strdhcp As String = ""
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intDhcpFile As Integer = FreeFile()
        int_sysdevno = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from DHCP_Details_temp where ref=" & int_sysdevno & " and dhcp_subnet<>'UA'", con)
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            ' Columns are read out of order: 0 is the pool, 1 and 2 are the range, 8 and 6 are the
            ' maximum and default lease, 3 is the name server, 5 the domain, 4 the router and 9
            ' the server identifier.
            strdhcp = Space(5) & "System Services dhcp {" & vbCrLf & Space(10) & "pool " & rs(0) & " {" & vbCrLf & Space(15) & "address-range low " & rs(1) & ";" & vbCrLf & Space(15) & "address-range high " & rs(2) & ";" & vbCrLf & Space(15) & "maximum-lease-time " & rs(8) & ";" & vbCrLf & Space(15) & "default-lease-time " & rs(6) & ";" & vbCrLf & Space(15) & "name-server {" & vbCrLf & Space(20) & rs(3) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "domain-name {" & vbCrLf & Space(20) & rs(5) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "router {" & vbCrLf & Space(20) & rs(4) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "server-identifier " & rs(9) & ";" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        End If
        rs.Close()
        Return strdhcp
    End Function

    ''' <summary>
    ''' Builds a firewall block with one filter per run of rows sharing a filter name. Each row adds
    ''' one term from functoret_termdetails. With no rows it returns "".
    ''' </summary>
    Private Function functoret_acldet() As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim int_sysdevno As Integer
        Dim sstr_acl As String = ""
        Dim str_function As String
        Dim str_source As String
        Dim str_src_port As String
        Dim str_dst As String
        Dim str_dst_port As String
        Dim str_proto As String
        Dim str_action As String
        Dim str_state_tracking As String = ""
        Dim str_mixin As String = ""
        Dim str_prev_function As String = ""
        Dim var1, var2, var3, var4, var5, var6, var7 As String

        int_sysdevno = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from ACL_temp where ref=" & int_sysdevno, con)
        rs = cmd.ExecuteReader()
        While rs.Read
            ' A new filter block is opened whenever a row's filter name differs from the
            ' previous row's, and each row's term is added to the open filter.
            str_function = rs(0)

            ' DBNull fields become "", so the term builder always gets strings.
            var1 = IIf(IsDBNull(rs(1)), "", rs(1))
            var2 = IIf(IsDBNull(rs(2)), "", rs(2))
            var3 = IIf(IsDBNull(rs(3)), "", rs(3))
            var4 = IIf(IsDBNull(rs(4)), "", rs(4))
            var5 = IIf(IsDBNull(rs(5)), "", rs(5))
            var6 = IIf(IsDBNull(rs(6)), "", rs(6))
            var7 = IIf(IsDBNull(rs(7)), "", rs(7))
            str_state_tracking = IIf(IsDBNull(rs(8)), "", rs(8))
            ' '' firewall gets printed at this place
            If sstr_acl = "" Then
                sstr_acl = Space(5) & "firewall {" & vbCrLf & Space(10) & "family inet {" & vbCrLf & Space(15) & "filter " & str_function & " {"
            ElseIf str_function <> str_prev_function Then
                ' Rows are grouped by consecutive filter names in reader order, since the query
                ' has no ORDER BY. For example, names A, A, B give filter A with two terms and
                ' filter B with one. With names A, B, A, filter A is opened a second time.
                sstr_acl = sstr_acl & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "filter " & str_function & " {"
            End If
            str_prev_function = str_function
            str_mixin = vbCrLf & functoret_termdetails(var1, var2, var3, var4, var5, var6, var7, str_state_tracking)
            sstr_acl = sstr_acl + str_mixin
        End While
        If sstr_acl <> "" Then
            ' Closes the last filter, then family inet, then firewall. This runs only when at
            ' least one filter was opened.
            sstr_acl = sstr_acl & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        End If
        rs.Close()
        Return sstr_acl
    End Function
    ''' <summary>
    ''' Builds one area block per area_pmt row of the device. Column 0 is the area index used to
    ''' find interfaces, and column 1 is the area number written out. With no rows it returns "".
    ''' </summary>
    Private Function fetchospf_det(ByVal intdevnum As Integer) As String

        'code added on december 28 2007
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim int_area_index As Integer
        Dim intarea As String = ""
        Dim int_retarea As Integer
        Dim str_retosp_int As String
        cmd = New OleDbCommand("select * from area_pmt where dev_num=" & intdevnum, con)
        rs = cmd.ExecuteReader()
        While rs.Read
            int_area_index = rs(0)
            int_retarea = rs(1)
            str_retosp_int = fetchinterfacenamefor_area(int_area_index)
            ' For example, area number 0 with interfaces ge-0/0/0 and ge-0/0/1 gives "area 0{"
            ' followed by two indented interface lines and a closing brace.
            intarea = intarea & vbCrLf & Space(15) & "area " & int_retarea & "{" & vbCrLf & str_retosp_int & vbCrLf & Space(15) & "}"
        End While
        rs.Close()
        fetchospf_det = intarea
        'code added on december 28 2007
    End Function
    ''' <summary>
    ''' Lists the interface names, taken from column 1, of the ospf_interfaces_pmt rows whose ref
    ''' equals the area index. Each name sits on its own line, starting with a line break.
    ''' </summary>
    Private Function fetchinterfacenamefor_area(ByVal intareaind As Integer) As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim strintnam As String = ""
        cmd = New OleDbCommand("select * from ospf_interfaces_pmt where ref=" & intareaind, con)
        rs = cmd.ExecuteReader()
        While rs.Read
            strintnam = strintnam & vbCrLf & Space(20) & "interface " & rs(1)
        End While
        rs.Close()
        fetchinterfacenamefor_area = strintnam
    End Function
    ''' <summary>
    ''' Builds RIP group and neighbor text. Groups come from gropus_pmt, with column 1 as the name
    ''' and column 2 as export, and neighbors come from neighbors_pmt, with column 1 as the name and
    ''' column 2 as import.
    ''' </summary>
    Private Function fetchrip_det(ByVal intdev_num As Integer) As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim strGroup_name As String = ""
        Dim strexport As String = ""
        Dim strgroup As String = ""
        Dim strneigh As String = ""
        cmd = New OleDbCommand("select * from gropus_pmt where dev_num=" & intdev_num, con)
        rs = cmd.ExecuteReader()
        While rs.Read
            strGroup_name = rs(1)
            strexport = rs(2)
            If strgroup <> "" Then
                ' Closes the previous group before a new one opens. For example, groups G1 and G2
                ' leave G1 closed and G2 open when the loop ends.
                strgroup = strgroup & vbCrLf & Space(15) & "}" & vbCrLf
            End If
            strgroup = strgroup & Space(15) & "group " & strGroup_name & "{" & vbCrLf & Space(20) & "export " & strexport

        End While
        rs.Close()

        cmd = New OleDbCommand("select * from neighbors_pmt where dev_num=" & intdev_num, con)
        Dim strimport As String
        rs = cmd.ExecuteReader()
        While rs.Read
            strGroup_name = rs(1)
            strimport = rs(2)
            ' Each neighbor forms its own closed block with its import line, so neighbors can be
            ' added inside the open group or stand alone.
            strneigh = strneigh & vbCrLf & Space(20) & "neighbor " & strGroup_name & "{" & vbCrLf & Space(25) & "import " & strimport & vbCrLf & Space(20) & "}"
        End While
        rs.Close()

        ' Neighbors go after the groups, and one closing brace closes the last group opened in the
        ' loop above; earlier groups are closed in that loop. With no groups and no neighbors, the
        ' result is empty.
        If strgroup <> "" And strneigh <> "" Then
            strgroup = strgroup & vbCrLf & strneigh & vbCrLf & Space(15) & "}"
        ElseIf strgroup = "" And strneigh <> "" Then
            strgroup = strneigh
        ElseIf strgroup <> "" And strneigh = "" Then
            strgroup = strgroup & vbCrLf & Space(15) & "}"
        End If
        fetchrip_det = strgroup
    End Function
#End Region
End Class
