' Builds the text that the router simulator prints for DHCP bindings, pools and clients, MPLS
' interfaces, LDP neighbors and show configuration. It reads tables over the shared OleDb
' connection con and reads the jconfig_pmt.jcf file. Most builders first turn the form's current
' device name system_device into a dev_num, through function_toretdevicenumber or an equivalent
' dev_names lookup. They then query the per-device tables and pad each row into fixed-width
' columns with Space. The small helper lookups read at most the first matching row and close any
' reader they open before returning.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports AxAcroPDFLib
Imports System.Data.OleDb
Imports DllManualSettings.ManualSettings
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Builds the DHCP binding table for system_device. Only the first DHCP_Details_pmt row of the
    ''' device whose subnet is not UA decides the lease-expiry text. Each interface on another
    ''' device whose next_dev is this device and whose IP is assigned becomes one binding line with
    ''' its MAC address. Returns an empty string when the device has no such DHCP row.
    ''' </summary>
    Private Function functoret_dhcpbindingdet() As String
        Dim lftime As Integer
        Dim rttime As Integer
        Dim dhcpcomm As OleDbCommand
        Dim devnumcomm As OleDbCommand
        Dim dhcpread As OleDbDataReader
        Dim devnumread As OleDbDataReader
        Dim expirestr As String = ""
        Dim intdevnum As Integer
        Dim strbinding As String = ""
        Dim strmacaddr As String
        Dim strintname As String
        intdevnum = function_toretdevicenumber(system_device)
        dhcpcomm = New OleDbCommand("select * from DHCP_Details_pmt where ref=" & intdevnum & " and dhcp_subnet<>'UA'", con)
        dhcpread = dhcpcomm.ExecuteReader

        If dhcpread.HasRows Then

            dhcpread.Read()
            ' Columns 6 and 8 of the DHCP row are read as integers and only feed the expiry text
            ' chosen below.
            lftime = dhcpread(6)
            rttime = dhcpread(8)

            ' The four branches pick the expiry text: both zero gives never, a nonzero column 8
            ' wins otherwise, and column 6 is used only when column 8 is zero. Example: 6 = 3 and
            ' 8 = 0 gives 3, while 6 = 3 and 8 = 5 gives 5.
            If lftime = 0 And rttime = 0 Then
                expirestr = "never"
            End If
            If lftime <> 0 And rttime <> 0 Then
                expirestr = rttime
            End If
            If lftime <> 0 And rttime = 0 Then
                expirestr = lftime
            End If
            If lftime = 0 And rttime <> 0 Then
                expirestr = rttime
            End If
            strbinding = "Allocated Address   MAC Address     Binding Type   Lease expires at"
            ' Finds the interfaces that point at this device. Each row's own dev_num and interface
            ' name are then used to look up that interface's MAC address in Router_macaddr.
            devnumcomm = New OleDbCommand("select interface_ip,interface_name,dev_num from interface_details_pmt where next_dev=? and interface_ip<>'UA'", con)
            devnumcomm.Parameters.AddWithValue("?", system_device)
            devnumread = devnumcomm.ExecuteReader
            While devnumread.Read()

                intdevnum = devnumread(2)
                strintname = devnumread(1)
                strmacaddr = fetch_devmacaddr(strintname, intdevnum)
                strbinding = strbinding & vbCrLf & devnumread(0) & Space(20 - Len(devnumread(0))) & strmacaddr & Space(16 - Len(strmacaddr)) & "Dynamic" & Space(8) & expirestr
            End While
            devnumread.Close()
        End If
        dhcpread.Close()
        functoret_dhcpbindingdet = strbinding
    End Function
    ''' <summary>
    ''' Returns mac_addr from the first Router_macaddr row matching the device number and interface
    ''' name. When nothing matches, the function result is never assigned, so the caller receives
    ''' Nothing, which Len treats as length 0 in the padding above.
    ''' </summary>
    Private Function fetch_devmacaddr(ByVal strintname As String, ByVal intdevnum As Integer) As String
        Dim Cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Cmd = New OleDbCommand("select mac_addr from Router_macaddr where devnum=" & intdevnum & " and int_name=?", con)
        Cmd.Parameters.AddWithValue("?", strintname)
        reader = Cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            fetch_devmacaddr = reader(0)
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Lists every DHCP_Details_pmt row of the current device whose subnet is not UA as one pool
    ''' line with name, low and high address. The excluded-address column is always a dash. With no
    ''' rows, only the header is returned.
    ''' </summary>
    Private Function functoret_dhcppooldet() As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim intdevnum As Integer
        Dim strdhcppool As String = ""
        Dim strpool As String = ""
        Dim strpool1 As String = ""
        Dim strlow As String = ""
        Dim strhigh As String = ""

        intdevnum = function_toretdevicenumber(system_device)
        strpool = "Pool Name" & Space(13) & "Low Address" & Space(9) & "High Address" & Space(8) & "Excluded Address"
        comm = New OleDbCommand("select * from DHCP_Details_pmt where ref=" & intdevnum & " and dhcp_subnet<>'UA'", con)
        reader = comm.ExecuteReader
        While reader.Read()

            strpool1 = reader(0)
            strlow = reader(1)
            strhigh = reader(2)
            ' Each row starts with vbCrLf, so rows follow the header directly. The pool name is
            ' padded to 22 characters and both addresses to 20. Example: a pool named lan gets 19
            ' spaces.
            strdhcppool = strdhcppool & vbCrLf & strpool1 & Space(22 - Len(strpool1)) & strlow & Space(20 - Len(strlow)) & strhigh & Space(20 - Len(strhigh)) & "-"

        End While
        reader.Close()
        strpool = strpool & strdhcppool

        functoret_dhcppooldet = strpool
    End Function
    ''' <summary>
    ''' Builds the DHCP client view for system_device as a client of a neighbor that serves DHCP. It
    ''' scans interface_details_temp for the device's links and stops at the first neighbor for
    ''' which check_dhcp_enabled is True. It then picks that neighbor's pool row and formats a
    ''' client block from it. Returns an empty string when no neighbor has DHCP enabled or no pool
    ''' row is found.
    ''' </summary>
    Private Function functoret_dhcpclientdet() As String
        Dim strdhcpclientdet As String = ""
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim readerintfname As OleDbDataReader
        Dim intdevnum As Integer
        Dim strdevname As String = ""
        Dim straddressobtained As String
        Dim strserveradd As String
        Dim strlftime As String
        Dim lftime As Integer
        Dim rttime As Integer
        Dim strrttime As String
        Dim strnameserver As String
        Dim strmacaddr As String
        Dim straddrsubnt As String
        Dim dhcpenable As Boolean = False
        Dim strsubnet As String = ""
        Dim strintname As String = ""
        Dim strclientintname As String
        Dim strnxtintip As String = ""
        Dim stripadd As String
        Dim strqury As String
        ' Holds the neighbor's index from fetchdeviceindex. The later check against 2 decides
        ' whether the server address comes from the neighbor's VLAN table.
        Dim velvizadev As String = 0
        intdevnum = function_toretdevicenumber(system_device)
        comm = New OleDbCommand("select next_dev,next_interface_name,next_interface_ip,next_interface_mask from interface_details_temp where dev_num=" & intdevnum, con)
        reader = comm.ExecuteReader
        ' After the loop, strdevname, strnxtintip, strintname and strsubnet hold the row where
        ' DHCP was found, or the last row read if none was. dhcpenable tells which case occurred.
        While reader.Read()
            strdevname = reader(0)
            velvizadev = fetchdeviceindex(strdevname)
            strnxtintip = reader(2)
            strintname = reader(1)
            strsubnet = reader(3)
            dhcpenable = check_dhcp_enabled(strdevname)
            If dhcpenable = True Then
                Exit While
            End If
        End While
        reader.Close()
        If dhcpenable = True Then
            ' The mask column is turned into a dotted form by destntion_prefix_calculation. That
            ' form is combined with the neighbor's interface address by subnetanding, and the mask
            ' column is appended after a slash to form the subnet key.
            stripadd = destntion_prefix_calculation(strsubnet)

            If strnxtintip <> "" And strnxtintip <> "NA" And strnxtintip <> "UA" Then
                straddrsubnt = subnetanding(strnxtintip, stripadd)
                straddrsubnt = straddrsubnt & "/" & strsubnet
                ' When check_dhcppoolforthissubnet reports a pool for this exact subnet, the temp
                ' table is searched by subnet and device. Otherwise, and whenever the neighbor
                ' address is empty, NA or UA, the first permanent pool of the neighbor with an
                ' assigned subnet is used.
                If check_dhcppoolforthissubnet(straddrsubnt, strdevname) = False Then
                    strqury = "select * from DHCP_Details_pmt where devname=? and dhcp_subnet<>'UA'"
                Else
                    strqury = "select * from DHCP_Details_temp where dhcp_subnet=? and devname=?"
                End If
            Else
                strqury = "select * from DHCP_Details_pmt where devname=? and dhcp_subnet<>'UA'"
            End If
            comm = New OleDbCommand(strqury, con)
            ' OleDb binds ? placeholders by position, so for the temp query the subnet must be
            ' added before the device name, matching their order in the SQL.
            If InStr(strqury, "DHCP_Details_temp") > 0 Then
                comm.Parameters.AddWithValue("?", straddrsubnt)
            End If
            comm.Parameters.AddWithValue("?", strdevname)
            reader = comm.ExecuteReader
            If reader.HasRows Then

                reader.Read()
                straddressobtained = strnxtintip
                ' Column 9 is the server identifier, and UA falls back to the neighbor's interface
                ' address. Columns 3, 4 and 5 feed the name server, router and domain-name option
                ' lines. Columns 6 and 8 feed the two lease lines.
                strserveradd = reader(9)
                If strserveradd = "UA" Then
                    strserveradd = straddressobtained
                End If
                strrttime = reader(5)
                strlftime = reader(4)
                strnameserver = reader(3)
                lftime = reader(6)
                rttime = reader(8)

                ' strdhcpclientdet is assigned, not appended, on each pass. The returned text is
                ' therefore the block for the last assigned interface read.
                comm = New OleDbCommand("select interface_name,interface_ip from interface_details_pmt where interface_ip<>'UA' and dev_num=" & intdevnum, con)
                readerintfname = comm.ExecuteReader
                While readerintfname.Read()
                    strclientintname = readerintfname(0)
                    strmacaddr = fetch_devmacaddr(strclientintname, intdevnum)
                    ' For neighbor index 2, the server address shown is the neighbor's VLAN
                    ' interface address. That address also replaces a server identifier that is
                    ' still NA or UA.
                    If velvizadev = 2 Then
                        straddressobtained = fetch_ipaddressof_theswitchfromvlantble(strdevname, strintname)
                        If strserveradd = "NA" Or strserveradd = "UA" Then
                            strserveradd = straddressobtained
                        End If
                    End If

                    ' Address obtained shows this interface's own IP, while Server Address shows
                    ' the neighbor-side address chosen above. Status, vendor and update-server
                    ' values are fixed text.
                    strdhcpclientdet = "Logical Interface Name : " & readerintfname(0) & vbCrLf & _
                        "Hardware address      :  " & strmacaddr & vbCrLf & _
                        "Client Status         :  " & "bound" & vbCrLf & _
                        "Vendor Identifier     :  " & "ether" & vbCrLf & _
                        "Server Address        :  " & straddressobtained & vbCrLf & _
                        "Address obtained      :  " & readerintfname(1) & vbCrLf & _
                        "Update server         :  " & "enabled" & vbCrLf & _
                        "Lease Obtained at     :  " & lftime & vbCrLf & _
                        "Lease Expires at      :  " & rttime & vbCrLf & vbCrLf & _
                        "DHCP Options" & vbCrLf & _
                        Space(10) & "Name Server       : " & strnameserver & vbCrLf & _
                        Space(10) & "Server Identifier : " & strserveradd & vbCrLf & _
                        Space(10) & "Router            : " & strlftime & vbCrLf & _
                        Space(10) & "Domain-Name       : " & strrttime


                End While
                readerintfname.Close()
            End If
            reader.Close()
        End If
        functoret_dhcpclientdet = strdhcpclientdet
    End Function
    ''' <summary>
    ''' Resolves the neighbor's device number and finds the VLAN its interface belongs to with
    ''' fetch_vlannameofthe_interface. Returns column 10 of the first matching vlan_details_temp
    ''' row, or an empty string when none matches.
    ''' </summary>
    Private Function fetch_ipaddressof_theswitchfromvlantble(ByVal strnxtdev As String, ByVal strnxtintname As String) As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim devnum As Integer
        Dim vlanname As String
        Dim strretadd As String = ""
        devnum = function_toretdevicenumber(strnxtdev)
        vlanname = fetch_vlannameofthe_interface(devnum, strnxtintname)
        comm = New OleDbCommand("select * from vlan_details_temp where dev_ref=" & devnum & " and vlan_name=?", con)
        comm.Parameters.AddWithValue("?", vlanname)
        reader = comm.ExecuteReader

        If reader.HasRows Then
            reader.Read()
            strretadd = reader(10)
        End If
        reader.Close()
        fetch_ipaddressof_theswitchfromvlantble = strretadd
    End Function
    ''' <summary>
    ''' Lists the device's MPLS interfaces from MPLS_det_pmt; a row is shown only when both column 2
    ''' and column 3 are true. Returns MPLS not configured when the device has no MPLS rows. Returns
    ''' just the header when rows exist but none qualify.
    ''' </summary>
    Private Function functoret_mplsintdet() As String
        Dim devnum As Integer
        Dim straddmpls As String
        Dim devnumcomm As OleDbCommand
        Dim devnumread As OleDbDataReader
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim strintname As String
        Dim mplsflag As Boolean
        Dim mpls_family_enable As Boolean
        ' The device number is found with LIKE on system_device. With no wildcard characters in
        ' the name, this acts as an exact match. If no row is found, devnum stays 0.
        devnumcomm = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        devnumcomm.Parameters.AddWithValue("?", system_device)
        devnumread = devnumcomm.ExecuteReader
        If devnumread.HasRows Then
            devnumread.Read()
            devnum = devnumread(0)
        End If
        devnumread.Close()
        comm = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & devnum, con)
        reader = comm.ExecuteReader

        If reader.HasRows = True Then
            straddmpls = "Interface      State  Administrative groups"

            While reader.Read()
                strintname = reader(0)
                mplsflag = reader(2)
                mpls_family_enable = reader(3)

                If mplsflag = True And mpls_family_enable = True Then
                    straddmpls = straddmpls & vbCrLf & strintname & Space(15 - Len(strintname)) & "up     " & "<none>"
                End If
            End While
            reader.Close()
        Else
            straddmpls = "MPLS not configured"
            reader.Close()
        End If
        functoret_mplsintdet = straddmpls
    End Function
    ''' <summary>
    ''' Lists LDP neighbors. For each interface of the device with MPLS enabled, it reads the
    ''' neighbor device and remote interface from columns 4 and 5. It adds a line only when MPLS is
    ''' also enabled on that remote interface. Returns an empty string, header included, when no
    ''' neighbor qualifies.
    ''' </summary>
    Private Function functoret_ldpneighbordet() As String
        Dim devnum As Integer
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim strstatusop As String
        Dim intfacename As String
        Dim strdevname As String
        Dim strnebrname As String = ""
        Dim strLSrcid As String = ""
        Dim strremintname As String
        Dim strloopbkaddress As String
        Dim velvizadev As Integer
        devnum = function_toretdevicenumber(system_device)
        strstatusop = "Address           Interface   Label space ID    Hold time" & vbCrLf
        comm = New OleDbCommand("select * from interface_details_pmt where dev_num=" & devnum, con)
        reader = comm.ExecuteReader
        While reader.Read()
            intfacename = reader(0)
            ' Names containing lo0 pass checkmplsenabledonthedevice without a table lookup, so a
            ' loopback row depends only on its remote side.
            If checkmplsenabledonthedevice(devnum, intfacename) = True Then

                strdevname = reader(4)
                strloopbkaddress = fetch_loopbackaddressofthe_negdevice(strdevname)
                ' A neighbor without an lo0 address shows UA already padded with spaces, so the
                ' column below keeps its width.
                If strloopbkaddress = "" Then
                    strloopbkaddress = "UA                "
                End If
                strremintname = reader(5)
                strLSrcid = reader(6)
                velvizadev = function_toretdevicenumber(strdevname)
                If checkmplsenabledonthedevice(velvizadev, strremintname) = True Then

                    ' Column 6 is padded to 18 characters and the local interface to 12. The
                    ' neighbor's loopback goes in the label-space column, padded to 18, and a dash
                    ' stands for hold time. Example: ge-0/0/0 has 8 characters and gets 4 spaces.
                    strnebrname = strnebrname & strLSrcid & Space(18 - Len(strLSrcid)) & intfacename & _
                    Space(12 - Len(intfacename)) & strloopbkaddress & Space(18 - Len(strloopbkaddress)) & "-" & vbCrLf
                End If
            End If
        End While
        reader.Close()
        If strnebrname <> "" Then
            strstatusop = strstatusop & strnebrname
        Else
            strstatusop = ""
        End If
        functoret_ldpneighbordet = strstatusop
    End Function
    ''' <summary>
    ''' Returns the interface_ip of the named device's lo0 interface from interface_details_pmt, or
    ''' an empty string when the device has no lo0 row.
    ''' </summary>
    Private Function fetch_loopbackaddressofthe_negdevice(ByVal strnxtdev As String) As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim intdevnum As Integer
        intdevnum = function_toretdevicenumber(strnxtdev)
        comm = New OleDbCommand("select interface_ip from interface_details_pmt where dev_num=" & intdevnum & " and interface_name ='lo0'", con)
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            fetch_loopbackaddressofthe_negdevice = reader(0)
        Else
            fetch_loopbackaddressofthe_negdevice = ""
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Maps a device name to its dev_num by exact match on dev_names. When no row matches, the
    ''' result is never assigned, so this Integer function returns 0.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer

        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        comm = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", con)
        comm.Parameters.AddWithValue("?", strtmpdevname)
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            function_toretdevicenumber = reader(0)
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Reports whether MPLS is fully enabled on one interface. Any name containing LO0, in any
    ''' case, is accepted at once. Otherwise the first MPLS_det_pmt row for the device and interface
    ''' must have columns 2, 3 and 4 all true. A missing row leaves the flags False, so the answer
    ''' is False.
    ''' </summary>
    Private Function checkmplsenabledonthedevice(ByVal intdevnum As Integer, ByVal strtmpintname As String) As Boolean
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim mplsflg As Boolean
        Dim mpls_int_enflg As Boolean
        Dim mpls_fam_enbl_flg As Boolean
        If InStr(UCase(strtmpintname), "LO0") > 0 Then 'for loopback
            Return True
        End If
        comm = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & intdevnum & " and interface_name=?", con)
        comm.Parameters.AddWithValue("?", strtmpintname)
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            mplsflg = reader(2)
            mpls_fam_enbl_flg = reader(3)
            mpls_int_enflg = reader(4)
        End If
        reader.Close()
        If mplsflg = True And mpls_int_enflg = True And mpls_fam_enbl_flg = True Then
            checkmplsenabledonthedevice = True
        Else
            checkmplsenabledonthedevice = False
        End If
    End Function
    ''' <summary>
    ''' Produces the show-configuration text for system_device from jconfig_pmt.jcf in the
    ''' application folder. It skips lines until the exact line Begin followed by the device name.
    ''' It then copies that device's block into the form field cmd_status, turning Begin into an
    ''' opening brace and End into a closing brace, until a line that is exactly End. Along the way
    ''' it substitutes stored addresses, hold times, firewall filters, IPv6 text and MPLS family
    ''' lines. It also adds routing and BGP sections around policy-options. cmd_status is cleared
    ''' first and is also the return value.
    ''' </summary>
    Private Function functoret_routershowconfdet() As String
        Dim currentline As String
        Dim newline As String
        Dim strthroute As String
        Dim strthrouteflg As String = ""
        Dim strbgpnegdet As String = ""
        Dim strpr As String = ""
        Dim strscd As String
        Dim ipv6add_string As String
        ' FreeFile supplies an unused file number for the VB file functions, and FileClose at the
        ' end releases it.
        Dim fl_day As Integer = FreeFile()
        Dim path As String
        Dim firewall_int_finder As String
        Dim policy_finder As String = ""
        cmd_status = ""
        path = App_path() & "\jconfig_pmt.jcf"
        FileOpen(fl_day, path, OpenMode.Input)
        While Not EOF(fl_day)
            currentline = LineInput(fl_day)
            If currentline = "Begin " & system_device Then
                cmd_status = "version " & Chr(34) & "9.6I0" & Chr(34) & ";" & vbCrLf & "global {"
                While (True)
                    If EOF(fl_day) Then
                        Exit While
                    End If
                    currentline = LineInput(fl_day)
                    ' strpr keeps the last interface name found on a Begin line. Later address,
                    ' hold-time and End lines are tied to that interface.
                    strscd = checkfor_interfacenameinfile(currentline)


                    If strscd <> "" Then
                        strpr = strscd
                    End If

                    ' A line that is exactly End closes the device block. The outer loop then
                    ' keeps reading the rest of the file.
                    If currentline = "End" Then
                        currentline = Replace(currentline, "End", "}", 1, -1, CompareMethod.Text)
                        cmd_status = cmd_status & vbCrLf & currentline
                        Exit While
                    End If
                    ' Any other line containing Begin opens a section: the word is removed and a
                    ' brace appended. Example: Begin interfaces becomes " interfaces{" with its
                    ' leading space kept.
                    If InStr(currentline, "Begin") <> 0 Then
                        strthroute = ""
                        currentline = Replace(currentline, "Begin", "", 1, -1, CompareMethod.Text)
                        currentline = currentline & "{"
                        ' When both routing options and BGP details exist, they are placed before
                        ' policy-options. When routing options are empty, BGP details go before
                        ' the section and the policy options after it. When only BGP details are
                        ' empty, the line is left unchanged.
                        If Trim(currentline) = "policy-options{" Then
                            strthroute = functo_retroutingoptionsdet()
                            strbgpnegdet = functo_dispbgpnegdet()
                            policy_finder = fetch_policyoptionsdet()

                            If strthroute <> "" Then
                                If strbgpnegdet <> "" Then
                                    currentline = strthroute & vbCrLf & strbgpnegdet & vbCrLf & currentline
                                End If
                            Else
                                If strthroute = "" Then
                                    currentline = strbgpnegdet & vbCrLf & currentline & vbCrLf & policy_finder
                                End If
                            End If

                        End If
                        cmd_status = cmd_status & vbCrLf & currentline
                    ElseIf InStr(currentline, "End") <> 0 Then
                        If strthrouteflg <> "" Then
                            ipv6add_string = fetchipv6add(strpr)
                            If ipv6add_string <> "" Then
                                currentline = currentline & vbCrLf & ipv6add_string
                            Else
                                currentline = Replace(currentline, "End", "}", 1, -1, CompareMethod.Text)
                            End If
                            If mpls_familyenabledoninterface(strpr) = True Then
                                firewall_int_finder = Space(20) & "family mpls;"
                                currentline = Replace(currentline, "End", "}", 1, -1, CompareMethod.Text)
                                currentline = currentline & vbCrLf & firewall_int_finder
                            Else
                                currentline = Replace(currentline, "End", "}", 1, -1, CompareMethod.Text)
                            End If
                        Else
                            currentline = Replace(currentline, "End", "}", 1, -1, CompareMethod.Text)
                        End If

                        cmd_status = cmd_status & vbCrLf & currentline
                        ' Clearing the flag after every End means it applies only to the section
                        ' that ends immediately after an address line.
                        strthrouteflg = ""
                    Else
                        ' A hold-time line is replaced by the stored up and down times for the
                        ' current interface whenever a nonzero up time is stored.
                        If InStr(currentline, "hold-time") > 0 Then

                            currentline = fetch_holdtime(currentline, strpr)
                        End If

                        ' Inside an interface, address lines marked unassigned are filled from the
                        ' database. Any firewall filter text for that interface is placed above
                        ' the address line.
                        If InStr(currentline, "address") > 0 And strpr <> "" Then

                            currentline = checkaddress_unassigned(currentline, strpr)
                            newline = fetch_firewalllfilter_interfacedet(strpr) 'Firewall filter checking
                            If newline <> "" Then
                                currentline = newline & vbCrLf & currentline
                            End If
                            ' Marks that the last line was an address, which the next End line
                            ' checks. Any other plain line clears the mark.
                            strthrouteflg = "address"
                        Else
                            strthrouteflg = ""
                        End If

                        cmd_status = cmd_status & vbCrLf & currentline

                    End If
                End While

            End If
        End While
        FileClose(fl_day)
        functoret_routershowconfdet = cmd_status
    End Function

    Private Function checkaddress_unassigned(ByVal strnewline As String, ByVal strinttype As String) As String
        Dim spltarr() As String
        Dim straddraaignd As String
        Dim strmask As String = ""
        Dim com As OleDbCommand
        Dim rden As OleDbDataReader
        Dim strint_addrn As String
        Dim strint_nam As String
        Dim devnum As Integer
        devnum = function_toretdevicenumber(system_device)
        spltarr = Split(strnewline, "=")

        ' Index 1 is read without a check, so the line must contain an = sign.
        straddraaignd = Trim(spltarr(1))

        If straddraaignd = "unassigned" Then
            com = New OleDbCommand("select * from interface_details_pmt where dev_num=" & devnum & " and interface_name=?", con)
            com.Parameters.AddWithValue("?", strinttype)
            rden = com.ExecuteReader
            If rden.HasRows Then
                rden.Read()
                straddraaignd = rden(1)
                strmask = rden(3)
            End If
            rden.Close()
            If straddraaignd <> "UA" Then
                strint_addrn = spltarr(0)
                strint_nam = strint_addrn & straddraaignd & "/" & strmask
                strnewline = strint_nam
            Else
                strnewline = strnewline
            End If
        End If

        checkaddress_unassigned = strnewline
    End Function
    ''' <summary>
    ''' Rebuilds a hold-time line from interface_holdtime_pmt for the current device and interface,
    ''' counting null columns as 0. When the up time is 0 or no row exists, the original line is
    ''' returned. Example: up 2000 and down 1000 give "hold-time = up 2000, down 1000" indented by
    ''' 15 spaces.
    ''' </summary>
    Private Function fetch_holdtime(ByVal newline As String, ByVal strintname1 As String) As String
        Dim comm As OleDbCommand
        Dim rder As OleDbDataReader
        Dim devnum As Integer
        Dim upholdtime As Integer
        Dim dwnholdtime As Integer
        Dim strretholdtime As String

        comm = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        comm.Parameters.AddWithValue("?", system_device)
        rder = comm.ExecuteReader
        ' Read is called without checking HasRows, so system_device must exist in dev_names.
        rder.Read()
        devnum = rder("dev_num")
        rder.Close()
        comm = New OleDbCommand("select up_holdtime,down_holdtime from interface_holdtime_pmt where int_name=? and dev_num=" & devnum, con)
        comm.Parameters.AddWithValue("?", strintname1)
        rder = comm.ExecuteReader
        If rder.HasRows Then
            rder.Read()
            upholdtime = IIf(IsDBNull(rder(0)), 0, rder(0))
            dwnholdtime = IIf(IsDBNull(rder(1)), 0, rder(1))
        End If
        rder.Close()
        If upholdtime = 0 Then
            Return newline
        Else

            strretholdtime = Space(15) & "hold-time = up " & upholdtime & ", down " & dwnholdtime
            Return strretholdtime
        End If

    End Function
    ''' <summary>
    ''' Returns the interface name when the trimmed line is Begin followed by the name of one of the
    ''' device's interfaces in interface_details_pmt. Returns an empty string for any other line. It
    ''' runs two queries per call and is called for every line of the device block.
    ''' </summary>
    Private Function checkfor_interfacenameinfile(ByVal newline As String) As String
        Dim comm As OleDbCommand
        Dim rden As OleDbDataReader
        Dim devnum As Integer
        Dim splrray() As String
        Dim interface_name As String = ""
        Dim strretintname As String = ""
        comm = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        comm.Parameters.AddWithValue("?", system_device)
        rden = comm.ExecuteReader
        rden.Read()
        devnum = rden("dev_num")

        rden.Close()
        newline = Trim(newline)
        ' Splitting on single spaces means the name must follow Begin after exactly one space, and
        ' only the second word is compared.
        splrray = Split(newline, " ") 'for identifying the interface name which is ready to be priunted


        comm = New OleDbCommand("select *  from interface_details_pmt where dev_num=" & devnum, con)

        rden = comm.ExecuteReader

        While rden.Read()
            interface_name = rden(0)
            ' UBound above 0 guarantees that a second word exists before splrray(1) is read.
            If UBound(splrray) > 0 Then
                If splrray(0) = "Begin" And splrray(1) = interface_name Then

                    strretintname = rden(0)

                    Exit While
                End If

            End If

        End While

        rden.Close()
        Return strretintname
    End Function
End Class
