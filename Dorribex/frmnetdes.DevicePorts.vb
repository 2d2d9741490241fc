' Builds the interface rows in the IP_Info table for a device placed on the network diagram, and
' handles clicks and drops on the picnetwork canvas. insert_selected_interfaceto_table reads the
' model's configure flag and inserts the fixed-slot ports. It then hands off to
' condfor_configurabledev, which expands the slot choices held in interfaces_selected, or to
' condfor_nonconfigurabledev, which expands every fixed-slot media row. Each inserted row takes an
' Srno one above the current maximum read by fetch_maxindex, so numbering continues across
' devices. The routines share form state such as con, dragdevice, drag_device_cat, devicenet,
' useddev and dv, and they expect con to be open.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class frmnetdes
    Inherits Form

    Private Sub insert_selected_interfaceto_table()
        Dim colmn_val1 As String
        Dim colmn_val2 As Integer
        Dim cmd0, cmd1 As OleDbCommand
        Dim adp0 As OleDbDataAdapter
        Dim dr0 As OleDbDataReader
        Dim dtbl0 As New DataTable
        Dim maxindex As Integer
        Dim str_int As String = ""
        ' Reads the configure flag for the dragged model. The reader stays open until the end of
        ' the method and is closed whether or not a row was found.
        cmd0 = New OleDbCommand("select configure from device_models where device_model = ?", con)
        cmd0.Parameters.AddWithValue("?", If(dragdevice, ""))
        dr0 = cmd0.ExecuteReader()
        cmd0.Dispose()
        If dr0.HasRows Then
            dr0.Read()
            ' The flag decides which routine adds the remaining ports after the fixed-slot ones.
            Dim configure As Boolean = dr0(0)
            Dim pimslnos As Integer
            Dim pimdesc As String
            Dim int_catry As String
            Dim noof_ports As Integer
            Try
                ' Joins model, slot and media tables, keeping only Fixed-Slot slots. The columns
                ' by index are 0 model, 1 pim_des, 2 noof_pimslots, 3 media_type and 4 noofports.
                adp0 = New OleDbDataAdapter(("SELECT [Device_models].[device_model], [PIM_SlotInfo].[pim_des],[PIM_SlotInfo].[noof_pimslots], " _
                                              & "[Media_Info].[media_type], [Media_info].[noofports]" _
                                              & "FROM (Device_models INNER JOIN PIM_SlotInfo ON [Device_models].[device_id]=[PIM_SlotInfo].[devmodel_id])" _
                                              & " INNER JOIN Media_Info ON [PIM_SlotInfo].[pim_id]=[Media_Info].[pimslot_id] where [Device_Models].[device_model] = ? and [PIM_SlotInfo].[pim_des] = 'Fixed-Slot' "), con)
                ' The filter uses drag_device_cat, which checkfor_device_configures sets from
                ' dragdevice only for configurable models.
                adp0.SelectCommand.Parameters.AddWithValue("?", If(drag_device_cat, ""))
                adp0.Fill(dtbl0)
                For Each dr_intran As DataRow In dtbl0.Rows
                    colmn_val1 = CStr(dr_intran(3))
                    colmn_val2 = CInt(dr_intran(4)) 'port count
                    pimslnos = CInt(dr_intran(2))
                    ' FastEthernet and GigabitEthernet are both stored with media_cat "Ethernet",
                    ' and other media types are stored as they are.
                    If colmn_val1 = "FastEthernet" Or colmn_val1 = "GigabitEthernet" Then
                        int_catry = "Ethernet"
                    Else
                        int_catry = colmn_val1
                    End If
                    ' Re-read for each media row so that each row's ports continue after the ones
                    ' already inserted.
                    maxindex = fetch_maxindex()
                    If (drag_device_cat = "J2320" Or drag_device_cat = "J2350" Or drag_device_cat = "J4350" Or drag_device_cat = "J6350" Or drag_device_cat = "SRX220" Or drag_device_cat = "SRX240" Or drag_device_cat = "SRX550" Or drag_device_cat = "SRX650") Then ' those devices have the pimslots and ports also,thats y we r using this condition

                        ' For a media type that is neither GigabitEthernet nor FastEthernet,
                        ' str_int keeps its earlier value (empty at first) and maxindex does not
                        ' advance.
                        For j = 0 To colmn_val2 - 1
                            If colmn_val1 = "GigabitEthernet" Then
                                str_int = "ge-0/0/" & j
                                maxindex = maxindex + 1
                            ElseIf colmn_val1 = "FastEthernet" Then
                                str_int = "fe-0/0/" & j
                                maxindex = maxindex + 1

                            End If
                            cmd0 = New OleDbCommand("INSERT into IP_Info (mediatype,hostname,media_cat,Srno) values(?, ?, ?, ?)", con)
                            cmd0.Parameters.AddWithValue("?", str_int)
                            cmd0.Parameters.AddWithValue("?", If(devicenet, ""))
                            cmd0.Parameters.AddWithValue("?", int_catry)
                            cmd0.Parameters.AddWithValue("?", maxindex)
                            cmd0.ExecuteNonQuery()
                        Next
                    ElseIf (drag_device_cat = "SRX210") Then

                        For j = 0 To colmn_val2 - 1
                            If colmn_val1 = "GigabitEthernet" Then
                                str_int = "ge-0/0/" & j
                                maxindex = maxindex + 1
                            ElseIf colmn_val1 = "FastEthernet" Then
                                ' SRX210 FastEthernet ports are numbered from 2, so 2 ports give
                                ' fe-0/0/2 and fe-0/0/3.
                                str_int = "fe-0/0/" & j + 2
                                maxindex = maxindex + 1

                            End If
                            cmd0 = New OleDbCommand("INSERT into IP_Info (mediatype,hostname,media_cat,Srno) values(?, ?, ?, ?)", con)
                            cmd0.Parameters.AddWithValue("?", str_int)
                            cmd0.Parameters.AddWithValue("?", If(devicenet, ""))
                            cmd0.Parameters.AddWithValue("?", int_catry)
                            cmd0.Parameters.AddWithValue("?", maxindex)
                            cmd0.ExecuteNonQuery()
                        Next

                    ElseIf (drag_device_cat = "M7i") Then
                        ' For M7i only FastEthernet rows add ports, named fe-1/3/0 upward.
                        If (colmn_val1 = "FastEthernet") Then
                            For J = 0 To colmn_val2 - 1
                                str_int = "fe-1/3/" & J
                                maxindex = maxindex + 1
                                cmd0 = New OleDbCommand("INSERT into IP_Info (mediatype,hostname,media_cat,Srno) values(?, ?, ?, ?)", con)
                                cmd0.Parameters.AddWithValue("?", str_int)
                                cmd0.Parameters.AddWithValue("?", If(devicenet, ""))
                                cmd0.Parameters.AddWithValue("?", int_catry)
                                cmd0.Parameters.AddWithValue("?", maxindex)
                                cmd0.ExecuteNonQuery()
                            Next
                        End If

                    End If
                Next
                dtbl0.Rows.Clear()
                adp0.Dispose()
            Catch ex As Exception
                ' Any error stops the remaining fixed-slot rows, but the configure dispatch below
                ' still runs.
                MsgBox("error")
            End Try

            ' Adds the remaining ports after the fixed-slot ones, using the configure flag read
            ' above.
            If configure = True Then
                condfor_configurabledev()
            Else
                condfor_nonconfigurabledev()
            End If
        End If
        dr0.Close()
    End Sub
    Private Sub checkfor_device_configures()
        Dim cmd As OleDbCommand = New OleDbCommand("select * from device_models where device_model = ? ", con)
        cmd.Parameters.AddWithValue("?", If(dragdevice, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            ' Column index 3 of device_models is read as the configure flag.
            If dr(3) = True Then 'configure
                ' Later insert routines pick their naming by drag_device_cat, so it is set here
                ' before the slot dialogs run.
                drag_device_cat = dragdevice
                ' Chooses the slot selection dialog by model. A configurable model in none of
                ' these lists gets no dialog.
                If (drag_device_cat = "J2320" Or drag_device_cat = "J2350" Or drag_device_cat = "J4350" Or drag_device_cat = "J6350" Or drag_device_cat = "M7i" Or drag_device_cat = "SRX210" Or drag_device_cat = "SRX220" Or drag_device_cat = "SRX240") Then
                    Dim scfrm As frmslotsel = New frmslotsel()
                    scfrm.ShowDialog()
                    scfrm.Dispose()
                ElseIf (drag_device_cat = "SRX550" Or drag_device_cat = "SRX650") Then

                    Dim scfrm1 As frmslotsel1 = New frmslotsel1
                    scfrm1.ShowDialog()
                    scfrm1.Dispose()
                ElseIf (drag_device_cat = "M10i") Then
                    Dim scfrm2 As frmfpcselect = New frmfpcselect
                    scfrm2.ShowDialog()
                    scfrm2.Dispose()
                End If
            End If
        End If
        dr.Close()
        ' Clears booldoinvoke and forces picnetwork to repaint at once.
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub
    Private Sub condfor_nonconfigurabledev()
        Dim cmd2 As OleDbCommand
        Dim dr2 As OleDbDataReader
        Dim maxindex, colmn_val3 As Integer
        Dim str_int As String = ""
        Dim colmn_val1, colmn_val2 As String

        cmd2 = New OleDbCommand("SELECT [Device_Models].[device_model], [PIM_SlotInfo].[pim_des], " _
                                     & "[Media_Info].[media_type], [Media_Info].[noofports] " _
                                     & "FROM (Device_models INNER JOIN PIM_SlotInfo ON [Device_models].[device_id]=[PIM_SlotInfo].[devmodel_id])" _
                                     & " INNER JOIN Media_Info ON [PIM_SlotInfo].[pim_id]=[Media_Info].[pimslot_id] where [Device_Models].[device_model] = ? ", con)
        cmd2.Parameters.AddWithValue("?", If(dragdevice, ""))
        dr2 = cmd2.ExecuteReader()
        While dr2.Read
            If dr2(1) = "Fixed-Slot" Then
                colmn_val1 = dr2(2)
                colmn_val3 = CInt(dr2(3))
                If colmn_val1 = "FastEthernet" Or colmn_val1 = "GigabitEthernet" Then
                    colmn_val2 = "Ethernet"
                Else
                    colmn_val2 = colmn_val1
                End If
                ' Example: if the highest Srno is 12 and the row has 4 ports, the new rows get 13
                ' to 16.
                maxindex = fetch_maxindex()
                For j = 0 To colmn_val3 - 1
                    If colmn_val1 = "GigabitEthernet" Then
                        str_int = "ge-0/0/" & j
                    ElseIf colmn_val1 = "FastEthernet" Then
                        str_int = "fe-0/0/" & j
                    Else
                        ' Other media types are named by the media type followed by the index, so
                        ' Serial with 2 ports gives Serial0 and Serial1.
                        str_int = colmn_val1 & j
                    End If
                    ' Unlike the fixed-slot loop, every port here advances the number, whatever
                    ' its media type.
                    maxindex = maxindex + 1
                    cmd2 = New OleDbCommand("INSERT into IP_Info (mediatype,hostname,media_cat,Srno) values(?, ?, ?, ?)", con)
                    cmd2.Parameters.AddWithValue("?", str_int)
                    cmd2.Parameters.AddWithValue("?", If(devicenet, ""))
                    cmd2.Parameters.AddWithValue("?", colmn_val2)
                    cmd2.Parameters.AddWithValue("?", maxindex)
                    cmd2.ExecuteNonQuery()
                Next

            End If
        End While
        dr2.Close()
    End Sub
    Private Sub condfor_configurabledev()
        Dim cmd3 As OleDbCommand
        Dim maxindex, na As Integer
        Dim interfaceinfo, devicetype, no_it As String
        Dim int As String()
        Dim colmn_valu As String = ""
        Dim str_int As String = ""
        ' Scans exactly ten entries of interfaces_selected, and each one is expected in the form
        ' slot#count-type.
        For index As Integer = 0 To 9
            interfaceinfo = interfaces_selected(index)
            ' Example: "1/0#4-ge" gives no_it "1/0", na 4 and type "ge", which make rows ge-1/0/0
            ' to ge-1/0/3. An entry without "#" or "-" is skipped.
            int = Split(interfaceinfo, "#")
            If UBound(int) > 0 Then
                no_it = Trim(int(0)) 'no_int
                int = Split(int(1), "-")
                If UBound(int) > 0 Then
                    ' The count is converted to an Integer on assignment. Text that is not a
                    ' number raises an error that is not caught in this method.
                    na = Trim(int(0)) 'int_name
                    devicetype = Trim(int(1)) 'int_type 
                    ' A type not listed here leaves colmn_valu with the previous entry's category,
                    ' or empty for the first entry.
                    If devicetype = "se" Then
                        colmn_valu = "Serial"
                    ElseIf devicetype = "ge" Or devicetype = "fe" Or devicetype = "Ethernet" Or devicetype = "xe" Then
                        colmn_valu = "Ethernet"
                    ElseIf devicetype = "so" Then
                        colmn_valu = "Sonet"
                    ElseIf devicetype = "t1" Or devicetype = "ct1" Then
                        colmn_valu = "T1"
                    ElseIf devicetype = "t3" Then
                        colmn_valu = "T3"
                    ElseIf devicetype = "e1" Or devicetype = "ce1" Then
                        colmn_valu = "E1"
                    End If

                    ' Read once per entry, so each entry's ports follow the rows already inserted.
                    maxindex = fetch_maxindex()
                    ' Both model groups name ports the same way. A model in neither group gets no
                    ' rows for this entry.
                    If (drag_device_cat = "J2320" Or drag_device_cat = "J2350" Or drag_device_cat = "J4350" Or drag_device_cat = "J6350" Or drag_device_cat = "SRX210" Or drag_device_cat = "SRX220" Or drag_device_cat = "SRX240" Or drag_device_cat = "SRX550" Or drag_device_cat = "SRX650") Then

                        For j = 0 To na - 1
                            str_int = devicetype & "-" & no_it & "/" & j
                            maxindex = maxindex + 1
                            cmd3 = New OleDbCommand("INSERT into IP_Info(mediatype,hostname,media_cat,Srno) values(?, ?, ?, ?)", con)
                            cmd3.Parameters.AddWithValue("?", str_int)
                            cmd3.Parameters.AddWithValue("?", If(devicenet, ""))
                            cmd3.Parameters.AddWithValue("?", colmn_valu)
                            cmd3.Parameters.AddWithValue("?", maxindex)
                            cmd3.ExecuteNonQuery()
                        Next

                    ElseIf (drag_device_cat = "M7i" Or drag_device_cat = "M10i") Then

                        For j = 0 To na - 1
                            str_int = devicetype & "-" & no_it & "/" & j
                            maxindex = maxindex + 1
                            cmd3 = New OleDbCommand("INSERT into IP_Info(mediatype,hostname,media_cat,Srno) values(?, ?, ?, ?)", con)
                            cmd3.Parameters.AddWithValue("?", str_int)
                            cmd3.Parameters.AddWithValue("?", If(devicenet, ""))
                            cmd3.Parameters.AddWithValue("?", colmn_valu)
                            cmd3.Parameters.AddWithValue("?", maxindex)
                            cmd3.ExecuteNonQuery()
                        Next
                    End If
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Returns the number as text, and callers assign it to Integer variables, which converts it
    ''' back.
    ''' </summary>
    Private Function fetch_maxindex() As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim maxid As Integer
        Try
            ' Rows with Srno 0 are ignored. MAX over no rows returns one NULL row, which the
            ' DBNull check below turns into 0.
            cmd = New OleDbCommand("select max(Srno) from IP_Info where Srno<>0", con)
            dr = cmd.ExecuteReader

            If dr.HasRows Then
                dr.Read()
                maxid = IIf(IsDBNull(dr(0)), 0, dr(0))
            Else
                maxid = 0
            End If
            dr.Close()

        Catch ex4 As Exception
            MessageBox.Show(ex4.Message)
        End Try
        Return CStr(maxid)
    End Function

    ''' <summary>
    ''' Adds the fixed Ethernet ports of known switch models with ipadd and maskadd set to 'NA',
    ''' then records a MAC address for the host.
    ''' </summary>
    Private Sub portsadd_ip(ByVal host_name As String)

        Dim int As Integer
        Dim cmd3 As OleDbCommand
        Dim maxindex As Integer
        Dim str_int, macid As String
        Dim i As Integer
        ' EX2200 models get four ports ge-0/1/0 to ge-0/1/3, then sixteen ports ge-0/0/0 to
        ' ge-0/0/15. If the highest Srno is 40, these become 41 to 44 and then 45 to 60.
        If ipassign_dev = "EX2200-24T-4G" Or ipassign_dev = "EX2200-24P-4G" Then
            maxindex = fetch_maxindex()
            For j As Integer = 0 To 3
                str_int = "ge-0/1/" & j
                maxindex = maxindex + 1
                cmd3 = New OleDbCommand("INSERT INTO IP_Info (mediatype,ipadd,maskadd,hostname,media_cat,Srno) VALUES (?,'NA','NA',?, 'Ethernet',?)", con)
                cmd3.Parameters.AddWithValue("?", str_int)
                cmd3.Parameters.AddWithValue("?", If(host_name, ""))
                cmd3.Parameters.AddWithValue("?", maxindex)
                cmd3.ExecuteNonQuery()
            Next
            For j As Integer = 0 To 15
                str_int = "ge-0/0/" & j
                maxindex = maxindex + 1
                cmd3 = New OleDbCommand("INSERT INTO IP_Info (mediatype,ipadd,maskadd,hostname,media_cat,Srno) VALUES (?,'NA','NA',?, 'Ethernet',?)", con)
                cmd3.Parameters.AddWithValue("?", str_int)
                cmd3.Parameters.AddWithValue("?", If(host_name, ""))
                cmd3.Parameters.AddWithValue("?", maxindex)
                cmd3.ExecuteNonQuery()
            Next

        ElseIf ipassign_dev = "EX3200-24T" Or ipassign_dev = "EX3200-24P" Then
            maxindex = fetch_maxindex()
            For j As Integer = 0 To 15
                str_int = "ge-0/0/" & j
                maxindex = maxindex + 1
                cmd3 = New OleDbCommand("INSERT INTO IP_Info (mediatype,ipadd,maskadd,hostname,media_cat,Srno) VALUES (?,'NA','NA',?, 'Ethernet',?)", con)
                cmd3.Parameters.AddWithValue("?", str_int)
                cmd3.Parameters.AddWithValue("?", If(host_name, ""))
                cmd3.Parameters.AddWithValue("?", maxindex)
                cmd3.ExecuteNonQuery()
            Next

        ElseIf ipassign_dev = "EX8200-48T" Or ipassign_dev = "EX8200-48T-ES" Or ipassign_dev = "EX8200-48F" Or ipassign_dev = "EX8200-48F-ES" Or ipassign_dev = "EX8200-48PL" Or ipassign_dev = "EX8200-48TL" Then
            maxindex = fetch_maxindex()
            For j As Integer = 0 To 15
                str_int = "ge-0/0/" & j
                maxindex = maxindex + 1
                cmd3 = New OleDbCommand("INSERT INTO IP_Info (mediatype,ipadd,maskadd,hostname,media_cat,Srno) VALUES (?,'NA','NA',?, 'Ethernet',?)", con)
                cmd3.Parameters.AddWithValue("?", str_int)
                cmd3.Parameters.AddWithValue("?", If(host_name, ""))
                cmd3.Parameters.AddWithValue("?", maxindex)
                cmd3.ExecuteNonQuery()
            Next
        End If

        ' Runs for every call, even for a model listed in none of the branches. The suffix from
        ' CreateMacAddr is appended to a fixed prefix.
        macid = "00A0.c914."
        macid = macid & CreateMacAddr()
        cmd3 = New OleDbCommand("insert into switch_macaddr(mac_addr,dev_name) values(?, ?)", con)
        cmd3.Parameters.AddWithValue("?", macid)
        cmd3.Parameters.AddWithValue("?", If(host_name, ""))
        cmd3.ExecuteNonQuery()
    End Sub
    Private Sub insert_devicenamestable()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        ' Scans all models for the one named by seldev and records its name in ipassign_dev, which
        ' portsadd_ip uses.
        cmd = New OleDbCommand("select device_id,device_name,device_model from Device_Models", con)
        dr = cmd.ExecuteReader
        Dim dev_id As Integer
        While dr.Read
            If dr(2) = seldev Then
                ipassign_dev = dr(2)
                dev_id = dr(0)
                Exit While
            End If
        End While
        ' With no match, dev_id stays 0 and ipassign_dev keeps its earlier value, yet the hostname
        ' row is still inserted.
        dr.Close()
        cmd = New OleDbCommand("insert into hostnames (hostname,devtempid) values(?, ?)", con)
        cmd.Parameters.AddWithValue("?", If(devicenet, ""))
        cmd.Parameters.AddWithValue("?", dev_id)
        cmd.ExecuteNonQuery()
    End Sub
    Private Sub condfor_selected_device_interface()
        Dim cmd6 As OleDbCommand
        Dim dr6 As OleDbDataReader
        Dim free_int As String = ""
        Dim m, x, y, i As Integer
        Dim flag2 As Boolean
        Dim intform As New frminterfaces
        ' Hit-tests the click against each placed device. useddev(0,m) and useddev(1,m) hold an
        ' icon's corner, and the icon is treated as a 30 by 30 box.
        x = localmouseposition.X
        y = localmouseposition.Y
        For m = 0 To dv - 1
            If x >= useddev(0, m) And x <= useddev(0, m) + 30 And y >= useddev(1, m) And y <= useddev(1, m) + 30 Then
                int_cat = seldev
                ' Maps the selected media name to the category stored in media_cat.
                If int_cat = "Gigabit Ethernet" Or int_cat = "Fast Ethernet" Then
                    int_cat = "Ethernet"
                End If
                pre_dev_num = m
                ' The new connection line ends at the middle of the icon's right edge, 30 across
                ' and 15 down from its corner.
                x = useddev(0, m) + 30
                y = useddev(1, m) + 15
                ' useddev(3,m) is the device's hostname, which becomes both condev and fromdevice.
                condev = useddev(3, m)
                fromdevice = useddev(3, m)
                ' Lists the device's unconnected interfaces of the chosen category into the dialog
                ' before it is shown.
                cmd6 = New OleDbCommand("select * from IP_Info where hostname = ? and connected = false and media_cat = ? and todevice <> 'NA' ", con)
                cmd6.Parameters.AddWithValue("?", If(useddev(3, m), ""))
                cmd6.Parameters.AddWithValue("?", If(int_cat, ""))
                dr6 = cmd6.ExecuteReader
                i = 0
                While dr6.Read()
                    i = i + 1
                    free_int = dr6(0)
                    intform.lstFreeInterfaces.Items.Add(dr6(0))
                End While
                dr6.Close()
                flag2 = False
                ' With no matching interfaces the dialog is never shown, and the method repaints
                ' and returns.
                If i = 0 Then
                    MsgBox("There are no free interfaces" & " " & "for this device", MsgBoxStyle.Critical)
                    intform.Dispose()
                    booldoinvoke = False
                    picnetwork.Invalidate()
                    picnetwork.Refresh()
                    Exit Sub
                End If
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
                intform.ShowDialog()
                intform.Dispose()
                ' If concancel is set after the dialog closes, it is reset and no line is drawn.
                If concancel = True Then
                    booldoinvoke = False
                    picnetwork.Invalidate()
                    picnetwork.Refresh()
                    concancel = False
                    Exit Sub
                End If
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
                linex = localmouseposition.X
                liney = localmouseposition.Y
                ' create_linecontrol comes before Line1(ln) is set. The line runs from the click
                ' point to the icon edge, and ln then advances to the next free slot.
                create_linecontrol()
                Line1(ln).X1 = linex
                Line1(ln).Y1 = liney
                Line1(ln).X2 = x
                Line1(ln).Y2 = y
                ln = ln + 1
                conmove = True
                ' Only the first icon that contains the click is handled.
                Exit For
            End If
        Next
        intform.Dispose()
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub

    ''' <summary>
    ''' Returns True only when the drop point falls strictly inside a 40 by 40 box around a placed
    ''' icon and seldev names a device rather than a media type. Otherwise it returns False.
    ''' </summary>
    Private Function condfor_picdragdrop(ByVal xcord As Integer, ByVal ycord As Integer) As Boolean
        ' This loop runs to dv inclusive, while the click test above stops at dv - 1.
        For j As Integer = 0 To dv

            ' Slots whose coordinates are empty strings are skipped.
            If useddev(0, j) <> "" And useddev(1, j) <> "" Then

                If seldev <> "" Then

                    If xcord > useddev(0, j) And xcord < useddev(0, j) + 40 And ycord > useddev(1, j) And ycord < useddev(1, j) + 40 Then
                        ' Example: with seldev "Serial" the drop is never accepted, so the result
                        ' stays False and the cursor is left as it is.
                        If seldev <> "Serial" And seldev <> "Gigabit Ethernet" And seldev <> "T1" And seldev <> "E1" And seldev <> "Fast Ethernet" And seldev <> "T3" And seldev <> "Ethernet" And seldev <> "Sonet" Then
                            picnetwork.Cursor = Cursors.Default
                            condfor_picdragdrop = True
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
    End Function


End Class
