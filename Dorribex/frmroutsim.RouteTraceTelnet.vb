' Simulates router traceroute and telnet reachability checks on a form, reading device names and
' interface addresses from an OLE DB database and writing console text to cmd_status. Both
' functions first look for the target address among the active interfaces of one chosen device.
' When the target is not found there, they reset the shared all_paths and all_paths_ind arrays and
' call path_find_dynamic, then read the arrays after the call. route_trace also sets the shared
' ip_current, ip_next and ip_prev fields before each further path_find_dynamic call and clears
' them once the search is done.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Threading
Imports JuniperGNCDemo

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when ip_add is reached and leaves the trace text in cmd_status. It also stores
    ''' ip_add in the shared des_ip field, which the later steps compare against.
    ''' </summary>
    Private Function route_trace(ByVal ip_add As String) As Boolean
        ''''condition below : if it is the last hop (the hop is device,if source and device are within same subnet),one more hop for self_net is required
        Dim routed, sourceisviadestdevice As Boolean
        Dim temp, temp2, temp3, i, j, startpointforallpaths, endpointforallpaths As Integer
        Dim trace_op, command, dev_src_ip, dev_name As String
        Dim command_db As OleDbCommand
        Dim reader As OleDbDataReader
        Dim actualstartingpointforpath As Integer
        Dim endingpointfortraced_path As Integer
        Dim destdev_name As String
        Dim dev_indexdestdev, sourcedev_index As Integer
        dev_src_ip = ""

        actualstartingpointforpath = 0
        endingpointfortraced_path = 0

        des_ip = ip_add

        routed = False
        ' dev_used_ind decides how the device and address for the local check are chosen. For any
        ' value other than 1, 2 or 3, the check is simply whether des_ip belongs to system_device.
        If (dev_used_ind = 3) Then
            dev_indexdestdev = fetch_destinationdevicenum(des_ip)
            dev_name = fetch_destinationdevicename(dev_indexdestdev)
            sourcedev_index = fetchdeviceindex(dev_name)
            ' When the looked-up device index is 3, the source address comes from system_device's
            ' own record, and a subnet test decides whether the check falls back to system_device
            ' with des_ip.
            If sourcedev_index = 3 Then
                dev_indexdestdev = function_toretdevicenumber(system_device)
                destdev_name = fetch_destinationdevicename(dev_indexdestdev)
                dev_src_ip = fetch_srcipaddress(dev_indexdestdev)
                sourceisviadestdevice = check_source_destination_samesubnet(dev_src_ip, des_ip)
                If sourceisviadestdevice = False Then
                    dev_name = system_device
                    dev_src_ip = des_ip
                Else
                    dev_src_ip = des_ip
                End If
            Else
                dev_src_ip = des_ip

            End If
        ElseIf (dev_used_ind = 1 Or dev_used_ind = 2) Then
            dev_indexdestdev = fetch_destinationdevicenum(des_ip)
            dev_name = fetch_destinationdevicename(dev_indexdestdev)
            destdev_name = dev_name
            sourcedev_index = fetchdeviceindex(dev_name)
            If sourcedev_index = 3 Then
                dev_indexdestdev = function_toretdevicenumber(system_device)
                dev_name = fetch_destinationdevicename(dev_indexdestdev)
                dev_src_ip = fetch_srcipaddress(dev_indexdestdev)
                ' Unlike the branch above, a same-subnet result here keeps system_device's fetched
                ' source address rather than des_ip.
                sourceisviadestdevice = check_source_destination_samesubnet(dev_src_ip, des_ip)
                If sourceisviadestdevice = False Then
                    dev_name = system_device
                    dev_src_ip = des_ip
                End If
            Else
                dev_name = system_device
                dev_src_ip = des_ip
            End If
        Else
            dev_name = system_device
            dev_src_ip = des_ip
        End If
        command_db = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        reader = command_db.ExecuteReader()
        While reader.Read()
            ' A match needs the address and device name together, an address other than "UA" and
            ' an active status. The first match ends the trace, and cmd_status holds only the
            ' header line.
            If reader(1) = dev_src_ip And reader(0) = dev_name And reader(1) <> "UA" And reader(2) = True Then
                routed = True
                cmd_status = vbCrLf + "Tracing route to  " & ip_add & " , 30 hops max, 40 byte packets"
                reader.Close()
                GoTo bottom
            End If
        End While
        reader.Close()

        temp = 0
        ' The path arrays are reset to one slot, with a start index of 0, before the first search.
        ReDim all_paths_ind(temp)
        all_paths_ind(temp) = 0
        ReDim all_paths(0)
        path_find_dynamic()

        i = 1
        ' UBound is read again on every pass, so paths that path_find_dynamic adds during this
        ' loop are walked as well.
        Do While i <= UBound(all_paths_ind, 1)
            ' Each path is walked backwards in steps of two, from two before its end index down to
            ' its start index. A further search runs from every entry that is not the destination.
            For j = all_paths_ind(i) - 2 To all_paths_ind(i - 1) Step -2

                ip_prev = ""
                actualstartingpointforpath = all_paths_ind(i - 1)

                If all_paths(j) <> des_ip Then

                    ip_current = all_paths(j)
                    endingpointfortraced_path = j

                    ip_next = all_paths(j + 1)
                    ' A previous hop is recorded only when j is past the start of the current
                    ' path, so a path's first entry never takes the last entry of the path before
                    ' it.
                    If (j > (all_paths_ind(i - 1))) And j > 0 Then

                        If all_paths(j - 1) <> des_ip Then
                            ip_prev = all_paths(j - 1)
                        End If
                    End If

                    path_find_dynamic()
                End If
            Next

            i += 1
        Loop
        ip_next = ""
        ip_prev = ""
        ip_current = ""

        startpointforallpaths = all_paths_ind(0)
        If UBound(all_paths_ind, 1) > 0 Then
            ' Only the first path is printed; it ends one entry before all_paths_ind(1).
            leaset_path_end = all_paths_ind(1) - 1
        End If
        If leaset_path_end <= 0 Then
            routed = False

        Else
            ' The MPLS-style output is used only when the command is "mpls ip" and
            ' mplsenabled_forallpaths returns True. Otherwise no hop lines are added and the
            ' result stays False.
            If commands(1) = "mpls" And commands(2) = "ip" Then
                If mplsenabled_forallpaths() Then


                    If UBound(all_paths, 1) > 0 Then
                        For j = startpointforallpaths To leaset_path_end
                            cmd_status = cmd_status + vbCrLf & j + 1 & " 1 ms " + all_paths(j) + " Label switched at stack-depth/1"
                            routed = True
                        Next j
                    End If
                    If routed Then
                        ' After the loop, j is leaset_path_end + 1, so this compares the last
                        ' printed hop with the target. For example, for a first path filling
                        ' indices 0 to 2, hops 1 to 3 are printed, and if all_paths(2) is not
                        ' ip_add, hop 4 is ip_add.
                        If (all_paths(j - 1) <> ip_add) Then
                            cmd_status = cmd_status + vbCrLf & j + 1 & " 1 ms " + ip_add + " Label switched at stack-depth/1"
                        End If


                        trace_op = "Tracing LDP IPv4 prefix, timeout = 2 sec, Max TTL 32" + vbCrLf + "MplsNextHopIndex 60, handle 8073312 " + ip_add + ", 30 hops max, 40 byte packets"
                        ' The header is put in front once all the hop lines are built.
                        cmd_status = trace_op + cmd_status
                    End If
                End If
            Else
                If UBound(all_paths, 1) > 0 Then
                    For j = startpointforallpaths To leaset_path_end
                        cmd_status = cmd_status + vbCrLf & j + 1 & " " + all_paths(j) + " 0.500 ms 0.500 ms 0.500 ms "
                        routed = True
                    Next j
                End If
                If routed Then
                    If (all_paths(j - 1) <> ip_add) Then
                        cmd_status = cmd_status + vbCrLf & j + 1 & " " + ip_add + " 0.500 ms 0.500 ms 0.500 ms "
                    End If
                    trace_op = "Tracing route to  " & ip_add & ", 30 hops max, 40 byte packets"
                    cmd_status = trace_op + cmd_status

                End If
            End If
        End If

bottom:
        Return routed
    End Function

    ''' <summary>
    ''' Returns True when the address in the shared des_ip field is on an active interface of
    ''' system_device, or when a path search adds entries. In both cases resolve_telneted_device is
    ''' called before returning.
    ''' </summary>
    Private Function route_telnet(ByVal telneted_dev As String) As Boolean
        Dim temp As Integer
        Dim routed As Boolean = False

        Dim dev_ind, cons_ind As Integer
        dev_ind = 0
        cons_ind = 0
        Dim command_db As OleDbCommand
        Dim reader As OleDbDataReader
        command_db = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        reader = command_db.ExecuteReader()
        While reader.Read()
            If reader(1) = des_ip And reader(0) = system_device And reader(1) <> "UA" And reader(2) = True Then
                routed = True
                resolve_telneted_device(telneted_dev)
                reader.Close()
                GoTo bottom
            End If
        End While
        reader.Close()

        temp = 0
        ReDim all_paths_ind(temp)
        all_paths_ind(temp) = 0
        ReDim all_paths(0)
        path_find_dynamic()

        ' all_paths starts with a single slot, so an upper bound above 0 means the search added
        ' entries.
        If UBound(all_paths, 1) <= 0 Then

            routed = False

        Else
            resolve_telneted_device(telneted_dev)
            routed = True
        End If
        ' These fields are cleared only after a path search; the direct-match exit jumps past this
        ' step.
        ip_next = ""
        ip_prev = ""
        ip_current = ""
bottom:
        Return routed
    End Function
End Class
