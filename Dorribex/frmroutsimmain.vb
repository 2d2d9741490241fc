' Resolves a typed console command word by word against the tables commands1, commands2 and
' commands3, one table per level, using LIKE prefix lookups on the shared OLE DB connection con.
' command_complete normalises the input into shared form state (cmd_typed_split, cmd_typed_words,
' cmd_edit) and calls the first-level check, which hands off to the second- and third-level
' checks. Each level stores its matched row's cmd_index in cmdindex so the next level's query can
' filter on its parent rows. Results come back as the matched command text or the strings "Command
' Not Found", "Ambigiuos Command" or "Identifier", and the second-level path also reports through
' cmd_status. The network-diagram button opens a modal dialog and then either appends a fresh
' prompt to the console or clears a close flag.
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    'var for configuration cmd


#Region "Check Command"
    Friend Sub cmdnetwdgm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnetwdgm.Click
        Dim newform As New frmNetdgm
        newform.ShowDialog()
        ' gblnnetdgmclose is read only after the modal dialog returns. When it is False, the whole
        ' console text is selected and replaced by itself plus a new line and cli_prompt, which
        ' appends a fresh prompt at the end.
        If gblnnetdgmclose = False Then
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            txtconsole.SelectedText = txtconsole.Text & vbNewLine & cli_prompt
            txtconsole.Focus()
        ElseIf gblnnetdgmclose = True Then
            ' Resetting the flag means the next close of the dialog appends the prompt again
            ' unless the flag is set once more.
            gblnnetdgmclose = False
            txtconsole.Focus()
        End If
    End Sub

    'Enables tab completion and shows choices,returns the complete command or choices of command
    Public Function command_complete(ByVal cmd_typed_banner As String, ByVal cmd_typed As String) As String
        Dim commandcom As String = "Command Not Found"
        cmd_response = ""
        Dim nextlevelcallreq As Boolean
        Dim cmd_check_bracket As String
        Dim split_bracket() As String
        Dim split_bracket1() As String
        Dim cmd_spacereplaced As String
        Dim split_command() As String
        ' Clears all ten slots of commands and cmdindex so an index from the previous lookup
        ' cannot leak into the parent filters of this one.
        For x As Integer = 0 To 9
            commands(x) = ""
            cmdindex(x) = 0
        Next

        'if omcmd mode 
        If mode = "om" Then
            cmd_typed_banner = "omcmd " & cmd_typed_banner
        End If

        commandcom = ""

        'Preper the commands for printing a quote if statement has a double quote
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''")
        cmd_typed_split = Split(cmd_typed_banner)
        ' cmd_edit keeps the first word, which is "omcmd" in om mode; later a row marked leaf_stmt
        ' is hidden only when this word is "edit".
        cmd_edit = cmd_typed_split(0)
        'if not level 2 or 3 cmd then first level command
        If InStr(cmd_typed, " ") = 0 Then
            nextlevelcallreq = procto_fillfirstlevelcommand(cmd_typed)
            If nextlevelcallreq = True Then
                commandcom = Cmd_Fill_Level1(cmd_typed)
                nextlevelcallreq = False
            Else
                commandcom = "Command Not Found"
            End If
        Else
            ' Words from index 1 onward are rejoined, so the first word of the banner is dropped.
            ' In om mode, typing "ip route" gives "omcmd ip route", which is rebuilt as "ip
            ' route".
            cmd_typed_banner = cmd_typed_split(1)
            Dim u As Integer = UBound(cmd_typed_split)
            For y As Integer = 2 To u


                cmd_typed_banner = cmd_typed_banner & " " & cmd_typed_split(y)


            Next
            'typed commmand is not level 1 cmd
            cmd_check_bracket = cmd_typed_banner

            'for identifier allow space in angle bracket
            If InStr(cmd_check_bracket, "[") = 0 Then
                'Prepare the seconnd level cmd for searching
                cmd_typed_split = Split(cmd_typed_banner, " ")
                split_command = Split(cmd_typed_banner, " ")
                ' cmd_typed_words is the number of words after the second, for example 0 for
                ' "interface fa0/0" and 1 for "ip route x". The level checks branch on this value.
                cmd_typed_words = UBound(cmd_typed_split) - 1
            Else
                ' Spaces inside the first [ ] group become "SPACE" so the identifier stays a
                ' single word. For example, "description [my link]" becomes "description
                ' mySPACElink" after the brackets are dropped and RTrim runs.
                split_bracket = Split(cmd_typed_banner, "[")
                If InStr(split_bracket(1), "]") <> 0 Then

                    split_bracket1 = Split(split_bracket(1), "]")
                    cmd_spacereplaced = Replace(split_bracket1(0), " ", "SPACE")
                    cmd_check_bracket = split_bracket(0) & cmd_spacereplaced & " " & split_bracket1(1)
                    cmd_check_bracket = RTrim(cmd_check_bracket)
                Else
                    ' Without a closing bracket, the brackets are only stripped, so spaces inside
                    ' the text still split it into separate words.
                    cmd_check_bracket = Replace(cmd_check_bracket, "[", "")
                    cmd_check_bracket = Replace(cmd_check_bracket, "]", "")
                End If
                split_command = Split(cmd_check_bracket)
                cmd_typed_split = Split(cmd_check_bracket, " ")
                cmd_typed_words = UBound(cmd_typed_split) - 1

            End If
            ' Only the first word is passed in. Deeper levels read the remaining words from
            ' cmd_typed_split and cmd_typed_words.
            commandcom = check_commandin_firstlevel(cmd_typed_split(0))
        End If

        Return commandcom

    End Function
    'Builds a command on the open connection with positional parameters
    Private Function build_command(ByVal sql As String, ByVal ParamArray values() As Object) As OleDb.OleDbCommand
        ' OLE DB binds "?" markers by position, not by name, so the values must be given in the
        ' same order as the markers. The command runs on con, which must already be open.
        Dim sqlcmd As New OleDb.OleDbCommand(sql, con)
        For Each value As Object In values
            sqlcmd.Parameters.AddWithValue("?", value)
        Next
        Return sqlcmd
    End Function

    'Private to check whether command matches with the first level cmd
    Private Function check_commandin_firstlevel(ByVal cmdtyped As String) As String
        Dim commandcom As String
        ' The trailing % turns the match into a prefix search, so "sh" can match both "show" and
        ' "shutdown".
        cmdtyped = Replace(cmdtyped, "''", "'") & "%"
        Dim sqlcmd As OleDb.OleDbCommand
        Dim cmdreader As OleDb.OleDbDataReader
        Dim cmd_count As Integer = 0
        ' ref is compared with dev_used_ind written directly into the SQL text, while the command
        ' word and mode are bound in that order.
        Dim cmd_sele1 As String = "SELECT * From commands1 WHERE command like ? and commandmode = ? and ref=" & dev_used_ind
        sqlcmd = build_command(cmd_sele1, cmdtyped, mode)
        cmdreader = sqlcmd.ExecuteReader()
        ' Counting uses up the forward-only reader, so when exactly one row matches, the query is
        ' run again to read that row.
        While cmdreader.Read 'method to count the available commands
            cmd_count = cmd_count + 1
        End While
        cmdreader.Close()
        'if no command found
        If cmd_count = 0 Then
            Return "Command Not Found"
            'if more than one command found
        ElseIf cmd_count >= 2 Then
            Return "Ambigiuos Command"
        ElseIf cmd_count = 1 Then 'if one command found
            sqlcmd = build_command(cmd_sele1, cmdtyped, mode)
            cmdreader = sqlcmd.ExecuteReader()
            cmdreader.Read()
            commandcom = ""
            ' Slot 0 holds the first-level match, and every lower-level query splices cmdindex(0)
            ' into its ref subquery.
            commands(0) = cmdreader("command")
            cmdindex(0) = cmdreader("cmd_index")

            ' With at least three words the search descends further, and with exactly two the
            ' second word is resolved as the last word. A row without nextlevel leaves the result
            ' as the empty string set earlier.
            If cmdreader("nextlevel") = True And cmd_typed_words >= 1 Then
                commandcom = "Command Not Found"
                commandcom = check_commandin_secondlevel()
            ElseIf cmdreader("nextlevel") = False And cmd_typed_words >= 0 Then

            ElseIf cmdreader("nextlevel") = True And cmd_typed_words = 0 Then

                commandcom = check_nextcommandin_seclevel()
            ElseIf UBound(cmd_typed_split) = 0 Then
                commandcom = "Command Not Found"
                If cmdreader("leaf_stmt") = False Or cmd_edit <> "edit" Then
                    commandcom = cmdreader("command")
                End If
            End If
            cmdreader.Close()
        End If
        Return commandcom
    End Function

    ''' <summary>
    ''' Resolves the second word when it is the last word typed, looking only at commands2 rows
    ''' whose parent is cmdindex(0).
    ''' </summary>
    Private Function check_nextcommandin_seclevel() As String
        Dim commandcom As String
        Dim cmd_idenfchk As String
        Dim cmd_spaceremove As String = cmd_typed_split(1)
        Dim fordisp As String
        Dim angle_b As String = "<%"
        Dim cmd_checkcluser As String = Replace(cmd_typed_split(1), "''", "'") & "%"

        Dim numofcmds As Integer

        ' cmdindex(0) is written into the SQL text and compared with LIKE inside the subquery,
        ' while the typed prefix is bound as a parameter.
        Dim cmd_sele2 As String = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "') "
        Dim sqlcmd = build_command(cmd_sele2, cmd_checkcluser)
        Dim cmdreader As OleDb.OleDbDataReader = sqlcmd.ExecuteReader()
        numofcmds = 0
        While cmdreader.Read 'method to count the available commands
            numofcmds = numofcmds + 1
        End While
        cmdreader.Close()
        'if no command found
        If numofcmds = 0 Then
            commandcom = "Command Not Found"
            ' When no literal command matches, rows whose command begins with "<" are tested in
            ' turn with identfier_syntax_validate. The first that accepts the typed word makes the
            ' result "Identifier".
            sqlcmd = New OleDb.OleDbCommand("SELECT * From commands2 WHERE commands2.command like '" & angle_b & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')", con)
            cmdreader = sqlcmd.ExecuteReader()
            While cmdreader.Read()
                cmd_idenfchk = cmdreader("command")

                fordisp = cmd_typed_split(1)
                If identfier_syntax_validate(cmd_idenfchk, fordisp) Then
                    commandcom = "Identifier"
                    Exit While
                End If
            End While
            cmdreader.Close()
            'if more than one command found
        ElseIf numofcmds >= 2 Then
            ' A typed "rip" or "ospf" that matches several rows is accepted as the first row the
            ' reader returns, since the query has no ORDER BY. Any other multiple match is
            ' reported as ambiguous.
            If cmd_spaceremove = "rip" Or cmd_spaceremove = "ospf" Then
                sqlcmd = build_command(cmd_sele2, cmd_checkcluser)
                cmdreader = sqlcmd.ExecuteReader()
                cmdreader.Read()
                commandcom = "Command Not Found"
                ' As at the first level, a leaf_stmt row is hidden only when the first word is
                ' "edit".
                If cmdreader("leaf_stmt") = False Or cmd_edit <> "edit" Then
                    commandcom = cmdreader("command")
                End If
                cmdreader.Close()
            Else
                commandcom = "Ambigiuos Command"
            End If

        ElseIf numofcmds = 1 Then 'if one command found
            sqlcmd = build_command(cmd_sele2, cmd_checkcluser)
            cmdreader = sqlcmd.ExecuteReader()
            cmdreader.Read()
            commandcom = "Command Not Found"
            If cmdreader("leaf_stmt") = False Or cmd_edit <> "edit" Then
                commandcom = cmdreader("command")
            End If

            cmdreader.Close()
        End If
        Return commandcom
    End Function

    'private check whether the second level cmd matches with typed cmd
    Private Function check_commandin_secondlevel() As String
        Dim commandcom As String
        Dim cmd_checkcluser As String = Replace(cmd_typed_split(1), "''", "'") & "%"
        Dim cmd_spaceremove As String = cmd_typed_split(1)
        Dim numofcmds As Integer

        Dim cmd_sele2 As String = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')"
        Dim sqlcmd = build_command(cmd_sele2, cmd_checkcluser)
        Dim cmdreader As OleDb.OleDbDataReader = sqlcmd.ExecuteReader()
        numofcmds = 0
        While cmdreader.Read 'method to count the available commands
            numofcmds = numofcmds + 1
        End While
        cmdreader.Close()
        'if no command found 
        If numofcmds = 0 Then
            ' cmd_status is preset before the identifier check, which changes it only when it
            ' descends with three or more trailing words.
            cmd_status = "Command Not Found"
            commandcom = anglebrac_checkfor_seclevel()
            'if more than one command found
        ElseIf numofcmds >= 2 Then
            ' Neither branch here assigns commandcom when the word is ambiguous, so the function
            ' returns Nothing and only cmd_status carries "Ambigiuos Command".
            If cmd_spaceremove = "rip" Or cmd_spaceremove = "ospf" Then
                cmd_status = ""
                sqlcmd = build_command(cmd_sele2, cmd_checkcluser)
                cmdreader = sqlcmd.ExecuteReader()
                cmdreader.Read()
                commands(1) = cmdreader("command")
                cmdindex(1) = cmdreader("cmd_index")
                ' Two or more words after the second lead to a full third-level check, and exactly
                ' one leads to resolving that word as the last. A row without nextlevel returns
                ' Nothing.
                If cmdreader("nextlevel") = True And cmd_typed_words >= 2 Then
                    commandcom = check_commandin_thirdlevel()
                ElseIf cmdreader("nextlevel") = False And cmd_typed_words >= 1 Then

                ElseIf cmdreader("nextlevel") = True And cmd_typed_words = 1 Then
                    commandcom = check_nextcommandin_thirdlevel()
                End If
                cmdreader.Close()
            Else

                cmd_status = "Ambigiuos Command"
            End If
            'if precisely one command is found
        ElseIf numofcmds = 1 Then
            cmd_status = ""

            sqlcmd = build_command(cmd_sele2, cmd_checkcluser)
            cmdreader = sqlcmd.ExecuteReader()
            cmdreader.Read()
            commands(1) = cmdreader("command")
            cmdindex(1) = cmdreader("cmd_index")

            If cmdreader("nextlevel") = True And cmd_typed_words >= 2 Then
                commandcom = check_commandin_thirdlevel()

            ElseIf cmdreader("nextlevel") = False And cmd_typed_words >= 1 Then


            ElseIf cmdreader("nextlevel") = True And cmd_typed_words = 1 Then


                commandcom = check_nextcommandin_thirdlevel()
            End If
            cmdreader.Close()
        End If
        Return commandcom
    End Function
    'private to check wether the second level cmd is an identifier
    Private Function anglebrac_checkfor_seclevel() As String
        Dim commandcom As String
        Dim sqlcmd As OleDb.OleDbCommand
        Dim cmdreader As OleDb.OleDbDataReader
        Dim angle_b As String = "<%"
        'checks whether the typed command is an identifier
        sqlcmd = New OleDb.OleDbCommand("SELECT * From commands2 WHERE commands2.command like '" & angle_b & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')", con)
        cmdreader = sqlcmd.ExecuteReader()
        Dim cmd_idenfchk As String
        Dim cmdfordisp As String
        While cmdreader.Read()
            cmd_idenfchk = cmdreader("command")
            cmdfordisp = cmd_typed_split(1)

            If identfier_syntax_validate(cmd_idenfchk, cmdfordisp) Then

                If cmdreader("nextlevel") = True And cmd_typed_words >= 2 Then
                    ' Column 0 of the matched identifier row becomes cmdindex(1), so the
                    ' third-level queries filter on this row as the parent.
                    cmdindex(1) = cmdreader(0)
                    cmd_status = "Command Not Found"
                    commandcom = check_commandin_thirdlevel()
                End If
                If cmdreader("nextlevel") = False And cmd_typed_words >= 1 Then

                ElseIf cmdreader("nextlevel") = True And cmd_typed_words = 1 Then
                    cmdindex(1) = cmdreader(0)
                    commandcom = check_nextcommandin_thirdlevel()
                End If
                ' The loop stops at the first identifier that validates, even if the deeper check
                ' then fails. When none validates, commandcom stays Nothing.
                Exit While
            End If
        End While
        cmdreader.Close()
        Return commandcom
    End Function

    'private to check wether the third level command is not identifier
    Private Function check_nextcommandin_thirdlevel() As String
        Dim commandcom As String
        Dim angle_b As String = "<%"
        Dim cmd_checkcluser As String = Replace(cmd_typed_split(2), "''", "'") & "%"
        Dim numofcmds As Integer

        Dim cmd_sele3 As String = "SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))"


        Dim sqlcmd = build_command(cmd_sele3, cmd_checkcluser)
        Dim cmdreader As OleDb.OleDbDataReader = sqlcmd.ExecuteReader()

        numofcmds = 0
        While cmdreader.Read 'method to count the available commands
            numofcmds = numofcmds + 1
        End While
        cmdreader.Close()
        'if not level 3 command then
        If numofcmds = 0 Then
            ' As at the second level, rows beginning with "<" are validated one by one, and the
            ' first accepted one yields "Identifier".
            commandcom = "Command Not Found"
            sqlcmd = New OleDb.OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & angle_b & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))", con)
            cmdreader = sqlcmd.ExecuteReader()
            Dim cmd_idenfchk As String
            Dim cmdfordisp As String
            While cmdreader.Read()
                cmd_idenfchk = cmdreader("command")
                cmdfordisp = cmd_typed_split(2)

                If identfier_syntax_validate(cmd_idenfchk, cmdfordisp) Then
                    commandcom = "Identifier"
                    Exit While
                End If

            End While
            cmdreader.Close()
            'if ambigiuos command found
        ElseIf numofcmds >= 2 Then
            ' This level has no rip/ospf exception, so any match of two or more rows is ambiguous.
            commandcom = "Ambigiuos Command"
            'if one command found
        ElseIf numofcmds = 1 Then
            sqlcmd = build_command(cmd_sele3, cmd_checkcluser)
            cmdreader = sqlcmd.ExecuteReader()
            cmdreader.Read()
            commandcom = "Command Not Found"
            ' A single match returns its command text unless it is a leaf_stmt and the first word
            ' is "edit", in which case it is treated as not found.
            If cmdreader("leaf_stmt") = False Or cmd_edit <> "edit" Then
                commandcom = cmdreader("command")
            End If

            cmdreader.Close()
        End If
        Return commandcom
    End Function

#End Region

End Class
