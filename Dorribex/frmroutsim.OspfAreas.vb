' Keeps per-device OSPF configuration rows (areas, area interfaces, neighbors, virtual links) and
' policy "then" actions in the *_temp tables, and builds command-completion help text into
' cmd_status. Every database method first turns system_device into a dev_num through dev_names,
' then works on the shared connection con; new rows get an index of the table-wide maximum plus
' one. The methods depend on call order: an area row must exist before insert_ospf_interfaces can
' find its area_index, and an interface row must exist before insert_ospf_neighbors can find its
' ospf_index to use as the neighbor's ref. Each method that changes rows sets config_modified. The
' help methods share mode, Hlp_CmdMid, cmd_help and cmd_status with the rest of the form.
Imports System.Data.OleDb
Imports AxAcroPDFLib
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the action for one policy term on the current device: all earlier rows for that
    ''' policy, term and device are deleted first, so at most one row per term and device remains.
    ''' </summary>
    Private Sub add_then_action(ByVal strPolicy As String, ByVal strTerm As String, ByVal strAction As String)
        Dim intAction_Ind As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intDevNum As Integer
        ' Assumes system_device names an existing device; if no row matches, Read returns False
        ' and rdr(0) raises an exception.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rdr = cmd.ExecuteReader
        rdr.Read()
        intDevNum = rdr(0)
        rdr.Close()
        cmd = New OleDbCommand("DELETE * from then_actions_temp where policy_name = ? and term_name = ? and dev_num = " & intDevNum, con)
        cmd.Parameters.AddWithValue("@policy_name", If(strPolicy, ""))
        cmd.Parameters.AddWithValue("@term_name", If(strTerm, ""))
        cmd.ExecuteNonQuery()
        ' The maximum is taken over the whole table, not per device, so indexes are unique across
        ' all devices; on an empty table MAX returns NULL, which becomes 0 and then index 1.
        cmd = New OleDbCommand("select max(actions_index) from then_actions_temp ", con)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            rdr.Read()
            intAction_Ind = IIf(IsDBNull(rdr(0)), 0, rdr(0))
        End If
        rdr.Close()
        intAction_Ind = intAction_Ind + 1

        cmd = New OleDbCommand("INSERT INTO then_actions_temp (actions_index,policy_name,term_name,flowcontrol_action,dev_num) VALUES " & _
        "(" & intAction_Ind & ", ?, ?, ?," & intDevNum & ")", con)
        cmd.Parameters.AddWithValue("@policy_name", If(strPolicy, ""))
        cmd.Parameters.AddWithValue("@term_name", If(strTerm, ""))
        cmd.Parameters.AddWithValue("@flowcontrol_action", If(strAction, ""))
        cmd.ExecuteNonQuery()
        ' Marks the working configuration as changed.
        config_modified = True
    End Sub

    ''' <summary>
    ''' Adds an area number to the current device once; a second call with the same number and
    ''' device returns early and leaves config_modified untouched.
    ''' </summary>
    Public Sub insert_area_number(ByVal intAreaId As Integer)
        Dim intArea_ind As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intDevNum As Integer
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rdr = cmd.ExecuteReader
        rdr.Read()
        intDevNum = rdr(0)
        rdr.Close()
        cmd = New OleDbCommand("select * from area_temp where area_num = " & intAreaId & " and dev_num  = " & intDevNum, con)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            rdr.Close()
            Exit Sub
        End If
        rdr.Close()
        ' Example: existing area_index values 1, 2 and 5 give MAX 5, so the new row gets 6
        ' whichever device owns it.
        cmd = New OleDbCommand("select max(area_index) from area_temp", con)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            rdr.Read()
            intArea_ind = IIf(IsDBNull(rdr(0)), 0, rdr(0))
        End If
        rdr.Close()
        intArea_ind = intArea_ind + 1
        cmd = New OleDbCommand("INSERT INTO area_temp (area_index,area_num,dev_num) VALUES " & _
        "(" & intArea_ind & ", " & intAreaId & "," & intDevNum & ")", con)
        cmd.ExecuteNonQuery()
        config_modified = True
    End Sub
    ''' <summary>
    ''' Puts an interface into an area on the current device, moves it out of any other area it was
    ''' in, sets its protocol tag, and recomputes the backbone flags of the device's areas.
    ''' </summary>
    Public Sub insert_ospf_interfaces(ByVal intAreaId As Integer, ByVal strIFace As String)
        Dim intOSPF_ind As Integer
        Dim intDevNum As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intAreaInd As Integer
        Dim strIntProt As String
        strIntProt = ""
        ' commands(1) holds the protocol keyword: "OSPF" tags the interface "o", "OSPF3" tags it
        ' "ospf3", anything else leaves the tag empty.
        If UCase(commands(1)) = "OSPF" Then
            strIntProt = "o"
        ElseIf UCase(commands(1)) = "OSPF3" Then
            strIntProt = "ospf3"
        End If
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rdr = cmd.ExecuteReader
        rdr.Read()
        intDevNum = rdr(0)
        rdr.Close()
        ' If the area has no row for this device, intAreaInd stays 0 and the interface is stored
        ' with ref 0.
        cmd = New OleDbCommand("select area_index from area_temp where area_num = " & intAreaId & " and dev_num  = " & intDevNum, con)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            rdr.Read()
            intAreaInd = rdr(0)
        End If
        rdr.Close()
        cmd = New OleDbCommand("select * from ospf_interfaces_temp where interface_name = ? and ref  = " & intAreaInd, con)
        cmd.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            ' The interface is already in this area, so only its protocol tag is checked against
            ' interface_details_pmt before returning.
            checkfor_ospfprotocolin_interfacetable(intDevNum, strIFace, strIntProt)
            rdr.Close()
            Exit Sub
        End If
        rdr.Close()
        ' Finds the interface's row in another area of the same device through the area_index to
        ' ref join; only the first row read is deleted.
        cmd = New OleDbCommand("SELECT ospf_interfaces_temp.ospf_index ,ospf_interfaces_temp.ref FROM area_temp INNER JOIN " & _
        "ospf_interfaces_temp ON area_temp.area_index = ospf_interfaces_temp.ref where ospf_interfaces_temp.interface_name = ? and " & _
        "area_temp.dev_num = " & intDevNum, con)
        cmd.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        rdr = cmd.ExecuteReader
        Dim intAreaPrevId As Integer
        If rdr.HasRows = True Then
            rdr.Read()
            intAreaPrevId = rdr(1)
            cmd = New OleDbCommand("DELETE * from ospf_interfaces_temp where ospf_index = " & rdr(0), con)
            cmd.ExecuteNonQuery()
        End If
        rdr.Close()
        ' After the move, the area the interface left has its own area_temp row deleted once no
        ' interface row still refers to it.
        cmd = New OleDbCommand("SELECT * FROM ospf_interfaces_temp where ref =  " & intAreaPrevId, con)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = False Then
            cmd = New OleDbCommand("DELETE * from area_temp where area_index = " & intAreaPrevId, con)
            cmd.ExecuteNonQuery()
        End If
        rdr.Close()

        cmd = New OleDbCommand("select max(ospf_index) from ospf_interfaces_temp", con)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            rdr.Read()
            intOSPF_ind = IIf(IsDBNull(rdr(0)), 0, rdr(0))
        End If
        rdr.Close()
        intOSPF_ind = intOSPF_ind + 1
        ' The first ? is bound to the interface name and the second to intDevNum, in the order the
        ' parameters are added, because OleDb binds by position.
        cmd = New OleDbCommand("INSERT INTO ospf_interfaces_temp (ospf_index,interface_name,ref,dev_num) VALUES " & _
        "(" & intOSPF_ind & ", ?," & intAreaInd & ", ?)", con)
        cmd.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        cmd.Parameters.AddWithValue("?", intDevNum)
        cmd.ExecuteNonQuery()
        ' The protocol tag is written even when empty, which clears any earlier tag on this
        ' interface.
        cmd = New OleDbCommand("UPDATE interface_details_temp SET interface_protocol = ? where interface_name = ? and dev_num = " & intDevNum, con)
        cmd.Parameters.AddWithValue("@interface_protocol", If(strIntProt, ""))
        cmd.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        cmd.ExecuteNonQuery()

        ' An area 0 row on this device decides the branch: with it, every area number the device
        ' has is marked as connected to the backbone; without it, all the device's areas are
        ' marked unconnected.
        cmd = New OleDbCommand("select area_index from area_temp where dev_num = " & intDevNum & " and area_num = 0  ", con)
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Close()
            cmd = New OleDbCommand("select area_num from area_temp where dev_num = " & intDevNum & " ", con)
            rdr = cmd.ExecuteReader
            While rdr.Read()
                ' This update matches on area_num alone, so rows with the same area number on
                ' other devices are set to true as well.
                cmd = New OleDbCommand("UPDATE area_temp SET con_to_backbone = true where area_num = " & rdr(0), con)
                cmd.ExecuteNonQuery()
            End While
            rdr.Close()
        Else
            rdr.Close()
            cmd = New OleDbCommand("select area_num from area_temp where dev_num = " & intDevNum, con)
            rdr = cmd.ExecuteReader
            While rdr.Read()
                cmd = New OleDbCommand("UPDATE area_temp SET con_to_backbone = false where area_num = " & rdr(0) & " and dev_num = ?", con)
                cmd.Parameters.AddWithValue("?", intDevNum)
                cmd.ExecuteNonQuery()
            End While
            rdr.Close()
            ' Repeats the reset for the whole device in one statement after the per-area updates.
            cmd = New OleDbCommand("UPDATE area_temp SET con_to_backbone = false where dev_num = " & intDevNum, con)
            cmd.ExecuteNonQuery()
        End If
        rdr.Close()

        config_modified = True
    End Sub
    ''' <summary>
    ''' Writes the wanted protocol tag into interface_details_temp only when it differs from the tag
    ''' in interface_details_pmt; with no pmt row the stored tag counts as empty, so an empty wanted
    ''' tag causes no write.
    ''' </summary>
    Private Sub checkfor_ospfprotocolin_interfacetable(ByVal intdevnum As Integer, ByVal strIFace As String, ByVal strintprot As String)
        Dim cmd1 As OleDbCommand
        Dim rdr1 As OleDbDataReader
        Dim strOSPF_Int_Prot As String
        strOSPF_Int_Prot = ""
        cmd1 = New OleDbCommand("select interface_protocol from interface_details_pmt where interface_name=? and dev_num=" & intdevnum, con)
        cmd1.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        rdr1 = cmd1.ExecuteReader()
        If rdr1.HasRows = True Then
            rdr1.Read()
            strOSPF_Int_Prot = rdr1(0)
        End If
        rdr1.Close()
        ' Example: pmt holds "o" and strintprot is "o", so nothing is written; pmt "o" and
        ' strintprot "ospf3" updates the temp row.
        If strOSPF_Int_Prot = strintprot Then Exit Sub
        cmd1 = New OleDbCommand("UPDATE interface_details_temp SET interface_protocol = ? where interface_name = ? and dev_num = " & intdevnum, con)
        cmd1.Parameters.AddWithValue("@interface_protocol", If(strintprot, ""))
        cmd1.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        cmd1.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Adds a neighbor under an interface of a given area on the current device; the neighbor's ref
    ''' is the interface row's ospf_index, and a duplicate neighbor for the same ref is skipped.
    ''' </summary>
    Public Sub insert_ospf_neighbors(ByVal intAreaId As Integer, ByVal strIFace As String, ByVal strNeighbor As String)
        Dim intOSPF_ind As Integer
        Dim intDevNum As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        Dim intOSPF_Int_ind As Integer


        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rdr = cmd.ExecuteReader
        rdr.Read()
        intDevNum = rdr(0)
        rdr.Close()
        ' If the interface is not in that area on this device, intOSPF_Int_ind stays 0 and both
        ' the duplicate check and the insert use ref 0.
        cmd = New OleDbCommand("SELECT ospf_interfaces_temp.ospf_index FROM area_temp INNER JOIN " & _
        "ospf_interfaces_temp ON area_temp.area_index = ospf_interfaces_temp.ref where area_temp.area_num = " & intAreaId & " and " & _
        "area_temp.dev_num  = " & intDevNum & " and ospf_interfaces_temp.interface_name = ? ", con)
        cmd.Parameters.AddWithValue("@interface_name", If(strIFace, ""))
        rdr = cmd.ExecuteReader()

        If rdr.HasRows = True Then
            rdr.Read()
            intOSPF_Int_ind = rdr(0)
        End If
        rdr.Close()
        cmd = New OleDbCommand("select * from ospf_neighbors_temp where neighbor = ? and ref  = " & intOSPF_Int_ind, con)
        cmd.Parameters.AddWithValue("@neighbor", If(strNeighbor, ""))
        rdr = cmd.ExecuteReader()

        If rdr.HasRows = True Then
            rdr.Close()
            Exit Sub
        End If
        rdr.Close()
        cmd = New OleDbCommand("select max(ospf_index) from ospf_neighbors_temp", con)
        rdr = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            rdr.Read()
            intOSPF_ind = IIf(IsDBNull(rdr(0)), 0, rdr(0))
        End If
        rdr.Close()
        intOSPF_ind = intOSPF_ind + 1
        ' The first ? binds the neighbor string and the second binds intDevNum, in the order
        ' added.
        cmd = New OleDbCommand("INSERT INTO ospf_neighbors_temp (ospf_index,neighbor,ref,dev_num) VALUES " & _
        "(" & intOSPF_ind & ", ?," & intOSPF_Int_ind & ", ?)", con)
        cmd.Parameters.AddWithValue("@neighbor", If(strNeighbor, ""))
        cmd.Parameters.AddWithValue("?", intDevNum)
        cmd.ExecuteNonQuery()

        config_modified = True
    End Sub

    ''' <summary>
    ''' Sets the type of a non-backbone area on the current device and returns an error text only
    ''' for area 0; on success the result is never assigned, so the caller gets Nothing.
    ''' </summary>
    Private Function CreateStubArea(ByVal intAreaId As Integer, ByVal strAreaType As String) As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intDevId As Integer

        If intAreaId = 0 Then
            CreateStubArea = "Backbone area(Area 0) cannot be set as stub type"
            Exit Function
        End If

        cmd = New OleDbCommand("select dev_num from dev_names where dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            intDevId = rdr(0)
        End If
        rdr.Close()
        ' If the device name has no row, intDevId stays 0 and the update targets dev_num 0.
        cmd = New OleDbCommand("UPDATE area_temp SET area_type  = ? where area_num = " & intAreaId & " and dev_num = " & intDevId, con)
        cmd.Parameters.AddWithValue("@area_type", If(strAreaType, ""))
        cmd.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' Records or completes a virtual link through a transit area between this device and the
    ''' router that owns the interface address strDevId; it returns a message only when the area is
    ''' a stub, and Nothing on every other path.
    ''' </summary>
    Public Function CreateVirtualLink(ByVal intAreaId As Integer, ByVal strDevId As String) As String
        Dim strRouterName As String

        Dim intIndex, intIndex1 As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim rtrdevname As String
        strRouterName = ""
        rtrdevname = ""
        Dim flag As Boolean
        Dim strTempRtr As String

        ' Resolves the far router's name from its interface address; with no match strRouterName
        ' stays empty.
        cmd = New OleDbCommand("SELECT dev_names.dev_name FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num " & _
                " where interface_details_temp.interface_ip = ? ", con)
        cmd.Parameters.AddWithValue("@interface_ip", If(strDevId, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            strRouterName = rdr(0)
        End If
        rdr.Close()
        flag = True

        ' Area type is read for that area number on every device, so a "T" or "S" type set on any
        ' device rejects the link.
        cmd = New OleDbCommand("SELECT area_type FROM area_temp where area_num = " & intAreaId & " ", con)
        rdr = cmd.ExecuteReader
        While rdr.Read()
            If rdr(0) = "T" Or rdr(0) = "S" Then
                flag = False
                CreateVirtualLink = "Stub areas cannot act as transit areas"
                rdr.Close()
                Exit Function
            End If
        End While

        rdr.Close()
        If flag = True Then
            flag = False

            ' The local device must itself have the transit area; otherwise flag ends False and
            ' nothing else happens.
            cmd = New OleDbCommand("SELECT area_temp.area_num FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            rdr = cmd.ExecuteReader()
            While rdr.Read()
                If rdr(0) = intAreaId Then
                    flag = True
                    Exit While
                End If
            End While
            rdr.Close()
        End If
        If flag = True Then
            flag = False
            ' Rows for both ends are read and the first area 0 row found names rtrdevname, the end
            ' that is in the backbone; if neither end has area 0 the link is not recorded.
            cmd = New OleDbCommand("SELECT area_temp.area_num,dev_names.dev_name FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = " & _
            "dev_names.dev_num where dev_names.dev_name = ? or dev_names.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.Parameters.AddWithValue("@interface_ip", If(strDevId, ""))
            rdr = cmd.ExecuteReader()
            While rdr.Read()
                If rdr(0) = 0 Then
                    rtrdevname = rdr(1)
                    flag = True
                    Exit While
                End If
            End While
            rdr.Close()
        End If
        If flag = True Then

            ' gstrVLinkPair holds the first end's name followed by the other's; example: device A
            ' links to B and stores "AB", later device B links to A, finds "AB" as strRouterName &
            ' system_device, and completes the link.
            For intIndex = 0 To UBound(gstrVLinkPair)
                If gstrVLinkPair(intIndex) = strRouterName & system_device Then

                    flag = False
                    strTempRtr = system_device
                    ' strTempRtr becomes the end other than the backbone one: the far router when
                    ' this device has area 0, otherwise this device.
                    If rtrdevname = system_device Then strTempRtr = strRouterName
                    ' All areas of the non-backbone end are marked connected to the backbone,
                    ' first by device and then by every area number it has.
                    cmd = New OleDbCommand("UPDATE area_temp SET  con_to_backbone  = true where dev_num = " & _
                        "(SELECT dev_num FROM dev_names where dev_name = ?)", con)
                    cmd.Parameters.AddWithValue("@dev_name", If(strTempRtr, ""))
                    cmd.ExecuteNonQuery()
                    cmd = New OleDbCommand("SELECT area_temp.area_num FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = dev_names.dev_num " & _
                    "where dev_names.dev_name = ? ", con)
                    cmd.Parameters.AddWithValue("@dev_name", If(strTempRtr, ""))

                    rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        cmd = New OleDbCommand("UPDATE area_temp SET con_to_backbone = true where area_num = " & rdr(0), con)
                        cmd.ExecuteNonQuery()
                    End While
                    rdr.Close()
                    ' Shift later entries down one slot to close the gap, then drop the last slot;
                    ' a one-element array is not shrunk, its only slot is emptied instead.
                    For intIndex1 = intIndex To UBound(gstrVLinkPair) - 1
                        gstrVLinkPair(intIndex1) = gstrVLinkPair(intIndex1 + 1)
                    Next

                    If UBound(gstrVLinkPair) > 0 Then
                        ReDim Preserve gstrVLinkPair(UBound(gstrVLinkPair) - 1)
                    Else
                        gstrVLinkPair(0) = ""
                    End If

                    Exit For
                End If
            Next

            'Add the virtual link in this router( Get this str device name).
            If flag = True Then
                ' An empty last slot, left by the single-element case of the removal above or by
                ' an empty array, is reused instead of growing the array.
                If gstrVLinkPair(UBound(gstrVLinkPair)) <> "" Then
                    ReDim Preserve gstrVLinkPair(UBound(gstrVLinkPair) + 1)
                    gstrVLinkPair(UBound(gstrVLinkPair)) = system_device & strRouterName
                Else
                    gstrVLinkPair(UBound(gstrVLinkPair)) = system_device & strRouterName
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Builds the list of available commands into cmd_status: device commands of mode "om" in
    ''' operational mode, otherwise every config-mode command.
    ''' </summary>
    Private Sub Help_CmdLinePrompt()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim cmd_help As String
        Dim strCommand As String
        cmd_help = vbCrLf & "Possible completions:"
        If mode = "om" Then
            cmd = New OleDbCommand("SELECT * from commands1 where commandmode = 'om' and ref=" & dev_used_ind & " ORDER BY command  ", con)
            rdr = cmd.ExecuteReader
            While rdr.Read()
                ' Pads each command to column 14; example: a 9-character command gets 5 spaces
                ' before its description.
                cmd_help = cmd_help & vbCrLf & rdr("command") & Space(14 - Len(rdr("command"))) & IIf(IsDBNull(rdr("command_desc")) = True, "", rdr("command_desc"))
                strCommand = rdr("command")
            End While
            rdr.Close()
        Else
            cmd = New OleDbCommand("SELECT * from configmode_cmds1 ORDER BY command ", con)
            rdr = cmd.ExecuteReader()
            Dim str1 As String
            While rdr.Read()
                str1 = IIf(IsDBNull(rdr("command_desc")) = True, "", rdr("command_desc"))
                ' Only descriptions of at least 93 characters are wrapped: example, 100 characters
                ' become the first 80, a line break, 13 spaces, then characters 81 to 100; those
                ' of 81 to 92 stay on one line.
                If Len(str1) >= 81 + 12 Then
                    str1 = Mid(str1, 1, 80)
                    Dim str2 As String
                    str2 = Mid(rdr("command_desc"), 81)
                    str1 = str1 & vbCrLf & Space(13) & str2
                End If
                cmd_help = cmd_help & vbCrLf & rdr("command") & Space(14 - Len(rdr("command"))) & str1
            End While
            rdr.Close()
        End If
        cmd_status = cmd_help
        ' When no row was added the text is still just the header, so a "Commands Not Available"
        ' line is appended.
        If cmd_status = vbCrLf & "Possible completions:" Then
            cmd_status = cmd_status & vbCrLf & "Commands Not Available"
        End If
    End Sub

    ''' <summary>
    ''' Lists config-mode completions for a first word and returns False when nothing was listed,
    ''' leaving the not-available text in cmd_status.
    ''' </summary>
    Private Function Help_Conf_FirstLevel(ByVal config_cmd As String) As Boolean
        Dim Conf_bool As Boolean
        Conf_bool = True
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim cmd_help As String
        cmd_help = vbCrLf & "Possible completions:"
        ' Appending % makes the LIKE a prefix match; example: "se" matches every command that
        ' starts with "se".
        config_cmd = config_cmd & "%"
        ' With Hlp_CmdMid set, only the matching config-mode commands are listed; otherwise any
        ' match makes it list all of the device's "cm" commands from commands1.
        If Hlp_CmdMid = True Then
            cmd = New OleDbCommand("SELECT * from configmode_cmds1 where command like ? ", con)
            cmd.Parameters.AddWithValue("@command", config_cmd)
            rdr = cmd.ExecuteReader
            While rdr.Read()
                cmd_help = cmd_help & vbCrLf & rdr("command")
                cmd_help = cmd_help & Space(40 - Len(rdr("command"))) & IIf(IsDBNull(rdr("command_desc")) = True, "", rdr("command_desc"))
            End While
            rdr.Close()
        Else
            cmd = New OleDbCommand("SELECT * from configmode_cmds1 where command like ? ", con)
            cmd.Parameters.AddWithValue("@command", config_cmd)
            rdr = cmd.ExecuteReader
            If rdr.HasRows = True Then
                rdr.Close()
                cmd = New OleDbCommand("SELECT * From commands1 WHERE commandmode = 'cm' and ref=" & dev_used_ind & " order by command", con)
                rdr = cmd.ExecuteReader
                While rdr.Read()
                    cmd_help = cmd_help & vbCrLf & rdr("command")
                    cmd_help = cmd_help & Space(40 - Len(rdr("command"))) & IIf(IsDBNull(rdr("command_desc")) = True, "", rdr("command_desc"))
                End While
                rdr.Close()
            End If

        End If
        cmd_status = cmd_help
        ' False tells help_CmdComplete to stop without further help.
        If cmd_status = vbCrLf & "Possible completions:" Then
            Conf_bool = False
            cmd_status = cmd_status & vbCrLf & "Commands Not Available"
        End If
        Help_Conf_FirstLevel = Conf_bool
    End Function

    ''' <summary>
    ''' Resets the parsed command words, normalises the typed line, and chooses between first-level
    ''' config help and help for the rest of the command.
    ''' </summary>
    Private Sub help_CmdComplete(ByVal cmd_typed_banner As String, ByVal cmd_typed As String)
        Dim intIndex As Integer
        Dim cmd_split() As String
        cmd_help = vbCrLf & "Possible completions:"
        Dim strSpace As String
        strSpace = Space(40 - Len("carriage return")) & "Press Enter"
        cmd_response = ""

        ' commands(0) to commands(9) are cleared so words from an earlier command cannot carry
        ' over.
        For intIndex = 0 To 9
            commands(intIndex) = ""
        Next
        If mode = "om" Then
            ' With "omcmd " in front, split index 1 is the first word the user typed, so
            ' cmd_split(1) below exists even for a one-word operational command.
            cmd_typed_banner = "omcmd " & cmd_typed_banner
        End If

        ' A single quote is doubled and a [ is replaced by two quotes.
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''")
        cmd_typed_banner = Replace(cmd_typed_banner, "[", "''")

        cmd_typed_split = Split(cmd_typed_banner, " ")
        cmd_split = Split(cmd_typed_banner, " ")
        If mode = "cm" Then
            ' In config mode a line with no space gets first-level help; if that found commands,
            ' the one-word check below calls it again and exits.
            If InStr(cmd_typed, " ") = 0 Then
                Hlp_CmdMid = False
                If Help_Conf_FirstLevel(cmd_typed) = False Then Exit Sub
            End If
            ' With a single word, this returns before cmd_split(1) is indexed.
            If UBound(cmd_typed_split) = 0 Then
                Hlp_CmdMid = False
                Help_Conf_FirstLevel(cmd_typed_split(0))
                Exit Sub
            End If
        End If
        ' cmd_status is then taken from cmd_help as it stands after this call.
        check_help_commandinfirstlevel(cmd_split(1), cmd_typed)
        cmd_status = cmd_help
        If cmd_status = vbCrLf & "Possible completions:" Then
            cmd_status = cmd_status & vbCrLf & "Commands Not Available"
        End If
    End Sub
End Class
