' Builds context help for the sixth, seventh and eighth typed words by walking a command tree
' stored in tables commands1 to commands9, where each row points to its parent row through ref.
' The shared array cmd_typed_split holds the typed words, cmdindex(k) holds the cmd_index matched
' for word k, commands(k-1) holds the matched text, and cmd_help collects the help lines. A level
' can therefore be checked only after cmdindex(1) through cmdindex(k-1) have been filled. Each
' level counts the rows whose name starts with the typed word under the matched path. Exactly one
' match is recorded, and then the code either moves to the next word, adds a "carriage return"
' line, or lists the children. With no match, cmd_status gets a syntax error, and angle-bracket
' placeholder rows checked by identfier_syntax_validate are tried with the same branching.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports AxAcroPDFLib

Partial Public Class frmroutsim
    Inherits Form


#Region "comand var declarations"


#End Region

#Region "sixthlevel cmd check help "

    ''' <summary>
    ''' Tries each placeholder row of commands6 under the path in cmdindex(1) to cmdindex(5) against
    ''' the sixth typed word. It reads cmd_typed_split(6), so the array needs an upper bound of at
    ''' least 6.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinsixthlevel(cmd_typed As String)
        ' '<%' selects rows whose command starts with '<', such as <identifier>. Each nested IN
        ' clause pins one level: a commands6 row qualifies only if its ref is the cmdindex(5) row,
        ' whose ref is the cmdindex(4) row, and so on up to cmdindex(1). The pasted indexes carry
        ' no wildcards, so LIKE compares them as exact values.
        Dim query_select As New OleDb.OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & "<%" & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) ", con)
        Dim reader As OleDb.OleDbDataReader
        reader = query_select.ExecuteReader()
        Dim actual_command As String
        Dim cmd_typed_sub_string As String
        Dim leaf_stmt As Boolean
        Dim nxtcmd_same_hierarchy As Boolean
        Dim angledbract_help_desc As String = ""
        While reader.Read

            actual_command = reader.Item("command")
            cmd_typed_sub_string = (cmd_typed_split(6))
            ' A placeholder counts only when identfier_syntax_validate accepts the typed word for
            ' it. commands(5) then stores the typed word itself, not the placeholder text.
            If identfier_syntax_validate(actual_command, cmd_typed_sub_string) = True Then
                commands(5) = cmd_typed_split(6)
                ' The branches depend on nextlevel (whether the row has children) and on whether
                ' word 6 is the last word (UBound = 6). A childless placeholder followed by more
                ' words adds no help and ends the scan.
                If reader.Item("nextlevel") = False And UBound(cmd_typed_split) >= 7 Then
                    Exit While
                ElseIf reader.Item("nextlevel") = True And UBound(cmd_typed_split) = 6 Then
                    ' Word 6 is last and the placeholder has children, so its index is recorded
                    ' and the commands7 children are appended to cmd_help.
                    cmdindex(6) = reader.Item("cmd_index")
                    leaf_stmt = reader.Item("leaf_stmt")
                    nxtcmd_same_hierarchy = reader.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forsixthlevel(cmd_typed, leaf_stmt, nxtcmd_same_hierarchy)
                    Exit While
                ElseIf reader.Item("nextlevel") = False And UBound(cmd_typed_split) = 6 Then
                    ' Word 6 is last and the placeholder has no children, so the only continuation
                    ' offered is ending the command.
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & angledbract_help_desc
                    Exit While
                ElseIf reader.Item("nextlevel") = True Then
                    ' More words follow (UBound of at least 7), so this placeholder becomes level
                    ' 6 and word 7 is resolved. There is no Exit While here, so a later
                    ' placeholder that also accepts the word can descend again.
                    cmdindex(6) = reader.Item("cmd_index")
                    leaf_stmt = reader.Item("leaf_stmt")
                    check_help_commandinseventhlevel(cmd_typed, leaf_stmt)
                End If
            End If

        End While
        reader.Close()
    End Sub

    ''' <summary>
    ''' Appends one line per child of cmdindex(6) to the shared cmd_help and returns all of
    ''' cmd_help. Assigning the result back to cmd_help therefore leaves the same text.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forsixthlevel(cmd_typed As String, leaf_stmt As Boolean, nxtcmdhrchy As Boolean) As String
        Dim cmdhelpdesc As String = ""
        ' Reads every commands7 row sorted by name and filters by ref inside the loop, so the
        ' children come out in alphabetical order.
        Dim query_select As New OleDb.OleDbCommand("SELECT * From commands7 order by commands7.command ", con)
        Dim helpreader_cmd6 As OleDb.OleDbDataReader
        helpreader_cmd6 = query_select.ExecuteReader()
        ' For an edit command whose text contains a space, a non-leaf entry with
        ' nextcmd_same_hierarchy False gets a "carriage return" line before its children.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & cmdhelpdesc
        End If
        While helpreader_cmd6.Read
            ' Keeps only the children of cmdindex(6). Under edit, rows flagged leaf_stmt are left
            ' out; for other first words every child is listed.
            If helpreader_cmd6.Item("ref") = cmdindex(6) And (helpreader_cmd6.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                ' The end_cmd row is shown to the user as "carriage return".
                If helpreader_cmd6.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & helpreader_cmd6.Item("command")
                End If
                ' Pads names to a 40-character column. For example, an 8-character name gets 32
                ' spaces, so its description starts at column 41. The padding uses the shown
                ' name, so "end_cmd" shown as "carriage return" is padded by the length of
                ' "carriage return". Names over 40 characters make Space throw.
                cmd_help = cmd_help & Space(40 - Len(If(helpreader_cmd6.Item("command") = "end_cmd", "carriage return", CStr(helpreader_cmd6.Item("command"))))) & helpreader_cmd6.Item("command_desc")
            End If
        End While
        helpreader_cmd6.Close()
        Return cmd_help
    End Function

    ''' <summary>
    ''' Resolves the seventh typed word against commands7 under the path cmdindex(1) to cmdindex(6).
    ''' It reads cmd_typed_split(7), so the array needs an upper bound of at least 7.
    ''' </summary>
    Private Sub check_help_commandinseventhlevel(cmd_typed As String, leaf_stmt As Boolean)



        ' The trailing % makes this a prefix match: typed "ab" matches stored "abc" and "abd".
        Dim cmd_typed_sub_string As String = cmd_typed_split(7) & "%"
        Dim qurey_check As String = ""
        Dim query_select As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim cmd_seventhlevel_helpcmd As String = ""

        ' Only the command name is a parameter. OleDb binds each ? by position, so the "@command"
        ' name given below plays no part in binding.
        qurey_check = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
        ' Under edit, a level-6 entry flagged leaf_stmt takes no further words, so the lookup is
        ' skipped and no help is added.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            query_select = New OleDb.OleDbCommand(qurey_check, con)
            query_select.Parameters.AddWithValue("@command", cmd_typed_sub_string)
            reader = query_select.ExecuteReader()
            Dim ctr As Integer
            ' Counting consumes the reader, which is why the single-match case below runs the
            ' query a second time.
            While reader.Read
                ctr = ctr + 1
            End While
            reader.Close()

            If ctr = 0 Then 'no matching records found
                ' This status is set before the placeholder check, and that check does not clear
                ' it. Two or more prefix matches (an ambiguous abbreviation) fall into the empty
                ' branch and add no help.
                cmd_status = "syntax error, expecting <identifier>."
                'check whether <identifier> help command entered
                anglebrac_checkfor_helpcmdinseventhlevel(cmd_typed)
            ElseIf ctr >= 2 Then

            ElseIf ctr = 1 Then

                ' Reruns the counted query so the single row can be read.
                query_select = New OleDb.OleDbCommand(qurey_check, con)
                query_select.Parameters.AddWithValue("@command", cmd_typed_sub_string)
                reader = query_select.ExecuteReader()
                reader.Read()
                ' Stores the full stored name, so an abbreviation is expanded. cmdindex(7) becomes
                ' the parent for the level-8 lookup.
                commands(6) = reader.Item("command")
                cmdindex(7) = reader.Item("cmd_index")

                ' A command with children is followed by more words, so the lookup moves on to
                ' word 8.
                If reader.Item("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = reader.Item("cmd_index")
                    leaf_stmt = reader.Item("leaf_stmt")
                    check_help_commandineighthlevel(cmd_typed, leaf_stmt)
                ElseIf reader.Item("nextlevel") = False And UBound(cmd_typed_split) = 7 Then

                    ' Word 7 is last and has no children, so the only option offered is ending the
                    ' command. A childless command followed by more words adds nothing.
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & cmd_seventhlevel_helpcmd

                ElseIf reader.Item("nextlevel") = True And UBound(cmd_typed_split) = 7 Then
                    'which condition means user typed complete command at seventh level help description is required
                    leaf_stmt = reader.Item("leaf_stmt")
                    Dim nextcmd_same_hrchy As Boolean = reader.Item("nextcmd_same_hierarchy")
                    ' Word 7 is last and has children, so the commands8 children of this entry are
                    ' listed.
                    cmd_help = check_nextlevelhelpcommand_forseventhlevel(cmd_typed, leaf_stmt, nextcmd_same_hrchy)
                ElseIf (reader.Item("nextlevel") = False) And UBound(cmd_typed_split) > 7 Then

                End If
                reader.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Placeholder check for word 7, branching like the sixth-level version. It stores the typed
    ''' word in commands(6) and its index in cmdindex(7), then stops, offers "carriage return",
    ''' lists the commands8 children, or resolves word 8.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseventhlevel(cmd_typed As String)
        Dim query_select As New OleDb.OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & "<%" & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))", con)
        Dim reader As OleDb.OleDbDataReader
        reader = query_select.ExecuteReader()
        Dim actual_command As String
        Dim cmd_typed_sub_string As String
        Dim leaf_stmt As Boolean
        Dim nxtcmd_same_hierarchy As Boolean
        Dim angledbract_help_desc As String = ""
        While reader.Read

            actual_command = reader.Item("command")
            cmd_typed_sub_string = (cmd_typed_split(7))
            If identfier_syntax_validate(actual_command, cmd_typed_sub_string) = True Then
                commands(6) = cmd_typed_split(7)
                If reader.Item("nextlevel") = False And UBound(cmd_typed_split) >= 8 Then
                    Exit While
                ElseIf reader.Item("nextlevel") = True And UBound(cmd_typed_split) = 7 Then
                    cmdindex(7) = reader.Item("cmd_index")
                    leaf_stmt = reader.Item("leaf_stmt")
                    nxtcmd_same_hierarchy = reader.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forseventhlevel(cmd_typed, leaf_stmt, nxtcmd_same_hierarchy)
                    Exit While
                ElseIf reader.Item("nextlevel") = False And UBound(cmd_typed_split) = 7 Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & angledbract_help_desc
                    Exit While
                ElseIf reader.Item("nextlevel") = True Then
                    ' More words follow, so the lookup moves to word 8 while the loop keeps
                    ' scanning the remaining placeholders.
                    cmdindex(7) = reader.Item("cmd_index")
                    leaf_stmt = reader.Item("leaf_stmt")
                    check_help_commandineighthlevel(cmd_typed, leaf_stmt)
                End If
            End If

        End While
        reader.Close()
    End Sub


    ''' <summary>
    ''' Same listing as the sixth-level version, for the children of cmdindex(7) taken from
    ''' commands8.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseventhlevel(cmd_typed As String, leaf_stmt As Boolean, nxtcmdhrchy As Boolean) As String

        Dim cmdhelpdesc As String = ""
        Dim query_select As New OleDb.OleDbCommand("SELECT * From commands8 order by commands8.command ", con)
        Dim helpreader_cmd7 As OleDb.OleDbDataReader
        helpreader_cmd7 = query_select.ExecuteReader()
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & cmdhelpdesc
        End If
        While helpreader_cmd7.Read
            If helpreader_cmd7.Item("ref") = cmdindex(7) And (helpreader_cmd7.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If helpreader_cmd7.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & helpreader_cmd7.Item("command")
                End If
                ' Padding here counts the stored name: a 5-character name gets 35 spaces. For the
                ' end_cmd row, the seven characters of "end_cmd" give 33 spaces after "carriage
                ' return".
                cmd_help = cmd_help & Space(40 - Len(helpreader_cmd7.Item("command"))) & helpreader_cmd7.Item("command_desc")
            End If
        End While
        helpreader_cmd7.Close()
        Return cmd_help
    End Function

    ''' <summary>
    ''' Resolves the eighth word against commands8 under cmdindex(1) to cmdindex(7) in the same way
    ''' as the seventh level. Any later words go to check_help_commandinninethlevel.
    ''' </summary>
    Private Sub check_help_commandineighthlevel(cmd_typed As String, leaf_stmt As Boolean)



        Dim cmd_typed_sub_string As String = cmd_typed_split(8) & "%"
        Dim qurey_check As String = ""
        Dim query_select As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim ctr As Integer
        Dim cmd_eighthlevel_helpcmd As String = ""

        ' Same edit/leaf_stmt guard as level 7. Here the query text is built only when the guard
        ' passes.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            qurey_check = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
            query_select = New OleDb.OleDbCommand(qurey_check, con)
            query_select.Parameters.AddWithValue("@command", cmd_typed_sub_string)
            reader = query_select.ExecuteReader()
            ctr = 0
            While reader.Read
                ctr = ctr + 1
            End While
            reader.Close()

            If ctr = 0 Then 'no matching records found
                ' As at level 7, the status is set before placeholders are tried, and ambiguous
                ' prefixes add nothing.
                cmd_status = "syntax error, expecting <identifier>."
                'check whether <identifier> help command entered
                anglebrac_checkfor_helpcmdineighthlevel(cmd_typed)
            ElseIf ctr >= 2 Then

            ElseIf ctr = 1 Then
                query_select = New OleDb.OleDbCommand(qurey_check, con)
                query_select.Parameters.AddWithValue("@command", cmd_typed_sub_string)
                reader = query_select.ExecuteReader()
                reader.Read()
                ' The full name is stored in commands(7), and cmdindex(8) is the parent for the
                ' ninth-level lookup.
                commands(7) = reader.Item("command")
                cmdindex(8) = reader.Item("cmd_index")
                'to exclude <enter> to be displayed when commad is partially typed
                If reader.Item("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                    cmdindex(8) = reader.Item("cmd_index")
                    leaf_stmt = reader.Item("leaf_stmt")
                    check_help_commandinninethlevel(cmd_typed, leaf_stmt)
                ElseIf reader.Item("nextlevel") = False And UBound(cmd_typed_split) = 8 Then

                    ' Word 8 is last and has no children, so only ending the command is offered.
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & cmd_eighthlevel_helpcmd

                ElseIf reader.Item("nextlevel") = True And UBound(cmd_typed_split) = 8 Then
                    'which condition means user typed complete command at eighth level help description is required
                    leaf_stmt = reader.Item("leaf_stmt")
                    Dim nextcmd_same_hrchy As Boolean = reader.Item("nextcmd_same_hierarchy")
                    ' Word 8 is last and has children, so the commands9 entries under cmdindex(8)
                    ' are listed.
                    cmd_help = check_nextlevelhelpcommand_foreighthlevel(cmd_typed, leaf_stmt, nextcmd_same_hrchy)

                ElseIf (reader.Item("nextlevel") = False) And UBound(cmd_typed_split) > 8 Then

                End If
                reader.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Placeholder check for word 8 against commands8, with the same branches as the other levels.
    ''' It leads to the commands9 listing or to the ninth-level lookup.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineighthlevel(cmd_typed As String)
        Dim query_select As New OleDb.OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & "<%" & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) ", con)
        Dim reader As OleDb.OleDbDataReader
        reader = query_select.ExecuteReader()
        Dim actual_command As String
        Dim cmd_typed_sub_string As String
        Dim leaf_stmt As Boolean
        Dim nxtcmd_same_hierarchy As Boolean
        Dim angledbract_help_desc As String = ""
        While reader.Read

            actual_command = reader.Item("command")
            cmd_typed_sub_string = (cmd_typed_split(8))
            If identfier_syntax_validate(actual_command, cmd_typed_sub_string) = True Then
                commands(7) = cmd_typed_split(8)
                If reader.Item("nextlevel") = False And UBound(cmd_typed_split) >= 9 Then
                    Exit While
                ElseIf reader.Item("nextlevel") = True And UBound(cmd_typed_split) = 8 Then
                    cmdindex(8) = reader.Item("cmd_index")
                    leaf_stmt = reader.Item("leaf_stmt")
                    nxtcmd_same_hierarchy = reader.Item("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_foreighthlevel(cmd_typed, leaf_stmt, nxtcmd_same_hierarchy)
                    Exit While
                ElseIf reader.Item("nextlevel") = False And UBound(cmd_typed_split) = 8 Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                    cmd_help = cmd_help & angledbract_help_desc
                    Exit While
                ElseIf reader.Item("nextlevel") = True Then
                    ' Moves to word 9 while the loop keeps scanning the remaining placeholders.
                    cmdindex(8) = reader.Item("cmd_index")
                    leaf_stmt = reader.Item("leaf_stmt")
                    check_help_commandinninethlevel(cmd_typed, leaf_stmt)
                End If
            End If

        End While
        reader.Close()
    End Sub


    ''' <summary>
    ''' Lists the children of cmdindex(8) from commands9, with the same edit filtering, end_cmd
    ''' display and padding as the seventh-level version.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_foreighthlevel(cmd_typed As String, leaf_stmt As Boolean, nxtcmdhrchy As Boolean) As String

        Dim cmdhelpdesc As String = ""
        Dim query_select As New OleDb.OleDbCommand("SELECT * From commands9 order by commands9.command ", con)
        Dim helpreader_cmd8 As OleDb.OleDbDataReader
        helpreader_cmd8 = query_select.ExecuteReader()
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbCrLf & "carriage return"
            cmd_help = cmd_help & cmdhelpdesc
        End If
        While helpreader_cmd8.Read
            If helpreader_cmd8.Item("ref") = cmdindex(8) And (helpreader_cmd8.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If helpreader_cmd8.Item("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbCrLf & "carriage return"
                Else
                    cmd_help = cmd_help & vbCrLf & helpreader_cmd8.Item("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(helpreader_cmd8.Item("command"))) & helpreader_cmd8.Item("command_desc")
            End If
        End While
        helpreader_cmd8.Close()
        ' Returns the whole shared cmd_help, including text from earlier levels, not just the
        ' lines added here.
        Return cmd_help
    End Function

#End Region

End Class
