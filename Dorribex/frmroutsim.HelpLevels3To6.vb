' Builds context help for a command typed into the simulator, walking words 3 to 6 of
' cmd_typed_split through the level tables commands3 to commands6, where each row's ref points at
' its parent's cmd_index. At each level a prefix lookup picks the matching stored command; if
' nothing matches, the anglebrac routine tries placeholder rows whose command begins with "<" and
' checks the typed word with identfier_syntax_validate. A match either descends to the next level
' or, when it is the last typed word, calls a check_nextlevelhelpcommand function to list its
' children. The form-level arrays cmdindex and commands carry the chosen path downward, and
' cmd_help collects the text, so the levels must run in order.
Imports System.Data.OleDb

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles word 3 when the prefix lookup found no named command. Each placeholder row under the
    ''' chosen level 1 and 2 parents gets a chance to accept the typed word as a value.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirdlevel(ByVal cmd_typed As String)
        Dim angle_command As String = "<%"
        Dim command_val As String
        Dim input_typed As String
        Dim com As OleDbCommand
        Dim lf_stmt As Boolean
        Dim nxtcmd_newitem As Boolean
        Dim ptr As OleDbDataReader
        Dim empty_str As String = ""
        ' LIKE '<%' selects every commands3 row whose text starts with "<". The nested IN
        ' subqueries keep only rows whose parent chain runs through cmdindex(2) and cmdindex(1).
        com = New OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & angle_command & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) ", con)
        ptr = com.ExecuteReader()
        Do While ptr.Read()
            command_val = ptr.Item("command")
            input_typed = cmd_typed_split(3)
            ' The placeholder text and the typed word go to identfier_syntax_validate. Only a row
            ' that accepts the word changes any state.
            If (identfier_syntax_validate(command_val, input_typed)) Then
                ' The typed value itself is stored, not the placeholder, because the placeholder
                ' has no fixed spelling.
                commands(2) = cmd_typed_split(3)
                ' The placeholder has no children but more words were typed, so no help applies
                ' and the search stops.
                If (ptr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 4) Then
                    Exit Do
                ElseIf ((ptr.Item("nextlevel") = True) And (UBound(cmd_typed_split) = 3)) Then ''saving the cmd_index value which is used to check for the child cmds 
                    ' Word 3 is the last word and the placeholder has children. Its index becomes
                    ' the parent for the listing, and its flags tell the listing whether to offer
                    ' "carriage return" first.
                    cmdindex(3) = ptr.Item("cmd_index")
                    lf_stmt = ptr.Item("leaf_stmt")
                    nxtcmd_newitem = ptr.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forthirdlevel(cmd_typed, lf_stmt, nxtcmd_newitem)
                    Exit Do
                ElseIf (ptr.Item("nextlevel") = False And UBound(cmd_typed_split) = 3) Then
                    ' A last word with no children means the command is complete, so the only help
                    ' is "carriage return".
                    cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                    cmd_help = cmd_help & empty_str
                    Exit Do
                ElseIf (ptr.Item("nextlevel") = True) Then
                    ' More words follow and the placeholder has children, so the search continues
                    ' at level 4. There is no Exit Do, so later placeholder rows that also accept
                    ' the word are processed too, and each one overwrites cmdindex(3).
                    cmdindex(3) = ptr.Item("cmd_index")
                    lf_stmt = ptr.Item("leaf_stmt")
                    Call check_help_commandinfourthlevel(cmd_typed, lf_stmt)
                End If
            End If
        Loop
        ' The reader stays open across the nested level-4 calls and is closed only after the loop
        ' ends.
        ptr.Close()
    End Sub
    ''' <summary>
    ''' Lists the level-4 children of cmdindex(3) into cmd_help and returns the accumulated text.
    ''' Callers assign the result straight back to cmd_help.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forthirdlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As Object
        Dim cmd_typed_com As OleDbCommand
        Dim ptr_cmd As OleDbDataReader
        Dim empty_str As String = ""
        ' The query reads the whole table sorted by name, and the parent filter is applied row by
        ' row below. Help therefore appears in alphabetical order.
        cmd_typed_com = New OleDbCommand("SELECT * From commands4 order by commands4.command ", con)
        ptr_cmd = cmd_typed_com.ExecuteReader()
        ' For an "edit" command with a space in it, a non-leaf parent that does not continue in
        ' the same hierarchy can be ended where it is, so "carriage return" is listed ahead of the
        ' children.
        If (leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False) Then
            cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
            cmd_help = cmd_help & empty_str
        End If
        Do While ptr_cmd.Read()
            ' Under "edit", children marked as leaf statements are hidden. Other first words show
            ' every child of cmdindex(3).
            If (ptr_cmd.Item("ref") = cmdindex(3) And (ptr_cmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit")) Then
                ' A child named end_cmd marks that the command may stop here, and it is shown as
                ' "carriage return".
                If (ptr_cmd.Item("command") = "end_cmd") Then
                    cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                Else
                    cmd_help = cmd_help & ControlChars.NewLine & ptr_cmd.Item("command")
                End If
                ' Padding is computed from the stored name, so a name of 4 characters gets 36
                ' spaces and its description starts at column 41. An end_cmd row gets 33 spaces
                ' after the 15-character label. Names are expected to be at most 40 characters,
                ' because Space raises an exception for a negative count.
                cmd_help = cmd_help & Space(40 - Len(ptr_cmd.Item("command"))) & ptr_cmd.Item("command_desc")
            End If
        Loop
        ptr_cmd.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Resolves word 4 under the level-3 parent in cmdindex(3). Callers reach here only when at
    ''' least five words were typed.
    ''' </summary>
    Private Sub check_help_commandinfourthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        ' The trailing % turns the typed word into a prefix match, so an abbreviation finds the
        ' full command name.
        Dim frth_lvl_cmd As String = cmd_typed_split(4) & "%"
        Dim fourth_lvl_cmd As String
        Dim command_adapter_fourth As OleDbCommand
        Dim ptr_fourth_level As OleDbDataReader
        Dim record As Integer
        Dim empty_str As String = ""
        ' Under "edit", a leaf parent offers no further words, so nothing is looked up. Every
        ' other first word is always searched.
        If ((Not leaf_stmt) Or cmd_typed_split(0) <> "edit") Then
            ' Only the typed word is passed as a parameter. The parent indices are joined into the
            ' SQL text, which restricts matches to children of the path already chosen.
            fourth_lvl_cmd = "SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))"
            command_adapter_fourth = New OleDbCommand(fourth_lvl_cmd, con)
            command_adapter_fourth.Parameters.AddWithValue("?", frth_lvl_cmd)
            ptr_fourth_level = command_adapter_fourth.ExecuteReader()
            ' This first pass only counts matches. The reader has to be reopened later to read the
            ' single matching row.
            Do While ptr_fourth_level.Read()
                record = record + 1
            Loop
            ptr_fourth_level.Close()
            ' If no named command starts with the word, the word may be a value for a placeholder,
            ' so the placeholder path takes over.
            If (record = 0) Then
                Call anglebrac_checkfor_helpcmdinfourthlevel(cmd_typed)
                GoTo out_of_table
            ElseIf (record < 2) Then
                If (record = 1) Then
                    ' The same query and parameter are run again so the one matching row can be
                    ' read.
                    command_adapter_fourth = New OleDbCommand(fourth_lvl_cmd, con)
                    command_adapter_fourth.Parameters.AddWithValue("?", frth_lvl_cmd)
                    ptr_fourth_level = command_adapter_fourth.ExecuteReader()
                    ptr_fourth_level.Read()
                    ' The full stored name replaces the abbreviation, so "sh" would be recorded as
                    ' whatever single command begins with "sh".
                    commands(3) = ptr_fourth_level.Item("command")
                    cmdindex(4) = ptr_fourth_level.Item("cmd_index")
                    ' The branches compare the node's nextlevel flag with the position of word 4.
                    ' Children plus more words descend, and children plus no more words lists
                    ' them. No children plus no more words offers "carriage return", and no
                    ' children plus extra words adds nothing.
                    If (ptr_fourth_level.Item("nextlevel") = True And UBound(cmd_typed_split) > 4) Then
                        cmdindex(4) = ptr_fourth_level.Item("cmd_index")
                        leaf_stmt = ptr_fourth_level.Item("leaf_stmt")
                        Call check_help_commandinfifthlevel(cmd_typed, leaf_stmt)
                    ElseIf (ptr_fourth_level.Item("nextlevel") = False And UBound(cmd_typed_split) = 4) Then
                        cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                        cmd_help = cmd_help & empty_str
                    ElseIf (ptr_fourth_level.Item("nextlevel") = True And UBound(cmd_typed_split) = 4) Then
                        ' nextcmd_same_hierarchy from this row decides, inside the listing,
                        ' whether "carriage return" is offered before the children under "edit".
                        leaf_stmt = ptr_fourth_level.Item("leaf_stmt")
                        Dim nxtcmdhrchy As Boolean = ptr_fourth_level.Item("nextcmd_same_hierarchy")
                        cmd_help = check_nextlevelhelpcommand_forfourthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)
                    ElseIf (ptr_fourth_level.Item("nextlevel") = False And UBound(cmd_typed_split) > 4) Then
                    End If
                    ' This reader is closed only on the single-match path. The counting reader was
                    ' already closed above.
                    ptr_fourth_level.Close()
                End If
            End If
        End If
' Target of the jump after the placeholder path, so that path adds nothing further here.
out_of_table:
    End Sub
    ''' <summary>
    ''' Level-4 counterpart of the third-level placeholder search. It validates word 4 against
    ''' commands4 placeholders under cmdindex(3), cmdindex(2) and cmdindex(1), and stores results in
    ''' commands(3) and cmdindex(4).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfourthlevel(ByVal cmd_typed As String)
        Dim angle_command As String = "<%"
        Dim command_val As String
        Dim input_typed As String
        Dim com As OleDbCommand
        Dim lf_stmt As Boolean
        Dim nxtcmd_newitem As Boolean
        Dim ptr As OleDbDataReader
        Dim empty_str As String = ""
        com = New OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & angle_command & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) ", con)
        ptr = com.ExecuteReader()
        Do While ptr.Read()
            command_val = ptr.Item("command")
            input_typed = cmd_typed_split(4)
            If (identfier_syntax_validate(command_val, input_typed)) Then
                commands(3) = cmd_typed_split(4)
                ' A childless placeholder followed by more words ends the search without adding
                ' help.
                If (ptr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 5) Then
                    Exit Do
                ElseIf ((ptr.Item("nextlevel") = True) And (UBound(cmd_typed_split) = 4)) Then
                    cmdindex(4) = ptr.Item("cmd_index")
                    lf_stmt = ptr.Item("leaf_stmt")
                    nxtcmd_newitem = ptr.Item("nextcmd_same_hierarchy")
                    ' The last typed word is a placeholder with children, so its children are
                    ' listed from commands5.
                    cmd_help = check_nextlevelhelpcommand_forfourthlevel(cmd_typed, lf_stmt, nxtcmd_newitem)
                    Exit Do
                ElseIf (ptr.Item("nextlevel") = False And UBound(cmd_typed_split) = 4) Then
                    cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                    cmd_help = cmd_help & empty_str
                    Exit Do
                ElseIf (ptr.Item("nextlevel") = True) Then
                    ' More words follow, so the search descends to level 5. The loop keeps going
                    ' for any further matching placeholder rows.
                    cmdindex(4) = ptr.Item("cmd_index")
                    lf_stmt = ptr.Item("leaf_stmt")
                    Call check_help_commandinfifthlevel(cmd_typed, lf_stmt)
                End If
            End If
        Loop
        ptr.Close()
    End Sub
    ''' <summary>
    ''' Same listing as the level-4 version, but for commands5 rows whose ref equals cmdindex(4).
    ''' The "edit" rules and the 40-column alignment are the same.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forfourthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim cmd_typed_com As OleDbCommand
        Dim ptr_cmd As OleDbDataReader
        Dim empty_str As String = ""
        ' The whole table is read and filtered in code, so the sort order decides the order of the
        ' help lines.
        cmd_typed_com = New OleDbCommand("SELECT * From commands5 order by commands5.command ", con)
        ptr_cmd = cmd_typed_com.ExecuteReader()
        If (leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False) Then
            cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
            cmd_help = cmd_help & empty_str
        End If
        Do While ptr_cmd.Read()
            ' Under "edit", leaf children are left out, matching the rule used at level 4.
            If (ptr_cmd.Item("ref") = cmdindex(4) And (ptr_cmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit")) Then
                If (ptr_cmd.Item("command") = "end_cmd") Then
                    cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                Else
                    cmd_help = cmd_help & ControlChars.NewLine & ptr_cmd.Item("command")
                End If
                ' The description column lines up with the other levels because the same
                ' 40-character padding is used.
                cmd_help = cmd_help & Space(40 - Len(ptr_cmd.Item("command"))) & ptr_cmd.Item("command_desc")
            End If
        Loop
        ptr_cmd.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Resolves word 5 under cmdindex(4) the same way level 4 resolves word 4: count prefix
    ''' matches, fall back to placeholders on zero, and act only on exactly one.
    ''' </summary>
    Private Sub check_help_commandinfifthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim frth_lvl_cmd As String = cmd_typed_split(5) & "%"
        Dim command_adapter_fourth As OleDbCommand
        Dim ptr_fourth_level As OleDbDataReader
        Dim record As Integer
        Dim empty_str As String = ""
        Dim nxtcmdhrchy As Boolean
        ' The SQL text is built before the leaf check, so the current values of cmdindex(1) to
        ' cmdindex(4) are captured here. Each IN level adds one ancestor to the filter.
        Dim fourth_lvl_cmd As String = "SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "
        If ((Not leaf_stmt) Or cmd_typed_split(0) <> "edit") Then
            command_adapter_fourth = New OleDbCommand(fourth_lvl_cmd, con)
            command_adapter_fourth.Parameters.AddWithValue("?", frth_lvl_cmd)
            ptr_fourth_level = command_adapter_fourth.ExecuteReader()
            ' The count is reset explicitly before the counting pass.
            record = 0
            Do While ptr_fourth_level.Read()
                record = record + 1
            Loop
            ptr_fourth_level.Close()
            ' Zero prefix matches hand word 5 to the level-5 placeholder search.
            If (record = 0) Then
                Call anglebrac_checkfor_helpcmdinfifthlevel(cmd_typed)
                GoTo Exit_point_2
            ElseIf (record < 2) Then
                If (record = 1) Then
                    command_adapter_fourth = New OleDbCommand(fourth_lvl_cmd, con)
                    command_adapter_fourth.Parameters.AddWithValue("?", frth_lvl_cmd)
                    ptr_fourth_level = command_adapter_fourth.ExecuteReader()
                    ptr_fourth_level.Read()
                    ' The stored full name is recorded so later stages see the expanded word, not
                    ' the abbreviation.
                    commands(4) = ptr_fourth_level.Item("command")
                    cmdindex(5) = ptr_fourth_level.Item("cmd_index")
                    If (ptr_fourth_level.Item("nextlevel") = True And UBound(cmd_typed_split) > 5) Then
                        cmdindex(5) = ptr_fourth_level.Item("cmd_index")
                        leaf_stmt = ptr_fourth_level.Item("leaf_stmt")
                        ' cmd_status is set to "Command Not Found" only on this path, before
                        ' descending to level 6. The other branches here leave it untouched.
                        cmd_status = "Command Not Found"
                        Call check_help_commandinsixthlevel(cmd_typed, leaf_stmt)
                    ElseIf (ptr_fourth_level.Item("nextlevel") = False And UBound(cmd_typed_split) = 5) Then
                        ' A childless node that is the last typed word completes the command.
                        cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                        cmd_help = cmd_help & empty_str
                    ElseIf (ptr_fourth_level.Item("nextlevel") = True And UBound(cmd_typed_split) = 5) Then
                        leaf_stmt = ptr_fourth_level.Item("leaf_stmt")
                        nxtcmdhrchy = ptr_fourth_level.Item("nextcmd_same_hierarchy")
                        ' Word 5 is last and has children, so its commands6 children are listed.
                        cmd_help = check_nextlevelhelpcommand_forfifthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)
                    ElseIf (ptr_fourth_level.Item("nextlevel") = False And UBound(cmd_typed_split) > 5) Then
                    End If
                    ptr_fourth_level.Close()
                End If
            End If
        End If

' Target of the jump taken after the placeholder fallback.
Exit_point_2:


    End Sub
    ''' <summary>
    ''' Level-5 placeholder search. It checks word 5 against commands5 rows beginning with "&lt;"
    ''' under the full parent chain, and records the value in commands(4).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfifthlevel(ByVal cmd_typed As String)
        Dim angle_command As String = "<%"
        Dim command_val As String
        Dim input_typed As String
        Dim com As OleDbCommand
        Dim lf_stmt As Boolean
        Dim nxtcmd_newitem As Boolean
        Dim ptr As OleDbDataReader
        Dim empty_str As String = ""
        com = New OleDbCommand("SELECT * From commands5 WHERE commands5.command like '" & angle_command & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) ", con)
        ptr = com.ExecuteReader()
        Do While ptr.Read()
            command_val = ptr.Item("command")
            input_typed = cmd_typed_split(5)
            If (identfier_syntax_validate(command_val, input_typed)) Then
                commands(4) = cmd_typed_split(5)
                ' No children and at least one more typed word means no help applies.
                If (ptr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6) Then
                    Exit Do
                ElseIf ((ptr.Item("nextlevel") = True) And (UBound(cmd_typed_split) = 5)) Then
                    cmdindex(5) = ptr.Item("cmd_index")
                    lf_stmt = ptr.Item("leaf_stmt")
                    nxtcmd_newitem = ptr.Item("nextcmd_same_hierarchy")
                    ' The last word matched a placeholder with children, so its level-6 children
                    ' become the help.
                    cmd_help = check_nextlevelhelpcommand_forfifthlevel(cmd_typed, lf_stmt, nxtcmd_newitem)
                    Exit Do
                ElseIf (ptr.Item("nextlevel") = False And UBound(cmd_typed_split) = 5) Then
                    cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                    cmd_help = cmd_help & empty_str
                    Exit Do
                ElseIf (ptr.Item("nextlevel") = True) Then
                    ' More words remain, so the sixth-level lookup continues from this
                    ' placeholder. The empty Else leaves other rows without effect.
                    cmdindex(5) = ptr.Item("cmd_index")
                    lf_stmt = ptr.Item("leaf_stmt")
                    Call check_help_commandinsixthlevel(cmd_typed, lf_stmt)
                Else
                End If
            End If
        Loop
        ptr.Close()
    End Sub
    ''' <summary>
    ''' Lists commands6 rows whose ref equals cmdindex(5), using the same "edit" and end_cmd rules
    ''' as the other listings.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forfifthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim cmd_typed_com As OleDbCommand
        Dim ptr_cmd As OleDbDataReader
        Dim empty_str As String = ""
        ' The full-table read means every row of commands6 is checked against cmdindex(5) in code.
        cmd_typed_com = New OleDbCommand("SELECT * From commands6 order by commands6.command ", con)
        ptr_cmd = cmd_typed_com.ExecuteReader()
        If (leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False) Then
            cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
            cmd_help = cmd_help & empty_str
        End If
        Do While ptr_cmd.Read()
            ' Both conditions must hold. The row must belong to the chosen level-5 parent, and
            ' under "edit" it must not be a leaf statement.
            If (ptr_cmd.Item("ref") = cmdindex(5) And (ptr_cmd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit")) Then
                If (ptr_cmd.Item("command") = "end_cmd") Then
                    cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                Else
                    cmd_help = cmd_help & ControlChars.NewLine & ptr_cmd.Item("command")
                End If
                ' For example, a 7-character name gets 33 spaces, which places its description at
                ' column 41.
                cmd_help = cmd_help & Space(40 - Len(ptr_cmd.Item("command"))) & ptr_cmd.Item("command_desc")
            End If
        Loop
        ptr_cmd.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Resolves word 6 under cmdindex(5). It follows the same count-then-reread pattern and can
    ''' pass control on to the seventh-level check.
    ''' </summary>
    Private Sub check_help_commandinsixthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        ' The typed word with a trailing % lets any prefix of a commands6 name match.
        Dim frth_lvl_cmd As String = cmd_typed_split(6) & "%"
        Dim command_adapter_sixth As OleDbCommand
        Dim ptr_sixth_level As OleDbDataReader
        Dim record As Integer
        Dim empty_str As String = ""
        ' Five nested IN subqueries tie the match to the whole parent chain chosen by the earlier
        ' levels.
        Dim fifth_lvl_cmd As String = "SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "

        ' Under "edit", a leaf level-5 parent ends the lookup and adds no help.
        If ((Not leaf_stmt) Or cmd_typed_split(0) <> "edit") Then

            command_adapter_sixth = New OleDbCommand(fifth_lvl_cmd, con)
            command_adapter_sixth.Parameters.AddWithValue("?", frth_lvl_cmd)
            ptr_sixth_level = command_adapter_sixth.ExecuteReader()
            ' record starts at zero as a local Integer, so after this loop it holds the number of
            ' prefix matches.
            Do While ptr_sixth_level.Read()
                record = record + 1
            Loop
            ptr_sixth_level.Close()
            ' With no named match, word 6 is tried against placeholders at this level.
            If (record = 0) Then
                Call anglebrac_checkfor_helpcmdinsixthlevel(cmd_typed)
                GoTo exit_to_above
            ElseIf (record < 2) Then
                If (record = 1) Then
                    ' The query runs a second time to read the single match, because the counting
                    ' reader has already been consumed.
                    command_adapter_sixth = New OleDbCommand(fifth_lvl_cmd, con)
                    command_adapter_sixth.Parameters.AddWithValue("?", frth_lvl_cmd)
                    ptr_sixth_level = command_adapter_sixth.ExecuteReader()
                    ptr_sixth_level.Read()
                    ' commands(5) receives the full name and cmdindex(6) receives the node index
                    ' that deeper levels filter on.
                    commands(5) = ptr_sixth_level.Item("command")
                    cmdindex(6) = ptr_sixth_level.Item("cmd_index")
                    ' Children plus more typed words continue at level 7 with this node's leaf
                    ' flag.
                    If (ptr_sixth_level.Item("nextlevel") = True And UBound(cmd_typed_split) > 6) Then
                        cmdindex(6) = ptr_sixth_level.Item("cmd_index")
                        leaf_stmt = ptr_sixth_level.Item("leaf_stmt")
                        Call check_help_commandinseventhlevel(cmd_typed, leaf_stmt)
                    ElseIf (ptr_sixth_level.Item("nextlevel") = False And UBound(cmd_typed_split) = 6) Then
                        ' No children and no further words offers only "carriage return".
                        cmd_help = cmd_help & ControlChars.NewLine & "carriage return"
                        cmd_help = cmd_help & empty_str
                    ElseIf (ptr_sixth_level.Item("nextlevel") = True And UBound(cmd_typed_split) = 6) Then
                        cmdindex(6) = ptr_sixth_level.Item("cmd_index")
                        leaf_stmt = ptr_sixth_level.Item("leaf_stmt")
                        Dim nxt As Boolean = ptr_sixth_level.Item("nextcmd_same_hierarchy")
                        ' Word 6 is last and has children, so they are listed with the node's leaf
                        ' and same-hierarchy flags.
                        cmd_help = check_nextlevelhelpcommand_forsixthlevel(cmd_typed, leaf_stmt, nxt)
                    ElseIf (ptr_sixth_level.Item("nextlevel") = False And UBound(cmd_typed_split) > 6) Then
                    End If
                    ptr_sixth_level.Close()
                End If
            End If
        End If
' Target of the jump after the placeholder fallback, skipping the single-match handling.
exit_to_above:
    End Sub
End Class
