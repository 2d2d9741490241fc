' Applies tokenised configuration commands, held in the shared commands array, to per-device
' temporary tables for VLAN membership, PoE, STP and VSTP settings. Every routine first finds the
' current device's number by matching system_device in dev_names. It then branches on tokens at
' fixed positions and writes through the shared connection con. STP interface writes ask
' checkfor_intname whether a row already exists, and so choose between update and insert. VSTP
' routines use number_check to decide whether the VLAN token is matched against vlan_id or
' vlan_name. The PoE and STP routines finish by calling a save routine, so con must be open and
' commands filled before any of these run.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Xml.Serialization
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "VARIABLE DECLARATIONS"
#End Region
    ''' <summary>
    ''' Records VLAN membership or port mode for one interface of the current device, or hands
    ''' hold-time settings on; commands(1) holds the interface name, commands(6) the keyword, and
    ''' commands(7) or commands(8) the value.
    ''' </summary>
    Private Sub update_vlan_detailstable()
        ' Only the first matching row is read; if no device matches, Read returns False and rdr(0)
        ' throws, so system_device must name a device present in dev_names.
        Dim cmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        rdr.Read()
        Dim device_num As Integer = rdr(0)
        rdr.Close()


        ' The vlan branch needs a non-empty VLAN name in commands(8); with an empty name nothing
        ' is written and control falls through to the final Close.
        If (commands(6) = "vlan" And commands(8) <> "") Then

            ' Existence check for an update-or-insert: interface rows are keyed by int_name plus
            ' dev_ref, and device_num is an Integer, so concatenating it adds only digits to the
            ' SQL text.
            cmd = New OleDbCommand("select * from vlan_interfacedet_temp where int_name=? and dev_ref=" & device_num, con)
            cmd.Parameters.AddWithValue("?", commands(1))
            rdr = cmd.ExecuteReader

            If Not rdr.HasRows = True Then
                ' OleDb placeholders are positional, so parameters must be added in the order the
                ' ? marks appear and the "?" name itself is ignored; here that is int_name, then
                ' vlan_name.
                cmd = New OleDbCommand("insert into vlan_interfacedet_temp(int_name,vlan_name,dev_ref) values(?,?," & device_num & ")", con)
                cmd.Parameters.AddWithValue("?", commands(1))
                cmd.Parameters.AddWithValue("?", commands(8))
                cmd.ExecuteNonQuery()
            Else
                ' The update lists vlan_name before int_name, so commands(8) is added first, the
                ' reverse of the insert above.
                cmd = New OleDbCommand("update vlan_interfacedet_temp set vlan_name=? where int_name=? and dev_ref=" & device_num, con)
                cmd.Parameters.AddWithValue("?", commands(8))
                cmd.Parameters.AddWithValue("?", commands(1))
                cmd.ExecuteNonQuery()
            End If
            rdr.Close()

        ElseIf (commands(6) = "port-mode") Then

            ' The port mode is written to every vlan_details_temp row of the device and then
            ' stored per interface below; both writes happen for each port-mode command.
            cmd = New OleDbCommand("update vlan_details_temp set port_mode=? where dev_ref=" & device_num, con)
            cmd.Parameters.AddWithValue("?", commands(7))
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("select * from vlan_interfacedet_temp where int_name=? and dev_ref=" & device_num, con)
            cmd.Parameters.AddWithValue("?", commands(1))
            rdr = cmd.ExecuteReader

            If Not rdr.HasRows = True Then
                ' A new interface row gets only its name, device and port mode; vlan_name stays
                ' unset until a vlan command arrives for it.
                cmd = New OleDbCommand("insert into vlan_interfacedet_temp(int_name,dev_ref,port_mode) values(?," & device_num & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(1))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vlan_interfacedet_temp set port_mode=? where int_name=? and dev_ref=" & device_num, con)
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", commands(1))
                cmd.ExecuteNonQuery()
            End If

        ElseIf (commands(2) = "hold-time" And commands(3) = "up" And commands(5) = "down") Then


            ' The hold-time branch needs the tokens up and down at positions 3 and 5, and passes
            ' on only the interface name.
            update_interface_details_table(commands(1))

        End If
        ' Closes the reader still open from the port-mode branch; in the vlan and hold-time
        ' branches the reader is already closed, and Close has no further effect.
        rdr.Close()
    End Sub



    ''' <summary>
    ''' Applies PoE settings in two independent If chains that are both tested on every call. The
    ''' first handles interface-level settings chosen by commands(2), an interface name or all, and
    ''' by commands(3). The second handles device-level guard-band or management, chosen by
    ''' commands(1).
    ''' </summary>
    Private Sub update_poetable()
        ' This default management value is written only when a guard-band command creates the
        ' device's poe_details_temp row.
        Dim manageif As String = "class"
        Dim cmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        rdr.Read()
        Dim devnum As Integer = rdr(0)
        rdr.Close()

        ' all updates every existing poe_intdetails_temp row of the device and never inserts, so
        ' interfaces without a row stay absent.
        If (commands(2) = "all") Then

            If (commands(3) = "maximum-power") Then

                ' For example, with commands(2)=all, commands(3)=maximum-power and commands(4)=15,
                ' every interface row of the device gets max_power 15.
                cmd = New OleDbCommand("update poe_intdetails_temp set max_power=? where dev_num=" & devnum, con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()

            ElseIf (commands(3) = "priority") Then

                cmd = New OleDbCommand("update poe_intdetails_temp set priority=? where dev_num=" & devnum, con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()

            ElseIf (commands(3) = "disable") Then

                cmd = New OleDbCommand("update poe_intdetails_temp set int_status=false where dev_num=" & devnum, con)
                cmd.ExecuteNonQuery()

            End If

        Else

            If (commands(3) = "maximum-power") Then

                ' For a single interface the value is the first ? and int_name the second; an
                ' unknown interface name updates zero rows without raising an error.
                cmd = New OleDbCommand("update poe_intdetails_temp set max_power=? where dev_num=" & devnum & " and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(2))
                cmd.ExecuteNonQuery()

            ElseIf (commands(3) = "priority") Then

                cmd = New OleDbCommand("update poe_intdetails_temp set priority=? where dev_num=" & devnum & " and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(2))
                cmd.ExecuteNonQuery()

            ElseIf (commands(3) = "disable") Then

                cmd = New OleDbCommand("update poe_intdetails_temp set int_status=false where dev_num=" & devnum & " and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(2))
                cmd.ExecuteNonQuery()

            End If

        End If


        If (commands(1) = "guard-band") Then

            ' The guard_band and poemanage fields keep the last value set, alongside the stored
            ' row.
            guard_band = commands(2)
            cmd = New OleDbCommand("select * from poe_details_temp where dev_ref=" & devnum, con)
            rdr = cmd.ExecuteReader

            If rdr.HasRows = True Then
                cmd = New OleDbCommand("update poe_details_temp set poe_guardband=? where dev_ref=" & devnum, con)
                cmd.Parameters.AddWithValue("?", commands(2))
                cmd.ExecuteNonQuery()
            Else
                ' An insert made for guard-band also fills poe_management with class, so the new
                ' row has a management mode; the management insert below leaves the guard band
                ' unset.
                cmd = New OleDbCommand("insert into poe_details_temp(poe_guardband,poe_management,dev_ref) values(?,?," & devnum & ")", con)
                cmd.Parameters.AddWithValue("?", commands(2))
                cmd.Parameters.AddWithValue("?", manageif)
                cmd.ExecuteNonQuery()
            End If

            rdr.Close()

        ElseIf (commands(1) = "management") Then

            poemanage = commands(2)
            cmd = New OleDbCommand("select * from poe_details_temp where dev_ref=" & devnum, con)
            rdr = cmd.ExecuteReader

            If rdr.HasRows = True Then
                cmd = New OleDbCommand("update poe_details_temp set poe_management=? where dev_ref=" & devnum, con)
                cmd.Parameters.AddWithValue("?", commands(2))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into poe_details_temp(poe_management,dev_ref) values(?," & devnum & ")", con)
                cmd.Parameters.AddWithValue("?", commands(2))
                cmd.ExecuteNonQuery()
            End If

            rdr.Close()

        End If

        ' Runs after every call, even when neither chain matched.
        save_poedetailsto_conffile()
    End Sub


    ''' <summary>
    ''' STP settings: bridge-wide values are keyed by dev_name. Per-interface values are written by
    ''' update-or-insert, keyed by dev_num and int_name, with commands(3) holding the interface,
    ''' commands(4) the setting and commands(5) the value.
    ''' </summary>
    Private Sub update_stptable()
        Dim cmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        rdr.Read()
        Dim devnum As Integer = rdr(0)
        rdr.Close()

        If (commands(2) = "bridge-priority") Then

            ' Bridge-level rows are matched by dev_name equal to system_device, not through the
            ' LIKE lookup that finds devnum. They are only updated, so a device without an
            ' stp_details_temp row is left unchanged.
            cmd = New OleDbCommand("update stp_details_temp set bridge_priority=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("?", commands(3))
            cmd.Parameters.AddWithValue("?", system_device)
            cmd.ExecuteNonQuery()


        ElseIf (commands(2) = "forward-delay") Then

            cmd = New OleDbCommand("update stp_details_temp set forward_delay=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("?", commands(3))
            cmd.Parameters.AddWithValue("?", system_device)
            cmd.ExecuteNonQuery()


        ElseIf (commands(2) = "hello-time") Then

            cmd = New OleDbCommand("update stp_details_temp set hello_time=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("?", commands(3))
            cmd.Parameters.AddWithValue("?", system_device)
            cmd.ExecuteNonQuery()


        ElseIf (commands(2) = "max-age") Then

            cmd = New OleDbCommand("update stp_details_temp set max_age=? where dev_name=?", con)
            cmd.Parameters.AddWithValue("?", commands(3))
            cmd.Parameters.AddWithValue("?", system_device)
            cmd.ExecuteNonQuery()


        ElseIf (commands(2) = "disable") Then

            ' disable stores 1 in stp_status; no value token is read.
            cmd = New OleDbCommand("update stp_details_temp set stp_status = 1  where dev_name=?", con)
            cmd.Parameters.AddWithValue("?", system_device)
            cmd.ExecuteNonQuery()


        ElseIf (commands(2) = "interface" And commands(3) <> "all") Then

            ' The edge setting stores the word edge itself, taken from commands(4), since no value
            ' token follows it.
            If (commands(4) = "edge") Then

                ' checkfor_intname looks the device up again and reports whether this interface
                ' already has a row. True leads to an update; False leads to an insert that fills
                ' dev_num and dev_name, so later lookups find the row.
                If checkfor_intname(commands(3)) Then

                    cmd = New OleDbCommand("update stp_interfacedet_temp set edge=? where int_name=? and dev_num=" & devnum, con)
                    cmd.Parameters.AddWithValue("?", commands(4))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.ExecuteNonQuery()

                Else

                    cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,edge,dev_num,dev_name) values(?,?," & devnum & ",?)", con)
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", commands(4))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()

                End If
            ElseIf (commands(4) = "no-root-port") Then

                If checkfor_intname(commands(3)) Then

                    ' no-root-port has no value token, so the flag is set to the literal 1 here
                    ' and concatenated as 1 in the insert below.
                    cmd = New OleDbCommand("update stp_interfacedet_temp set norootport= 1 where int_name=? and dev_num=" & devnum, con)
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.ExecuteNonQuery()

                Else

                    cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,norootport,dev_num,dev_name) values(?," & 1 & "," & devnum & ",?)", con)
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()

                End If

            ElseIf (commands(4) = "mode") Then

                If checkfor_intname(commands(3)) Then

                    ' mode and priority take their value from commands(5), one token further than
                    ' edge and no-root-port.
                    cmd = New OleDbCommand("update stp_interfacedet_temp set mode=? where int_name=? and dev_num=" & devnum, con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.ExecuteNonQuery()

                Else

                    cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,mode,dev_num,dev_name) values(?,?," & devnum & ",?)", con)
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()

                End If

            ElseIf (commands(4) = "priority") Then

                If checkfor_intname(commands(3)) Then

                    cmd = New OleDbCommand("update stp_interfacedet_temp set port_priority=? where int_name=? and dev_num=" & devnum, con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.ExecuteNonQuery()

                Else

                    cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,port_priority,dev_num,dev_name) values(?,?," & devnum & ",?)", con)
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()

                End If
            End If

        ElseIf (commands(2) = "interface" And commands(3) = "all") Then

            ' For all, the tokens are passed on unchanged together with the device number already
            ' found.
            updateallstp_interfaces(devnum)

        End If

        ' Rewrites the STP section of the configuration file after every call, whichever branch
        ' ran.
        save_stptable_dettoconffile()
    End Sub


    ''' <summary>
    ''' Performs the same per-interface update-or-insert as update_stptable, reading the same tokens
    ''' and writing with the caller's intdevnum while checkfor_intname looks the device up itself.
    ''' Since it is reached only when commands(3) is all, the row read and written is the one whose
    ''' int_name is the text all.
    ''' </summary>
    Private Sub updateallstp_interfaces(ByVal intdevnum As Integer)

        Dim cmd As OleDbCommand

        If (commands(4) = "edge") Then

            If checkfor_intname(commands(3)) Then

                cmd = New OleDbCommand("update stp_interfacedet_temp set edge=? where int_name=? and dev_num=" & intdevnum, con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()

            Else

                cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,edge,dev_num,dev_name) values(?,?," & intdevnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()

            End If

        ElseIf (commands(4) = "no-root-port") Then

            If checkfor_intname(commands(3)) Then

                cmd = New OleDbCommand("update stp_interfacedet_temp set norootport= 1 where int_name=? and dev_num=" & intdevnum, con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()

            Else

                cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,norootport,dev_num,dev_name) values(?," & 1 & "," & intdevnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()

            End If

        ElseIf (commands(4) = "mode") Then

            If checkfor_intname(commands(3)) Then

                cmd = New OleDbCommand("update stp_interfacedet_temp set mode=? where int_name=? and dev_num=" & intdevnum, con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()

            Else

                cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,mode,dev_num,dev_name) values(?,?," & intdevnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()

            End If

        ElseIf (commands(4) = "priority") Then

            If checkfor_intname(commands(3)) Then

                cmd = New OleDbCommand("update stp_interfacedet_temp set port_priority=? where int_name=? and dev_num=" & intdevnum, con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()

            Else

                cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,port_priority,dev_num,dev_name) values(?,?," & intdevnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()

            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns True when stp_interfacedet_temp holds at least one row with this int_name for the
    ''' current device. It opens and closes its own readers, so the caller's write can follow at
    ''' once.
    ''' </summary>
    Private Function checkfor_intname(ByVal intname As String) As Boolean
        Dim res As Boolean = False
        Dim cmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        rdr.Read()
        Dim devnum As Integer = rdr(0)
        rdr.Close()

        cmd = New OleDbCommand("select * from stp_interfacedet_temp where int_name=? and dev_num=" & devnum, con)
        cmd.Parameters.AddWithValue("?", intname)
        rdr = cmd.ExecuteReader

        ' Only HasRows is tested, so several duplicate rows count the same as one.
        If Not rdr.HasRows = True Then
            res = False
        Else
            res = True
        End If
        rdr.Close()
        Return res
    End Function


    ''' <summary>
    ''' VSTP settings: commands(3) selects a VLAN or all, commands(4) the setting and commands(5)
    ''' the value. Per-VLAN rows are only updated, never inserted, so a VLAN without a row is
    ''' unchanged.
    ''' </summary>
    Private Sub update_vstptable()
        Dim cmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        rdr.Read()
        Dim devnum As Integer = rdr(0)
        rdr.Close()

        If (commands(4) = "bridge-priority" And commands(3) <> "all") Then

            ' number_check picks the key column: True matches commands(3) against vlan_id, False
            ' against vlan_name. The value is the first ?, so commands(5) is added before
            ' commands(3).
            If number_check(commands(3)) Then
                cmd = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=" & devnum & " and vlan_id=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()

            Else
                cmd = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=" & devnum & " and vlan_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            End If


        ElseIf (commands(4) = "bridge-priority" And commands(3) = "all") Then

            ' all updates every VSTP row of the device, whatever its VLAN.
            cmd = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=" & devnum, con)
            cmd.Parameters.AddWithValue("?", commands(5))
            cmd.ExecuteNonQuery()

        ElseIf (commands(4) = "hello-time" And commands(3) <> "all") Then

            If number_check(commands(3)) Then
                cmd = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=" & devnum & " and vlan_id=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=" & devnum & " and vlan_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            End If


        ElseIf (commands(4) = "hello-time" And commands(3) = "all") Then

            cmd = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=" & devnum, con)
            cmd.Parameters.AddWithValue("?", commands(5))
            cmd.ExecuteNonQuery()


        ElseIf (commands(4) = "forward-delay" And commands(3) <> "all") Then
            If number_check(commands(3)) Then
                cmd = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=" & devnum & " and vlan_id=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=" & devnum & " and vlan_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            End If

        ElseIf (commands(4) = "forward-delay" And commands(3) = "all") Then
            cmd = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=" & devnum, con)
            cmd.Parameters.AddWithValue("?", commands(5))
            cmd.ExecuteNonQuery()


        ElseIf (commands(4) = "max-age" And commands(3) <> "all") Then
            If number_check(commands(3)) Then
                cmd = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=" & devnum & " and vlan_id=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=" & devnum & " and vlan_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            End If

        ElseIf (commands(4) = "max-age" And commands(3) = "all") Then
            cmd = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=" & devnum, con)
            cmd.Parameters.AddWithValue("?", commands(5))
            cmd.ExecuteNonQuery()
        ElseIf (commands(4) = "interface" And commands(3) <> "all") Then

            ' Interface settings shift the tokens: commands(5) names the interface, commands(6)
            ' the setting and commands(7) the value.
            update_vstpinterfacetable()

        ElseIf (commands(4) = "interface" And commands(3) = "all") Then

            update_vstpallinterfacetable()

        End If
    End Sub


    ''' <summary>
    ''' Writes VSTP interface settings for the VLAN in commands(3) on device system_device. Each
    ''' statement updates every row of that VLAN and device, setting int_name to commands(5) along
    ''' with the chosen column. No row is ever inserted.
    ''' </summary>
    Private Sub update_vstpinterfacetable()
        Dim cmd As OleDbCommand
        If (commands(6) = "bpdu-timeout-action") Then

            ' For bpdu-timeout-action, a value other than block or log writes nothing.
            If (commands(7) = "block") Then
                If number_check(commands(3)) Then
                    ' Four positional parameters follow the ? order: interface name, block value,
                    ' VLAN key, then device name.
                    cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where vlan_id=? and dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where vlan_name=? and dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()
                End If

            ElseIf (commands(7) = "log") Then
                If number_check(commands(3)) Then
                    cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where vlan_id=? and dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where vlan_name=? and dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", system_device)
                    cmd.ExecuteNonQuery()
                End If
            End If

        ElseIf (commands(6) = "cost") Then
            If number_check(commands(3)) Then
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where vlan_id=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where vlan_name=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If

        ElseIf (commands(6) = "disable") Then
            If number_check(commands(3)) Then
                ' disable stores the literal 1 in int_status, so only three parameters are added.
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where vlan_id=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where vlan_name=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If

        ElseIf (commands(6) = "edge") Then
            If number_check(commands(3)) Then
                ' edge and no-root-port store the setting keyword commands(6) itself as the value,
                ' since no value token follows them.
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where vlan_id=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where vlan_name=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If

        ElseIf (commands(6) = "mode") Then
            If number_check(commands(3)) Then
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where vlan_id=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where vlan_name=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If

        ElseIf (commands(6) = "no-root-port") Then
            If number_check(commands(3)) Then
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where vlan_id=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where vlan_name=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If

        ElseIf (commands(6) = "priority") Then
            If number_check(commands(3)) Then
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where vlan_id=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where vlan_name=? and dev_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub
End Class
