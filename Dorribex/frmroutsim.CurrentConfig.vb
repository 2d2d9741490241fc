' Builds and edits a simulated router configuration for the current device, system_device. It
' checks typed command words against a command table, rewrites a value in a nested text
' configuration held in a temp file, and stores policy, group and match-condition rows in database
' tables keyed by the device number. config_modify_exception_cmds fills the shared cmds_show array
' with the Begin lines along the path it walks and the line it sets. create_current_config or
' create_current_config1 later turns that array into one brace-nested statement in
' config_stmt.txt. Each add_ method first looks up dev_num in dev_names, writes through the shared
' connection con, and sets config_modified.
Imports System.Data.OleDb


Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Turns the cmds_show entries from index 1 up into one brace-nested statement, dropping
    ''' repeated entries, and overwrites config_stmt.txt with it. Entries nest in array order, each
    ''' one level deeper than the one before it.
    ''' </summary>
    Public Sub create_current_config()
        Dim current_config As String
        Dim cmds_show_braces() As String
        Dim ctrl_dup As Boolean
        Dim indent_lines As Integer
        Dim temp As Integer
        Dim cfg_stmt As Integer
        cfg_stmt = FreeFile()
        ctrl_dup = False
        ' cmds_show_braces always keeps one empty slot at its end. Each new item goes into that
        ' slot and the array then grows by one, so UBound is one past the last real item.
        ReDim cmds_show_braces(0)
        If UBound(cmds_show) > 0 Then
            For indent_lines = 1 To UBound(cmds_show)
                ' A case-insensitive replace removes the Begin/End block markers left by
                ' config_modify_exception_cmds, leaving only path words or "key = value" text.
                ' cmds_show itself is changed in place.
                cmds_show(indent_lines) = Replace(cmds_show(indent_lines), "Begin", "", 1, -1, CompareMethod.Text)
                cmds_show(indent_lines) = Replace(cmds_show(indent_lines), "End", "", 1, -1, CompareMethod.Text)
                cmds_show(indent_lines) = Trim(cmds_show(indent_lines))
            Next
            ' Because the first entry is seeded here, the loop below sees it as a duplicate and
            ' does not add it a second time.
            cmds_show_braces(UBound(cmds_show_braces)) = cmds_show(1)
            ReDim Preserve cmds_show_braces(UBound(cmds_show_braces) + 1)
        End If
        For indent_lines = 1 To UBound(cmds_show)
            ctrl_dup = False
            ' Compares only against real items, leaving out the trailing empty slot. Any
            ' "description = description" entry is also dropped.
            For temp = 0 To UBound(cmds_show_braces) - 1
                If cmds_show(indent_lines) = cmds_show_braces(temp) Then
                    ctrl_dup = True
                    Exit For
                Else
                    If cmds_show(indent_lines) = "description = description" Then
                        ctrl_dup = True
                        Exit For
                    End If
                End If

            Next
            If ctrl_dup = False Then
                cmds_show_braces(UBound(cmds_show_braces)) = cmds_show(indent_lines)
                ReDim Preserve cmds_show_braces(UBound(cmds_show_braces) + 1)
            End If

        Next
        ' With no entries this is Nothing, and the written file holds only ";".
        current_config = cmds_show_braces(0)
        Dim ctrl_open_br As Integer
        ctrl_open_br = 0
        ' Every item after the first opens a brace on the line before it and is indented four
        ' spaces per level. Example: protocols, bgp, "hold-time = up 30, down 90" become
        ' "protocols {", "    bgp {", "        hold-time = up 30, down 90;", then "    }" and "}".
        For indent_lines = 1 To UBound(cmds_show_braces) - 1
            current_config = current_config & " {" & vbCrLf & Space(indent_lines * 4) & cmds_show_braces(indent_lines)
            ctrl_open_br = ctrl_open_br + 1
        Next
        current_config = current_config & ";"
        ' Closes the braces innermost first, with the indent shrinking by four spaces each time
        ' down to column 0.
        For indent_lines = 1 To ctrl_open_br
            current_config = current_config & vbCrLf & Space((ctrl_open_br - indent_lines) * 4) & "}"
        Next
        ' OpenMode.Output truncates any existing file, so only the latest statement is kept.
        FileOpen(cfg_stmt, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(cfg_stmt, current_config)
        FileClose(cfg_stmt)
    End Sub

    ''' <summary>
    ''' Produces the same layout as create_current_config but keeps duplicates. It reads index 1
    ''' without a guard, so cmds_show must hold at least one entry. A single entry produces just
    ''' that entry followed by ";".
    ''' </summary>
    Public Sub create_current_config1()
        Dim current_config As String
        Dim ctrl_open_br As Integer
        Dim indent_lines As Integer
        Dim cfg_stmt As Integer
        cfg_stmt = FreeFile()

        For indent_lines = 1 To UBound(cmds_show)
            cmds_show(indent_lines) = Replace(cmds_show(indent_lines), "Begin", "", 1, -1, CompareMethod.Text)
            cmds_show(indent_lines) = Replace(cmds_show(indent_lines), "End", "", 1, -1, CompareMethod.Text)
            cmds_show(indent_lines) = Trim(cmds_show(indent_lines))
        Next
        current_config = cmds_show(1)
        ctrl_open_br = 0
        ' Opens a level for every entry except the first and the last. When the loop ends,
        ' indent_lines holds UBound(cmds_show), or 2 if the loop never ran, and that value sets
        ' the last entry's indent.
        For indent_lines = 2 To UBound(cmds_show) - 1
            current_config = current_config & " {" & vbCrLf & Space((indent_lines - 1) * 4) & cmds_show(indent_lines)
            ctrl_open_br = ctrl_open_br + 1
        Next
        If UBound(cmds_show) > 1 Then
            ' Example: with UBound 3 the loop runs only for pass 2, so ctrl_open_br = 1, and the
            ' last entry is indented (3 - 1) * 4 = 8 spaces.
            current_config = current_config & " {" & vbCrLf & Space((indent_lines - 1) * 4) & cmds_show(UBound(cmds_show))
        End If
        current_config = current_config & ";"
        ' Closes the levels opened in the loop, from ctrl_open_br * 4 spaces down to 4. The brace
        ' opened for the last entry is closed at column 0 below.
        For indent_lines = 0 To ctrl_open_br - 1
            current_config = current_config & vbCrLf & Space((ctrl_open_br - indent_lines) * 4) & "}"
        Next
        If UBound(cmds_show) > 1 Then
            current_config = current_config & vbCrLf & "}"
        End If
        FileOpen(cfg_stmt, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(cfg_stmt, current_config)
        FileClose(cfg_stmt)
    End Sub

    ''' <summary>
    ''' Checks the first word typed in configuration mode. It returns True for an empty word, or for
    ''' a word that prefix-matches exactly one command, whose full name then goes into commands(0).
    ''' "yes" and "no" only set cmd_status. Those, bad characters, ambiguous words and unknown words
    ''' all return the Function default, False.
    ''' </summary>
    Function configmode_topcheck(ByVal top_cmd As String) As Boolean
        Dim open_cfg As System.Data.OleDb.OleDbDataReader
        Dim cmds As System.Data.OleDb.OleDbCommand
        Dim ascii_value As Integer
        Dim ctrlas As Integer
        Dim next_letter As String
        Dim match_found As Boolean

        Dim tp As Integer

        ' cmd_status is a field, so it is cleared first to keep a status from an earlier call from
        ' carrying over.
        cmd_status = ""

        If top_cmd = "" Then
            configmode_topcheck = True
        ElseIf top_cmd = "yes" Then
            cmd_status = "yes"
        ElseIf top_cmd = "no" Then
            cmd_status = "no"
        Else
            ctrlas = 0
            match_found = False
            next_letter = top_cmd
            ' Walks the word one character at a time, testing the leftmost character and then
            ' dropping it. Only ASCII digits (48-57), uppercase letters (65-90) and lowercase
            ' letters (97-122) pass, so a hyphen or a space fails the check at once.
            For tp = 1 To Len(top_cmd)
                ascii_value = Asc(Microsoft.VisualBasic.Left(next_letter, 1))
                If (ascii_value >= 48 And ascii_value <= 57) Or (ascii_value >= 65 And ascii_value <= 90) Or ((ascii_value >= 97 And ascii_value <= 122)) Then
                    match_found = True
                Else
                    match_found = False
                    Exit For
                End If
                next_letter = Microsoft.VisualBasic.Right(next_letter, Len(next_letter) - 1)
            Next

            If match_found = False Then
                configmode_topcheck = False
            Else
                match_found = False
                ' The added % makes the LIKE a prefix match, so "prot" matches every command that
                ' begins with prot. top_cmd is ByVal, so the caller's string is not changed.
                top_cmd = top_cmd + "%"
                cmds = New System.Data.OleDb.OleDbCommand("SELECT * From configmode_cmds1 WHERE command like '" + top_cmd + "' ", con)
                open_cfg = cmds.ExecuteReader()
                ctrlas = 0
                ' Only the count of matching rows is needed here. The reader is counted and
                ' closed, and the query is run again to fetch the single match's name.
                While open_cfg.Read()
                    ctrlas = ctrlas + 1
                End While
                open_cfg.Close()
                If ctrlas > 1 Then
                    ' With zero matches cmd_status stays empty and the function returns False.
                    cmd_status = "Ambigious Command"
                ElseIf ctrlas = 1 Then
                    cmds = New System.Data.OleDb.OleDbCommand("SELECT * From configmode_cmds1 WHERE command like '" + top_cmd + "' ", con)
                    open_cfg = cmds.ExecuteReader()
                    open_cfg.Read()
                    commands(0) = open_cfg.Item("command")
                    configmode_topcheck = True
                End If
                open_cfg.Close()
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets one value inside a block of jconfig_tmp.jcf, writes the edited copy to
    ''' jconfig_tmp1.jcf, and copies that copy back over the original. After the device's Begin
    ''' line, it follows nested Begin blocks whose combined path appears in search_string until the
    ''' path equals search_string. Inside that block it rewrites the line whose key equals
    ''' router_vble, or, if no such line exists, inserts a hold-time line before the block's End.
    ''' </summary>
    Private Sub config_modify_exception_cmds(ByVal cmd_typed As String, ByVal search_string As String, ByVal router_vble As String)
        Dim cfg_chk As String
        Dim line_input As String
        Dim open_file1, open_file2 As Integer
        Dim temp1 As String
        Dim cmd_stmt_br As Integer
        Dim last_cmd_stmt As String
        Dim temp_str() As String
        Dim wildcard_list() As String
        Dim next_temp As Integer
        Dim in_br As String
        Dim subs_val As Integer
        Dim ignore_words As Integer
        Dim match_str_found As Boolean
        last_cmd_stmt = ""
        ignore_words = 0
        open_file1 = FreeFile()

        FileOpen(open_file1, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        open_file2 = FreeFile()
        FileOpen(open_file2, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)

        ' For hold-time the values come from fixed positions counted from the end. Example: "set
        ' protocols bgp hold-time up 30 down 90" gives temp_str(UBound - 2) = "30" and
        ' temp_str(UBound) = "90".
        temp_str = Split(cmd_typed, " ")
        cfg_chk = system_device
        cfg_chk = "Begin " + cfg_chk
        While Not EOF(open_file1)
            line_input = LineInput(open_file1)
            ' This is an exact comparison with the untrimmed line. Lines before the device's Begin
            ' line are copied unchanged, and so is the whole file if that line never appears.
            If line_input = cfg_chk Then
                PrintLine(open_file2, line_input)

                'Main Loop:
                While Not EOF(open_file1)
                    line_input = LineInput(open_file1)
                    If InStr(line_input, "Begin") Then
                        ' The first word is the Begin marker and the rest are the block's name
                        ' words. A nested block adds its name to the path held in last_cmd_stmt,
                        ' so "protocols" becomes "protocols bgp".
                        wildcard_list = Split(Trim(line_input), " ")
                        If last_cmd_stmt = "" Then
                            in_br = wildcard_list(1)
                            For next_temp = 2 To UBound(wildcard_list)
                                in_br = in_br + " " + wildcard_list(next_temp)
                            Next
                        Else
                            in_br = last_cmd_stmt
                            For next_temp = 1 To UBound(wildcard_list)
                                in_br = in_br + " " + wildcard_list(next_temp)
                            Next
                        End If

                        match_str_found = False

                        ' A trailing space on both sides makes the match end on a word boundary,
                        ' so "bgp" does not match inside "bgpx".
                        If InStr(search_string & " ", in_br & " ") Then
                            match_str_found = True
                        End If

                        ' ignore_words counts how deep the scan is inside blocks off the search
                        ' path. While it is above zero, nested Begin lines are copied without
                        ' being matched, and each End line lowers it again.
                        If match_str_found = True And ignore_words = 0 Then
                            last_cmd_stmt = in_br
                            ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                            cmds_show(UBound(cmds_show)) = line_input
                            ' The exact test uses StrComp with text comparison, so case is
                            ' ignored. Only the full path enters the edit loop; a shorter matching
                            ' prefix only narrows last_cmd_stmt, and its Begin line is copied.
                            If StrComp(search_string, in_br, CompareMethod.Text) = 0 Then
                                PrintLine(open_file2, line_input)
                                ' cmd_stmt_br tracks blocks nested inside the target, so only an
                                ' End at depth zero counts as the end of the target block.
                                While True
                                    line_input = LineInput(open_file1)
                                    If InStr(line_input, "Begin") Then
                                        cmd_stmt_br = cmd_stmt_br + 1
                                        PrintLine(open_file2, line_input)
                                    ElseIf InStr(line_input, "End") <> 0 And cmd_stmt_br <> 0 Then
                                        cmd_stmt_br = cmd_stmt_br - 1
                                        PrintLine(open_file2, line_input)
                                    ElseIf InStr(line_input, "Begin") = 0 And InStr(line_input, "End") = 0 Then
                                        ' Splits "key = value" on "=" and records the key's column
                                        ' in subs_val, so a rewritten line keeps its original
                                        ' indentation.
                                        wildcard_list = Split(line_input, "=")
                                        wildcard_list(0) = Trim(wildcard_list(0))
                                        subs_val = InStr(line_input, wildcard_list(0))
                                        If wildcard_list(0) = router_vble Then
                                            config_modified = True
                                            If router_vble = "hold-time" Then
                                                ' For a key other than hold-time, the line is
                                                ' written back unchanged, though config_modified and
                                                ' configured are still set.
                                                line_input = Space(subs_val - 1) + wildcard_list(0) + " = up " + temp_str(UBound(temp_str) - 2) + ", down " + temp_str(UBound(temp_str))
                                            End If
                                            ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                            cmds_show(UBound(cmds_show)) = line_input
                                            configured = True
                                            PrintLine(open_file2, line_input)
                                            ' Once the value is written, the rest of the file is
                                            ' copied as it is. This loop and both enclosing loops
                                            ' then stop at EOF.
                                            While Not EOF(open_file1)
                                                line_input = LineInput(open_file1)
                                                PrintLine(open_file2, line_input)
                                            End While
                                            Exit While
                                        Else
                                            PrintLine(open_file2, line_input)
                                        End If
                                    ElseIf InStr(line_input, "End") <> 0 And cmd_stmt_br = 0 Then
                                        subs_val = InStr(line_input, "End")

                                        config_modified = True

                                        ' subs_val is the 1-based column of End, so the new line
                                        ' gets subs_val + 4 spaces. Example: an End with 4 leading
                                        ' spaces has subs_val 5, so the new line gets 9 spaces.
                                        ' The inserted line is always a hold-time line, and it is
                                        ' not added to cmds_show.
                                        temp1 = Space(subs_val + 4) + "hold-time = up " + temp_str(UBound(temp_str) - 2) + ", down " + temp_str(UBound(temp_str))
                                        configured = True
                                        PrintLine(open_file2, temp1)
                                        PrintLine(open_file2, line_input)
                                        While Not EOF(open_file1)
                                            line_input = LineInput(open_file1)
                                            PrintLine(open_file2, line_input)
                                        End While
                                        Exit While
                                    End If
                                End While

                            Else
                                PrintLine(open_file2, line_input)
                            End If
                        Else
                            PrintLine(open_file2, line_input)
                            ignore_words = ignore_words + 1
                        End If

                    ElseIf InStr(line_input, "End") Then
                        ignore_words = ignore_words - 1
                        PrintLine(open_file2, line_input)
                    Else
                        PrintLine(open_file2, line_input)
                    End If
                End While
            Else
                PrintLine(open_file2, line_input)
            End If
        End While

        FileClose(open_file1)
        FileClose(open_file2)

        ' This second pass copies the edited file back over the original, which OpenMode.Output
        ' truncates first.
        FileOpen(open_file1, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        FileOpen(open_file2, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)

        While Not EOF(open_file2)
            line_input = LineInput(open_file2)
            PrintLine(open_file1, line_input)
        End While

        FileClose(open_file1)
        FileClose(open_file2)
    End Sub
    ''' <summary>
    ''' Replaces the export policies stored in gropus_temp for one group on the current device.
    ''' Existing rows for the group are deleted, then one row is inserted for each policy name.
    ''' </summary>
    Public Sub add_export_policy(ByVal strGrpName As String, ByVal strPolicy As String)
        Dim cmd_operate As System.Data.OleDb.OleDbCommand
        Dim open_file As System.Data.OleDb.OleDbDataReader
        Dim curr_proto_ident As Integer
        Dim dev_num As Integer
        Dim ngri As Integer
        ' With no wildcards in system_device, this LIKE matches as an equality. Read is not
        ' checked, so the device must exist in dev_names.
        cmd_operate = New System.Data.OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_operate.Parameters.AddWithValue("@dev_name", system_device)
        open_file = cmd_operate.ExecuteReader()
        open_file.Read()
        dev_num = open_file.Item(0)
        open_file.Close()

        ' OleDb binds ? placeholders by position, not by name, so parameters must be added in
        ' placeholder order. dev_num is an Integer joined into the SQL text.
        cmd_operate = New System.Data.OleDb.OleDbCommand("select group_name from gropus_temp where group_name = ? and dev_num = " & dev_num & "  ", con)
        cmd_operate.Parameters.AddWithValue("@group_name", strGrpName)
        open_file = cmd_operate.ExecuteReader()
        If open_file.HasRows Then
            open_file.Read()
            cmd_operate = New System.Data.OleDb.OleDbCommand("DELETE * from gropus_temp where group_name = ? and dev_num = " & dev_num, con)
            cmd_operate.Parameters.AddWithValue("@group_name", strGrpName)
            cmd_operate.ExecuteNonQuery()
        End If
        open_file.Close()

        ' The index is the maximum across the whole table, not per device. On an empty table MAX
        ' returns NULL, which maps to 0, so the first row gets 1.
        cmd_operate = New System.Data.OleDb.OleDbCommand("select max(groups_index) from gropus_temp ", con)
        open_file = cmd_operate.ExecuteReader()
        If open_file.HasRows Then
            open_file.Read()
            curr_proto_ident = IIf(IsDBNull(open_file.Item(0)) = True, 0, open_file.Item(0))
        End If
        open_file.Close()
        curr_proto_ident = curr_proto_ident + 1


        ' Square brackets are removed and the list is split on the literal token "SPACE". The
        ' extra "SPACE" appended first guarantees an empty last element, which the loop skips.
        ' Example: "[p1SPACEp2]" becomes p1, p2 and "", so two rows are inserted.
        strPolicy = Replace(strPolicy, "[", "")
        strPolicy = Replace(strPolicy, "]", "")
        strPolicy = strPolicy + "SPACE"
        Dim temp As String()
        temp = Split(strPolicy, "SPACE")

        For ngri = 0 To UBound(temp) - 1
            ' Each policy gets its own consecutive index; with a maximum of 7, the rows get 8 and
            ' 9.
            cmd_operate = New System.Data.OleDb.OleDbCommand("INSERT INTO gropus_temp (groups_index,group_name,export_policy,dev_num) VALUES (" & curr_proto_ident & ", ?, ?," & dev_num & ")", con)
            cmd_operate.Parameters.AddWithValue("@group_name", strGrpName)
            cmd_operate.Parameters.AddWithValue("@export_policy", temp(ngri))
            cmd_operate.ExecuteNonQuery()
            curr_proto_ident = curr_proto_ident + 1
        Next
        config_modified = True

    End Sub
    ''' <summary>
    ''' Works like add_export_policy but on neighbors_temp. It deletes the neighbor's existing
    ''' import policies on this device, then inserts one row per "SPACE"-separated policy, numbering
    ''' neigh_index on from the table-wide maximum.
    ''' </summary>
    Private Sub add_import_policy(ByVal strNeigName As String, ByVal strPolicy As String)
        Dim cmd_operate As System.Data.OleDb.OleDbCommand
        Dim open_file As System.Data.OleDb.OleDbDataReader
        Dim curr_proto_ident As Integer
        Dim dev_num As Integer
        Dim ngri As Integer

        cmd_operate = New System.Data.OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_operate.Parameters.AddWithValue("@dev_name", system_device)
        open_file = cmd_operate.ExecuteReader()
        open_file.Read()
        dev_num = open_file.Item(0)
        open_file.Close()

        cmd_operate = New System.Data.OleDb.OleDbCommand("select neighbor_name from neighbors_temp where neighbor_name = ? and dev_num = " & dev_num, con)
        cmd_operate.Parameters.AddWithValue("@neighbor_name", strNeigName)
        open_file = cmd_operate.ExecuteReader()
        If open_file.HasRows Then
            cmd_operate = New System.Data.OleDb.OleDbCommand("DELETE * from neighbors_temp where neighbor_name = ? and dev_num = " & dev_num, con)
            cmd_operate.Parameters.AddWithValue("@neighbor_name", strNeigName)
            cmd_operate.ExecuteNonQuery()
        End If
        open_file.Close()

        cmd_operate = New System.Data.OleDb.OleDbCommand("select max(neigh_index) from neighbors_temp", con)
        open_file = cmd_operate.ExecuteReader()

        If open_file.HasRows Then
            open_file.Read()
            curr_proto_ident = IIf(IsDBNull(open_file.Item(0)) = True, 0, open_file.Item(0))
        End If
        open_file.Close()
        curr_proto_ident = curr_proto_ident + 1


        strPolicy = Replace(strPolicy, "[", "")
        strPolicy = Replace(strPolicy, "]", "")
        strPolicy = strPolicy + "SPACE"
        Dim temp As String()
        temp = Split(strPolicy, "SPACE")

        For ngri = 0 To UBound(temp) - 1
            cmd_operate = New System.Data.OleDb.OleDbCommand("INSERT INTO neighbors_temp (neigh_index,neighbor_name,import_policy,dev_num) VALUES (" & curr_proto_ident & ", ?, ?," & dev_num & ")", con)
            cmd_operate.Parameters.AddWithValue("@neighbor_name", strNeigName)
            cmd_operate.Parameters.AddWithValue("@import_policy", temp(ngri))
            cmd_operate.ExecuteNonQuery()
            curr_proto_ident = curr_proto_ident + 1
        Next
        config_modified = True

    End Sub

    ''' <summary>
    ''' Puts an interface of the current device into a group and records a protocol code taken from
    ''' commands(1): "rip" gives "r", "ripng" gives "rpng", and anything else gives an empty string.
    ''' If no interface row matches, the UPDATE changes nothing.
    ''' </summary>
    Private Sub add_group_name(ByVal strGroupName As String, ByVal strIFace As String)
        Dim cmd_operate As System.Data.OleDb.OleDbCommand
        Dim open_file As System.Data.OleDb.OleDbDataReader
        Dim dev_num As Integer
        Dim int_prot As String
        int_prot = ""
        cmd_operate = New System.Data.OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_operate.Parameters.AddWithValue("@dev_name", system_device)
        open_file = cmd_operate.ExecuteReader()
        open_file.Read()
        dev_num = open_file.Item("dev_num")
        open_file.Close()
        If commands(1) = "rip" Then
            int_prot = "r"
        ElseIf commands(1) = "ripng" Then
            int_prot = "rpng"
        End If
        cmd_operate = New System.Data.OleDb.OleDbCommand("UPDATE interface_details_temp SET interface_group  = ?,interface_protocol = ? where interface_name = ? and dev_num = " & dev_num, con)
        cmd_operate.Parameters.AddWithValue("@interface_group", strGroupName)
        cmd_operate.Parameters.AddWithValue("@interface_protocol", int_prot)
        cmd_operate.Parameters.AddWithValue("@interface_name", strIFace)
        cmd_operate.ExecuteNonQuery()

        config_modified = True
    End Sub

    ''' <summary>
    ''' Replaces a "from" match condition of a policy term for the current device. The value is the
    ''' second word of strMatchCond, so "protocol bgp" gives "bgp" and at least two words are
    ''' needed. commands(6) decides whether the value is stored as a protocol or as a prefix list.
    ''' </summary>
    Private Sub add_from_match_cond(ByVal strPolicy As String, ByVal strTerm As String, ByVal strMatchCond As String)
        Dim str_match_temp() As String
        Dim from_matchconditions_index As Integer
        Dim dev_num As Integer
        str_match_temp = Split(strMatchCond, " ")
        Dim sql_qry As System.Data.OleDb.OleDbCommand
        Dim open_file1 As System.Data.OleDb.OleDbDataReader
        sql_qry = New System.Data.OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        sql_qry.Parameters.AddWithValue("@dev_name", system_device)
        open_file1 = sql_qry.ExecuteReader()
        open_file1.Read()
        dev_num = open_file1.Item("dev_num")
        open_file1.Close()
        ' commands(6) picks the column to compare: prefix_list for "prefix-list" and protocol for
        ' anything else. The name @protocol has no effect, because OleDb binds by position.
        sql_qry = New System.Data.OleDb.OleDbCommand("DELETE * from from_matchconditions_temp where policy_name = ? and term_name = ? and " & IIf(commands(6) = "prefix-list", "prefix_list", "protocol") & " = ? and dev_num = " & dev_num, con)
        sql_qry.Parameters.AddWithValue("@policy_name", strPolicy)
        sql_qry.Parameters.AddWithValue("@term_name", strTerm)
        sql_qry.Parameters.AddWithValue("@protocol", str_match_temp(1))
        sql_qry.ExecuteNonQuery()

        sql_qry = New System.Data.OleDb.OleDbCommand("select max(match_index) from from_matchconditions_temp", con)
        open_file1 = sql_qry.ExecuteReader()
        If open_file1.HasRows Then
            open_file1.Read()
            from_matchconditions_index = IIf(IsDBNull(open_file1.Item(0)) = True, 0, open_file1.Item(0))
        End If
        open_file1.Close()
        from_matchconditions_index = from_matchconditions_index + 1
        ' Only "protocol" and "prefix-list" insert a row. For any other commands(6), the delete
        ' above still runs against the protocol column and nothing is added.
        If commands(6) = "protocol" Then
            sql_qry = New System.Data.OleDb.OleDbCommand("INSERT INTO from_matchconditions_temp (match_index,policy_name,term_name,protocol,dev_num) VALUES (" & from_matchconditions_index & ", ?, ?, ?," & dev_num & ")", con)
            sql_qry.Parameters.AddWithValue("@policy_name", strPolicy)
            sql_qry.Parameters.AddWithValue("@term_name", strTerm)
            sql_qry.Parameters.AddWithValue("@protocol", str_match_temp(1))
            sql_qry.ExecuteNonQuery()

        ElseIf commands(6) = "prefix-list" Then
            sql_qry = New System.Data.OleDb.OleDbCommand("INSERT INTO from_matchconditions_temp (match_index,policy_name,term_name,dev_num,prefix_list) VALUES (" & from_matchconditions_index & ", ?, ?," & dev_num & ", ?)", con)
            sql_qry.Parameters.AddWithValue("@policy_name", strPolicy)
            sql_qry.Parameters.AddWithValue("@term_name", strTerm)
            sql_qry.Parameters.AddWithValue("@prefix_list", str_match_temp(1))
            sql_qry.ExecuteNonQuery()

        End If
        config_modified = True


    End Sub
    ''' <summary>
    ''' Does the same delete-then-insert as add_from_match_cond but on to_matchconditions_temp. It
    ''' always matches and stores on the protocol column, using the second word of strMatchCond.
    ''' </summary>
    Private Sub add_to_match_cond(ByVal strPolicy As String, ByVal strTerm As String, ByVal strMatchCond As String)

        Dim str_match_temp() As String
        Dim to_matchconditions_index As Integer
        Dim dev_num As Integer
        str_match_temp = Split(strMatchCond, " ")
        Dim sql_qry As System.Data.OleDb.OleDbCommand
        Dim open_file1 As System.Data.OleDb.OleDbDataReader
        sql_qry = New System.Data.OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        sql_qry.Parameters.AddWithValue("@dev_name", system_device)
        open_file1 = sql_qry.ExecuteReader()
        open_file1.Read()
        dev_num = open_file1.Item(0)
        open_file1.Close()
        sql_qry = New System.Data.OleDb.OleDbCommand("DELETE * from to_matchconditions_temp where policy_name = ? and term_name = ? and protocol = ? and dev_num = " & dev_num, con)
        sql_qry.Parameters.AddWithValue("@policy_name", strPolicy)
        sql_qry.Parameters.AddWithValue("@term_name", strTerm)
        sql_qry.Parameters.AddWithValue("@protocol", str_match_temp(1))
        sql_qry.ExecuteNonQuery()

        ' match_index is the table-wide maximum plus one, so it starts at 1 on an empty table.
        sql_qry = New System.Data.OleDb.OleDbCommand("select max(match_index) from to_matchconditions_temp", con)
        open_file1 = sql_qry.ExecuteReader()
        If open_file1.HasRows Then
            open_file1.Read()
            to_matchconditions_index = IIf(IsDBNull(open_file1.Item(0)) = True, 0, open_file1.Item(0))
        End If
        open_file1.Close()
        to_matchconditions_index = to_matchconditions_index + 1

        sql_qry = New System.Data.OleDb.OleDbCommand("INSERT INTO to_matchconditions_temp (match_index,policy_name,term_name,protocol,dev_num) VALUES (" & to_matchconditions_index & ", ?, ?, ?," & dev_num & ")", con)
        sql_qry.Parameters.AddWithValue("@policy_name", strPolicy)
        sql_qry.Parameters.AddWithValue("@term_name", strTerm)
        sql_qry.Parameters.AddWithValue("@protocol", str_match_temp(1))
        sql_qry.ExecuteNonQuery()

        config_modified = True

    End Sub

End Class
