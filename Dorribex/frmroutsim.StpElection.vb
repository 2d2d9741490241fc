' Works out spanning-tree port roles for the simulated switches and builds the text that switch
' show commands print. proctosel_desport clears tempstp, gets the root from functofind_rootswitch,
' walks the root's neighbours and their neighbours, and writes root-port and designated-port rows.
' It uses findswitchpriority, insertupdatestptbl and the device-number and MAC lookup helpers to
' decide each contested link. Every query goes through the shared connection con. The display
' functions read the form-level system_device, commands and device_cat and return formatted
' strings without writing to the database.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds tempstp from interface_details_pmt. Each root-switch port becomes designated, and
    ''' each root neighbour's port toward the root becomes its root port. Links between two root
    ''' neighbours go to insertupdatestptbl. For a device two hops out, the root neighbour with the
    ''' lowest priority, and then the lowest MAC, gets the designated port toward it, and that
    ''' device gets its root port.
    ''' </summary>
    Private Sub proctosel_desport()

        Dim rootswitch As String = ""
        Dim i, j, addresscnt, tmpdevcnt As Integer
        Dim tmpdevname() As String, tmpdevnum As Integer, tmpname As String
        ' bp_priority and tmpstr are parallel arrays, so index i holds one candidate's priority
        ' and MAC; each is grown one slot past its last entry.
        Dim bp_priority() As Long = New Long(0) {}, tmpint As Boolean
        Dim tmpstr() As String = New String(0) {}, prinmacadd As Long

        Dim smacaddr As String
        Dim cmd As OleDbCommand
        Dim dr, dr1, dr2 As OleDbDataReader

        'deleting tempstp table on every add,update,delete in stp_details_pmt
        cmd = New OleDbCommand("delete * from tempstp", con)
        ' Later steps only insert rows or replace single rows, so the table must start empty or
        ' roles from an earlier topology would stay.
        cmd.ExecuteNonQuery()
        Dim rs_macadd As String
        rs_macadd = functofind_rootswitch()
        'using rootswitch name get the devnum
        Dim tmparr() As String = Split(rs_macadd, "#")

        ' functofind_rootswitch always returns text of the form "dev#mac", so UBound is 1. When no
        ' root is found it returns "#", rootswitch stays "" and the election below is skipped.
        If UBound(tmparr) > 0 Then
            rootswitch = tmparr(0)
        End If

        tmpdevnum = functofnddevid(rootswitch)
        'adding root port and root switch in to the temp table which will be used for reference
        If rootswitch <> "" Then
            ' tmpdevname collects the root's neighbours and always keeps one empty slot at the
            ' end, so every loop over it stops at UBound - 1.
            ReDim tmpdevname(0)
            'get all the devices and corresponding root switch interfaces connected to the root switch 
            cmd = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & tmpdevnum & " and next_dev<>'UA'", con)

            dr = cmd.ExecuteReader
            'finding the root port and root switch devicename
            While dr.Read()
                ' A neighbour linked to the root by two cables is stored twice and is processed
                ' twice below.
                tmpdevname(UBound(tmpdevname)) = dr(1)
                ' The boolean flags are written into the SQL text, while names and ports go in as
                ' positional parameters in the order the ? marks appear.
                cmd = New OleDbCommand("insert into tempstp(rootswitch,devname,ports,desport) values(" & True & ",?,?," & True & ")", con)
                cmd.Parameters.AddWithValue("?", rootswitch)
                cmd.Parameters.AddWithValue("?", dr(0))
                cmd.ExecuteNonQuery()
                ReDim Preserve tmpdevname(UBound(tmpdevname) + 1)
            End While

            dr.Close()
            'comparing and finding the root port and designated ports
            For j = 0 To UBound(tmpdevname) - 1
                tmpdevnum = functofnddevid(tmpdevname(j))
                'selecting the connected root switchinterfaces details to the given device
                cmd = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & tmpdevnum & " and next_dev<>'UA' order by next_dev", con)
                dr = cmd.ExecuteReader()


                While dr.Read() 'Read All the interfaces fo the given device
                    ' Reset for each interface; it records whether the link on this interface was
                    ' handled as a neighbour-to-neighbour link.
                    tmpint = False
                    tmpname = dr(1)
                    'if root switch interface matches write it down directly
                    If tmpname = rootswitch Then
                        ' A direct link back to the root makes this interface of device j its root
                        ' port.
                        cmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                        cmd.Parameters.AddWithValue("?", tmpdevname(j))
                        cmd.Parameters.AddWithValue("?", dr(0))
                        cmd.ExecuteNonQuery()
                    Else
                        ' Checks whether the far end is another device attached to the root, i.e.
                        ' a link between two equal-distance neighbours.
                        For i = 0 To UBound(tmpdevname) - 1
                            'if the nextdevice is an ignore it
                            If tmpname = tmpdevname(i) Then
                                Dim sdev As String = (tmpdevname(j) & "#") & dr(0)
                                Dim dev As String = (tmpname & "#") & dr(2)
                                ' Passed as "device#port" pairs. insertupdatestptbl deletes before
                                ' inserting, so when the same link is met again from the other
                                ' device, the winner's row is replaced rather than duplicated.
                                insertupdatestptbl(sdev, dev)
                                tmpint = True
                                Exit For
                            End If
                        Next i


                        ' The far end is not attached to the root, so it sits two hops out and
                        ' must pick one root neighbour to reach the root through.
                        If tmpint = False Then
                            'select the details of the next device first find the root port
                            tmpdevnum = functofnddevid(dr(1))
                            'get the details of the next device through which the current device is connected 
                            cmd = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & tmpdevnum & " and next_dev<>'UA' order by next_dev", con)
                            dr1 = cmd.ExecuteReader()
                            ' Both arrays start with one zero or empty slot for each far device,
                            ' so candidates from an earlier device do not carry over.
                            ReDim bp_priority(0)
                            ReDim tmpstr(0)
                            'if next device is rootswitch get its priority and mac-address
                            While dr1.Read()
                                ' Only neighbours that also link straight to the root switch are
                                ' candidates. The current device j is one of them whenever the
                                ' next device links back to it. Both bp_priority and tmpstr start
                                ' empty for each next device.
                                For i = 0 To UBound(tmpdevname) - 1
                                    If dr1(1) = tmpdevname(i) Then

                                        bp_priority(UBound(bp_priority)) = findswitchpriority(dr1(1))
                                        ReDim Preserve bp_priority(UBound(bp_priority) + 1)
                                        tmpstr(UBound(tmpstr)) = functofndmacadd(dr1(1))
                                        ReDim Preserve tmpstr(UBound(tmpstr) + 1)

                                        Exit For
                                    End If

                                Next i

                                ' dr1(2) is the interface at this end of the far device's link to
                                ' j, so j's port toward the far device is marked designated before
                                ' the election result is known.
                                If dr1(1) = tmpdevname(j) Then
                                    cmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                                    cmd.Parameters.AddWithValue("?", dr1(1))
                                    cmd.Parameters.AddWithValue("?", dr1(2))
                                    cmd.ExecuteNonQuery()
                                End If
                            End While

                            dr1.Close()
                            'finding minimum priority
                            prinmacadd = bp_priority(0)
                            For i = 0 To UBound(bp_priority) - 1
                                If bp_priority(i) < prinmacadd Then
                                    prinmacadd = bp_priority(i)
                                End If
                            Next i

                            ' Priorities 0 and 32768 are treated the same here and both fall back
                            ' to a MAC comparison. Example: two candidates both at 32768 are
                            ' decided by MAC alone.
                            If prinmacadd = 0 Or prinmacadd = 32768 Then
                                'when priority is same finding the lower mac address
                                prinmacadd = 32768
                                smacaddr = Nothing
                                For i = 0 To UBound(tmpstr) - 1
                                    ' MACs are compared as strings. The first qualifying candidate
                                    ' seeds smacaddr, and each later one replaces it only if it
                                    ' sorts lower.
                                    If (bp_priority(i) = 0 Or bp_priority(i) = 32768) AndAlso (smacaddr Is Nothing OrElse tmpstr(i) < smacaddr) Then
                                        smacaddr = tmpstr(i)
                                    End If
                                Next i

                                ' Maps the winning MAC back to its device name, so the result can
                                ' be checked against device j.
                                cmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                                cmd.Parameters.AddWithValue("?", smacaddr)
                                dr1 = cmd.ExecuteReader()
                                If dr1.HasRows = True Then
                                    dr1.Read()
                                    ' Only the winning neighbour writes the far device's root
                                    ' port. When the loop reaches each other candidate as j, the
                                    ' same test fails for it, so the root port is written once.
                                    If dr1(0) = tmpdevname(j) Then
                                        ' Looks on the far device for the interface whose peer is
                                        ' device j; that interface becomes the far device's root
                                        ' port.
                                        cmd = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & tmpdevnum, con)
                                        cmd.Parameters.AddWithValue("?", tmpdevname(j))
                                        dr2 = cmd.ExecuteReader
                                        If dr2.HasRows = True Then
                                            dr2.Read()
                                            cmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                                            ' dr(1) is the far device's name, taken from the outer
                                            ' reader over device j's interfaces.
                                            cmd.Parameters.AddWithValue("?", dr(1))
                                            cmd.Parameters.AddWithValue("?", dr2(0))
                                            cmd.ExecuteNonQuery()
                                        End If
                                        dr2.Close()
                                    End If
                                End If
                                dr1.Close()
                            Else
                                Dim tmpdevname1 As String

                                ' Device j is taken only when it has this priority and the lowest
                                ' MAC among the candidates sharing that priority.
                                tmpdevname1 = ""
                                If findswitchpriority(tmpdevname(j)) = prinmacadd Then
                                    tmpdevname1 = tmpdevname(j)
                                    smacaddr = functofndmacadd(tmpdevname(j))
                                    ' Example: j has priority 4096 and MAC "0b", and another
                                    ' candidate at 4096 has MAC "0a". The other candidate sorts
                                    ' lower, so tmpdevname1 is cleared and j writes no root port.
                                    For i = 0 To UBound(tmpstr) - 1
                                        If bp_priority(i) = prinmacadd And tmpstr(i) < smacaddr Then tmpdevname1 = ""
                                    Next i
                                End If
                                If tmpdevname1 = tmpdevname(j) Then
                                    ' Same root-port lookup as in the MAC branch, run when j wins
                                    ' on priority.
                                    cmd = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & tmpdevnum, con)
                                    cmd.Parameters.AddWithValue("?", tmpdevname(j))
                                    dr1 = cmd.ExecuteReader
                                    If dr1.HasRows = True Then
                                        dr1.Read()
                                        cmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                                        cmd.Parameters.AddWithValue("?", dr(1))
                                        cmd.Parameters.AddWithValue("?", dr1(0))
                                        cmd.ExecuteNonQuery()
                                    End If
                                    dr1.Close()
                                End If
                            End If
                        End If
                    End If

                End While
            Next j
        End If

    End Sub
    ''' <summary>
    ''' Returns the device's bridge_priority from stp_details_pmt, or 32768 when the device has no
    ''' row, so devices without STP settings rank at the default.
    ''' </summary>
    Private Function findswitchpriority(ByVal tmpdevname As String) As Long
        Dim mac_address As Long
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim tmpinteger As Long
        cmd = New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", tmpdevname)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            tmpinteger = dr(0)
            mac_address = tmpinteger
        Else
            tmpinteger = 32768
            mac_address = tmpinteger
        End If
        dr.Close()
        Return mac_address
    End Function
    ''' <summary>
    ''' Decides one link between two root neighbours. The side with the lower bridge priority, or on
    ''' a tie the lower MAC string, has its port row replaced by a designated-port row. The losing
    ''' side's port is left untouched.
    ''' </summary>
    Private Sub insertupdatestptbl(ByVal s1 As String, ByVal s2 As String)
        Dim s1_arr() As String = Split(s1, "#")
        Dim s2_arr() As String = Split(s2, "#")
        Dim sdev, srcdev, ddev, desdev As String
        Dim sdev_prt, srcdev_prt, ddev_prt, desdev_prt As String
        Dim s_pri As Long = 32768
        Dim d_pri As Long = 32768

        ' Each argument must contain a "#" separator. Only the first two pieces are used, so
        ' anything after a second "#" is dropped.
        sdev = s1_arr(0)
        sdev_prt = s1_arr(1)
        ddev = s2_arr(0)
        ddev_prt = s2_arr(1)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        'get the source bridge priority
        cmd = New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", sdev)
        dr = cmd.ExecuteReader
        ' A device with no stp_details_pmt row keeps the default priority 32768.
        If dr.HasRows Then
            dr.Read()
            s_pri = dr(0)
        End If
        dr.Close()
        'get the destination bridge priority
        cmd = New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", ddev)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            d_pri = dr(0)
        End If
        dr.Close()
        'comare bridge priority
        If s_pri < d_pri Then
            'assign source interface as the root port and source device as root switch
            cmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
            cmd.Parameters.AddWithValue("?", sdev)
            cmd.Parameters.AddWithValue("?", sdev_prt)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
            cmd.Parameters.AddWithValue("?", sdev)
            cmd.Parameters.AddWithValue("?", sdev_prt)
            cmd.ExecuteNonQuery()

        ElseIf d_pri < s_pri Then
            'assign destination interface as the root port and the destination as root switch
            cmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
            cmd.Parameters.AddWithValue("?", ddev)
            cmd.Parameters.AddWithValue("?", ddev_prt)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
            cmd.Parameters.AddWithValue("?", ddev)
            cmd.Parameters.AddWithValue("?", ddev_prt)
            cmd.ExecuteNonQuery()
        ElseIf s_pri = d_pri Then
            ' Same priority, so the MAC strings decide. If the MACs are equal too, the Else branch
            ' below gives the port to the destination.
            srcdev = functofndmacadd(sdev)
            desdev = functofndmacadd(ddev)
            'compare mac address 
            If srcdev < desdev Then
                'assign source interface as the root port and source as root switch
                cmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
                cmd.Parameters.AddWithValue("?", sdev)
                cmd.Parameters.AddWithValue("?", sdev_prt)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                cmd.Parameters.AddWithValue("?", sdev)
                cmd.Parameters.AddWithValue("?", sdev_prt)
                cmd.ExecuteNonQuery()
            Else
                'assign destination interface as the root port and destination as root switch
                cmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
                cmd.Parameters.AddWithValue("?", ddev)
                cmd.Parameters.AddWithValue("?", ddev_prt)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                cmd.Parameters.AddWithValue("?", ddev)
                cmd.Parameters.AddWithValue("?", ddev_prt)
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns "device#mac". A switch flagged root_switch takes precedence, and only the first
    ''' flagged row is used. Otherwise the lowest bridge priority wins. A tie on that priority is
    ''' broken by the lowest mac_addr among the switches sharing that priority.
    ''' </summary>
    Private Function functofind_rootswitch() As String
        ' The doc comment gives the selection order; the steps below also fill in the MAC half of
        ' the result.
        Dim smacaddr, tmpdvname As String
        Dim priority As Int64
        Dim devnum As Integer
        Dim cntval As Integer = 0
        Dim rstr_dev As String = ""
        Dim rstr_mac As String = ""

        Dim tsql As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        'finding whether any switches are configured to root switch
        cmd = New OleDbCommand("select dev_num,dev_name from stp_details_pmt where root_switch=yes", con)
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            ' Only the first flagged row is read; any further root_switch rows are ignored.
            rstr_dev = dr(1)
            dr.Close()
            'when the rootswitch is given get the mac-add for that device
            cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
            cmd.Parameters.AddWithValue("?", rstr_dev)
            dr = cmd.ExecuteReader
            ' If the chosen switch has no MAC row, rstr_mac stays "" and the result is "dev#".
            If dr.HasRows Then
                dr.Read()
                rstr_mac = dr(0)
            End If
            dr.Close()
            'returning both devicename and mac-address
            rstr_mac = rstr_dev & "#" & rstr_mac
            Return rstr_mac
        Else
            dr.Close()
            'when the root switch is not given write a query to find a root switch automatically with higher priority
            tsql = "select dev_num,dev_name,bridge_priority from stp_details_pmt where bridge_priority=(select min(bridge_priority) from stp_details_pmt)"
            cmd = New OleDbCommand(tsql, con)
            dr = cmd.ExecuteReader
            ' If stp_details_pmt is empty, nothing is read and priority stays 0. The count query
            ' then returns 0, nothing else runs, and the function returns "#".
            If dr.HasRows Then
                dr.Read()
                devnum = dr(0)
                rstr_dev = dr(1)
                priority = dr(2)
            End If
            dr.Close()
            'finding count of minimum priority
            tsql = "select count(bridge_priority) from stp_details_pmt where bridge_priority=" & priority
            cmd = New OleDbCommand(tsql, con)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                cntval = dr(0)
            End If
            dr.Close()
            'when the count is more than one hence finding the root switch automatically with the lowest mac-address
            If cntval <> 0 Then
                If cntval > 1 Then
                    ' Both ? marks take the same priority. The inner min picks the lowest mac_addr
                    ' among the tied switches, and the first row with that MAC supplies the
                    ' device.
                    tsql = "select dev_name,mac_addr from switch_macaddr where dev_name in (select dev_name from stp_details_pmt where bridge_priority=?) and mac_addr=(select min(mac_addr) from switch_macaddr where dev_name in (select dev_name from stp_details_pmt where bridge_priority=?))"
                    cmd = New OleDbCommand(tsql, con)
                    cmd.Parameters.AddWithValue("?", priority)
                    cmd.Parameters.AddWithValue("?", priority)
                    dr = cmd.ExecuteReader
                    If dr.HasRows Then
                        dr.Read()
                        rstr_dev = dr(0)
                        rstr_mac = dr(1)
                    End If
                ElseIf cntval = 1 Then
                    'when the minimum priority is one and switch found then get the mac_add of that switch
                    cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", rstr_dev)
                    dr = cmd.ExecuteReader
                    ' For a single switch at the minimum, the device found by the first query is
                    ' kept and only its MAC is fetched.
                    If dr.Read() Then rstr_mac = dr(0)
                End If
                dr.Close()
            End If
            rstr_mac = rstr_dev & "#" & rstr_mac
            Return rstr_mac
        End If
    End Function
    ''' <summary>
    ''' Builds the PoE status table for system_device. The listed device categories get a fixed
    ''' unsupported message. All others get one fixed-width line per row of poe_intdetails_pmt.
    ''' </summary>
    Private Function functoret_poeinterfacedet() As String
        Dim pql_string As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim devnum As Integer
        If device_cat = "EX2200-24T-4G" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then

            pql_string = "POE command is not supported for this device"
            Return pql_string
        Else
            pql_string = "Interface   Admin status   Oper status  Max power  Priority  Power consumption  Class"
            'finding the device number
            cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
            cmd.Parameters.AddWithValue("?", system_device)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                devnum = dr(0)
            End If
            dr.Close()

            'if admin is 0 display disabled else dispaly enabled
            'printing the poe interfaces
            cmd = New OleDbCommand("select * from poe_intdetails_pmt where dev_num=" & devnum, con)
            dr = cmd.ExecuteReader
            While dr.Read()
                Dim admin_stat As Boolean
                Dim max_power As Decimal
                Dim class_stat As String
                Dim oper_stat As String
                ' Columns are read by position: 0 interface name, 1 admin flag, 2 max power, 3
                ' class.
                admin_stat = CBool((dr(1)))
                max_power = CDec(dr(2))
                class_stat = dr(3)
                If admin_stat = True Then
                    oper_stat = "Enabled"
                Else
                    oper_stat = "Disabled"
                End If
                ' A stored max power of 0 is replaced by a per-category default; other categories
                ' keep 0.
                If max_power = 0 Then
                    If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then
                        max_power = 15.4
                    ElseIf device_cat = "EX2200-24P-4G" Then
                        max_power = 30
                        ' The formatted string is converted back to Decimal, so max_power stays
                        ' numeric 30.
                        max_power = Format(max_power, "##.0")
                    End If


                End If
                ' A class stored as "UA" is shown as "Low".
                If class_stat = "UA" Then
                    class_stat = "Low"
                End If
                ' Each column is padded to a fixed width with Space(width - length). Example: an
                ' 8-character interface name gets 4 spaces to reach 12. The state, consumption and
                ' last columns are constant text.
                pql_string = pql_string & vbCrLf & dr(0) & Space(12 - Len(dr(0))) & oper_stat & Space(15 - Len(oper_stat)) & "ON" & Space(11) & max_power & "w" & Space(11 - Len(CStr(max_power))) & class_stat & Space(10 - Len(class_stat)) & "3.2w" & Space(15) & "0"
            End While
            dr.Close()
            Return pql_string
        End If
    End Function

    ''' <summary>
    ''' Gathers the current IP of the interface named in commands(2) and the device's MAC, then
    ''' passes both to functodisp_intdet. Either value is "" when no row is found.
    ''' </summary>
    Private Function functoret_interfaces_det_forswitch() As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim curaddr As String = ""
        Dim hardwareadd As String = ""
        Dim devnum As Integer

        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dr = cmd.ExecuteReader
        ' Reads the first device whose name matches system_device; this step does not check
        ' HasRows.
        dr.Read()
        devnum = dr("dev_num")
        dr.Close()

        'selecting the current address of the interface queries interface_details_pmt
        cmd = New OleDbCommand("select interface_ip from interface_details_pmt where dev_num=" & devnum & " and interface_name=?", con)
        ' commands(2) supplies the interface name, and the same element is printed by
        ' functodisp_intdet.
        cmd.Parameters.AddWithValue("?", commands(2))
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            curaddr = dr(0)
        End If
        dr.Close()
        'selecting the hardware address of the device switch_macaddr
        cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            hardwareadd = dr(0)
        End If
        dr.Close()
        ' The result is returned by assigning to the function name.
        functoret_interfaces_det_forswitch = functodisp_intdet(curaddr, hardwareadd)

    End Function
    ''' <summary>
    ''' Returns a fixed interface report. Only the interface name from commands(2) and the two
    ''' addresses passed in vary; every other status, flag and counter is constant text.
    ''' </summary>
    Private Function functodisp_intdet(ByVal curaddr As String, ByVal hardwareadd As String) As String
        'Presenting the format for disply of interface details (for eswitch)
        Dim interface_det As String = "Physical interface: " & commands(2) & ",Enabled, Physical link is Down" & vbCrLf & "  Link-level type: Ethernet, MTU: 1514, Speed: Unspecified, Loopback: Disabled," & vbCrLf & "  Source filtering: Disabled, Flow control: Enabled, Auto-negotiation: Enabled" & vbCrLf & "  Remote fault: Online" & vbCrLf & "  Device flags   : Present Running Down" & vbCrLf & "  Interface flags: Hardware-Down SNMP-Traps Internal: 0x0" & vbCrLf & "  CoS queues     : 8 supported, 8 maximum usable queues" & vbCrLf & "  Current address: " & curaddr & ", Hardware address: " & hardwareadd & vbCrLf & "  Last flapped   : 2008-01-16 11:40:53 UTC (4d 02:30 ago)" & vbCrLf & "  Input rate     : 0 bps (0 pps)" & vbCrLf & "  Output rate    : 0 bps (0 pps)" & vbCrLf & "  Ingress rate at Packet Forwarding Engine      : 0 bps (0 pps)" & vbCrLf & "  Ingress drop rate at Packet Forwarding Engine : 0 bps (0 pps)" & vbCrLf & "  Active alarms  : None" & vbCrLf & "  Active defects : None" & vbCrLf & vbCrLf & "Logical interface " & commands(2) & ".0 (Index 65) (SNMP ifIndex 22)" & vbCrLf & "  Flags: SNMP-Traps" & vbCrLf & "  Encapsulation: ENET2" & vbCrLf & "  Input packets : 0 " & vbCrLf & "  Output packets: 0" & vbCrLf & "Protocol eth-switch" & vbCrLf & "  Flags: None "
        Return interface_det
    End Function

    ''' <summary>
    ''' Lists each interface of system_device with an up/down state, a VLAN name and a constant
    ''' blocking column. The text is accumulated in the function's own name and returned.
    ''' </summary>
    Private Function functoret_ethernetswitchdet() As String

        'to find ethernet switch details first find the dev_num
        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        Dim devnum As Integer
        dr.Read()
        devnum = dr("dev_num")
        dr.Close()
        'writing headings for dispaying devices
        functoret_ethernetswitchdet = "Interface         State  VLAN members      Blocking" & vbCrLf
        'displaying the mode of the device
        cmd = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dr = cmd.ExecuteReader()

        While dr.Read()
            Dim stat As Boolean
            Dim curstr As String
            Dim curstatus As String
            Dim cmd1 As OleDbCommand
            Dim dr1 As OleDbDataReader
            Dim vlan_name As String
            stat = dr(1)
            ' ".0" is appended to show the logical unit of each interface.
            curstr = dr(0) & ".0"
            If stat = True Then
                curstatus = "up"
            Else
                curstatus = "down"
            End If
            'adding vlan members through vlan_interfacedet_pmt
            cmd1 = New OleDbCommand("select * from vlan_interfacedet_pmt where dev_ref=" & devnum & " and int_name=?", con)
            cmd1.Parameters.AddWithValue("?", dr(0))
            dr1 = cmd1.ExecuteReader
            If dr1.HasRows Then
                dr1.Read()
                vlan_name = dr1(1)
            Else
                vlan_name = "Default"
            End If
            dr1.Close()
            ' Columns are padded to widths 18, 7 and 18, and every line reports "unblocked"
            ' whatever roles tempstp holds.
            functoret_ethernetswitchdet = functoret_ethernetswitchdet & curstr & Space(18 - Len(curstr)) & curstatus & Space(7 - Len(curstatus)) & vlan_name & Space(18 - Len(vlan_name)) & "unblocked" & vbCrLf
        End While
        dr.Close()
    End Function

End Class
