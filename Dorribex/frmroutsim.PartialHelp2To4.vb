' Builds help text for the second, third and fourth words of a typed command by matching each word
' against the commands2, commands3 and commands4 tables, whose rows link to their parent level
' through ref and cmd_index. Each level method counts the rows whose command starts with the typed
' word. It then lists the candidates into cmd_help, or records a single match in commands and
' cmdindex and hands off to the next level's method, or, when nothing matches, falls back to an
' angle-bracket method that tests the word against placeholder rows through
' identfier_syntax_validate. The shared arrays cmd_typed_split, commands, cmdindex and cmd_help
' carry state between calls, so cmdindex(1) must be set before the second-level method runs and
' each deeper level relies on the indices stored by the levels above it. All queries run on the
' shared connection con, which has to be open.
Imports System.Data.OleDb
Imports System.IO.StringReader
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Management
Imports System.Runtime.InteropServices
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves word 2 of cmd_typed_split against the commands2 children of the level-1 entry held
    ''' in cmdindex(1). The leaf_stmt argument describes the parent row, and in edit mode a leaf
    ''' parent yields no help at all.
    ''' </summary>
    Private Sub check_help_commandinseclevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim tmpmaxcommand As String
        ' Appending % makes the LIKE a prefix match, so an abbreviation such as "sh" becomes "sh%"
        ' and can hit several commands.
        tmpmaxcommand = cmd_typed_split(2) & "%"
        Dim i As Integer
        Dim query As String = ""
        ' Rows flagged leaf_stmt are suppressed only when the first typed word is edit; in any
        ' other mode this condition is always true.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' The ? is an OleDb positional placeholder filled by the parameter added below, whose
            ' name is ignored. cmdindex(1) is concatenated without wildcards, so the subquery
            ' keeps only the parent whose index equals it.
            query = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
            Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
            ' This first pass only counts candidates; an OleDbDataReader is forward-only, so the
            ' query is executed again in the branches that need the rows.
            Dim rd As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
            While rd.Read
                i = i + 1
            End While
            rd.Close()
            ' No prefix match means the word may be a user-supplied value, so placeholder rows
            ' starting with < are tried instead.
            If i = 0 Then
                anglebrac_checkfor_helpcmdinseclevel_withoutspace()
            ElseIf i >= 2 Then
                cmd = New System.Data.OleDb.OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
                rd = cmd.ExecuteReader()

                ' When word 2 is the last word, every candidate is offered as a completion.
                If UBound(cmd_typed_split) = 2 Then
                    While rd.Read
                        If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                            ' The end_cmd row stands for finishing the command and is shown to the
                            ' user as carriage return.
                            If rd.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & rd.Item("command")
                            End If
                            ' Pads to column 40 measured from the stored name, so "show" (4
                            ' characters) gets 36 spaces; for end_cmd the padding is 33 although
                            ' "carriage return" is printed, so that description starts further
                            ' right.
                            cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                        End If
                    End While
                    rd.Close()
                ElseIf UBound(cmd_typed_split) > 2 Then
                    While rd.Read
                        If StrComp(rd.Item("command").ToString(), cmd_typed_split(2), CompareMethod.Text) = 0 Then
                            ' commands is indexed one below the word: word 2 fills commands(1),
                            ' while its table index goes to cmdindex(2), which the level-3 queries
                            ' use.
                            commands(1) = rd.Item("command")
                            cmdindex(2) = rd.Item("cmd_index")
                            If rd.Item("nextlevel") = True Then
                                check_help_commandinthirdlevel_withoutspace(rd.Item("leaf_stmt"))
                            End If
                            Exit While
                        End If
                    End While
                    rd.Close()
                End If

            ElseIf i = 1 Then
                ' A unique match accepts the typed prefix as that command even when it is
                ' abbreviated, and stores the table's full name.
                cmd = New System.Data.OleDb.OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
                rd = cmd.ExecuteReader()
                ' This Read finds a row because the counting pass saw exactly one, provided the
                ' table is unchanged in between.
                rd.Read()
                commands(1) = rd.Item("command")
                cmdindex(2) = rd.Item("cmd_index")

                ' Descends only if the row has children and more words remain; the GoTo skips this
                ' level's help and goes straight to closing the reader.
                If rd.Item("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                    cmdindex(2) = rd.Item("cmd_index")
                    ' Reassigning the ByVal parameter affects only this call; it passes the
                    ' matched row's own leaf flag down.
                    leaf_stmt = rd.Item("leaf_stmt")
                    check_help_commandinthirdlevel_withoutspace(leaf_stmt)
                    GoTo a
                ElseIf rd.Item("nextlevel") = False And UBound(cmd_typed_split) > 2 Then
                    GoTo a
                End If
                ' Word 2 is the last word, so the single match is listed in the same format as the
                ' ambiguous case.
                If UBound(cmd_typed_split) = 2 Then
                    If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                        If rd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & rd.Item("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                    End If

                End If
' Every path through the single-match branch ends here, so the reader is closed before returning.
a:
                rd.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fallback for word 2 when no command name starts with it: scans commands2 children of
    ''' cmdindex(1) whose name starts with &lt;, and accepts the first one whose syntax check passes
    ''' for the typed text.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseclevel_withoutspace()


        Dim tmpmaxcommand As String
        tmpmaxcommand = "<%"
        ' The pattern concatenated here is the fixed literal <%, not user text; the typed word is
        ' only checked afterward.
        Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT * From commands2 WHERE command like '" & tmpmaxcommand & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') ", con)
        Dim rd As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
        While rd.Read
            Dim maxstr As String = rd.Item("command")
            Dim onestr As String = cmd_typed_split(2)
            ' maxstr is the placeholder definition from the table and onestr the typed word; rows
            ' are tried in reader order and the first true result wins.
            If identfier_syntax_validate(maxstr, onestr) = True Then
                ' Stores the user's own value rather than the placeholder name, unlike the prefix
                ' path, which stores the table's command.
                commands(1) = cmd_typed_split(2)

                ' cmdindex(2) is set only when descending; when word 2 is last, only commands(1)
                ' is updated.
                If rd.Item("nextlevel") = True And UBound(cmd_typed_split) > 2 Then

                    cmdindex(2) = rd.Item("cmd_index")
                    Call check_help_commandinthirdlevel_withoutspace(rd.Item("leaf_stmt"))
                End If
                ' The help line shows the placeholder name and its description, not the typed
                ' value.
                If UBound(cmd_typed_split) = 2 Then
                    If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                        If rd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & rd.Item("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                    End If
                End If

                If rd.Item("nextlevel") = False And UBound(cmd_typed_split) > 2 Then

                End If

                ' Stops after the first accepted placeholder, so later rows that would also
                ' validate are ignored; if none passes, cmd_help is left unchanged.
                Exit While
            End If
        End While
        rd.Close()
    End Sub

    ''' <summary>
    ''' Same algorithm one level down: word 3 is matched against commands3 rows whose parent is
    ''' cmdindex(2), itself a child of cmdindex(1). For an ambiguous word, the re-query runs only
    ''' inside the UBound = 3 check.
    ''' </summary>
    Private Sub check_help_commandinthirdlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim tmpmaxcommand As String
        tmpmaxcommand = cmd_typed_split(3) & "%"
        Dim i As Integer
        Dim query As String = ""
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' The nested IN clauses pin both ancestors, so a commands3 row is only found under the
            ' exact level-2 and level-1 entries chosen earlier.
            query = "SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
            Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
            Dim rd As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
            While rd.Read
                i = i + 1
            End While
            rd.Close()
            If i = 0 Then
                Call anglebrac_checkfor_helpcmdinthirdlevel_withoutspace()
            ElseIf i >= 2 Then
                ' With several candidates and word 3 as the last word, every candidate passing the
                ' edit filter is listed.
                If UBound(cmd_typed_split) = 3 Then

                    cmd = New System.Data.OleDb.OleDbCommand(query, con)
                    cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
                    rd = cmd.ExecuteReader()
                    While rd.Read
                        If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                            If rd.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & rd.Item("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                        End If
                    End While
                    rd.Close()
                ElseIf UBound(cmd_typed_split) > 3 Then

                End If
            ElseIf i = 1 Then
                ' Re-executes the query because the counting reader above was already consumed and
                ' closed.
                cmd = New System.Data.OleDb.OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
                rd = cmd.ExecuteReader()
                rd.Read()
                ' Word 3 goes to commands(2) and cmdindex(3); the latter feeds the level-4
                ' subquery.
                commands(2) = rd.Item("command")
                cmdindex(3) = rd.Item("cmd_index")
                ' Same descend-or-stop rule as level 2, with the threshold moved to UBound = 3.
                If rd.Item("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                    cmdindex(3) = rd.Item("cmd_index")
                    leaf_stmt = rd.Item("leaf_stmt")
                    check_help_commandinfourthlevel_withoutspace(rd.Item("leaf_stmt"))
                    GoTo a
                ElseIf rd.Item("nextlevel") = False And UBound(cmd_typed_split) > 3 Then
                    GoTo a
                End If

                If UBound(cmd_typed_split) = 3 Then
                    If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                        If rd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & rd.Item("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                    End If

                End If
' Closing here covers the descend, stop and help-output paths alike.
a:
                rd.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Placeholder fallback for word 3, restricted to commands3 rows under the chosen level-2 and
    ''' level-1 entries.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirdlevel_withoutspace()


        Dim tmpmaxcommand As String
        tmpmaxcommand = "<%"
        Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT * From commands3 WHERE commands3.command like '" & tmpmaxcommand & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) ", con)
        Dim rd As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
        While rd.Read
            Dim maxstr As String = rd.Item("command")
            Dim onestr As String = cmd_typed_split(3)
            If identfier_syntax_validate(maxstr, onestr) = True Then
                ' The typed value, not the placeholder name, becomes commands(2).
                commands(2) = cmd_typed_split(3)

                If rd.Item("nextlevel") = True And UBound(cmd_typed_split) > 3 Then

                    cmdindex(3) = rd.Item("cmd_index")
                    Call check_help_commandinfourthlevel_withoutspace(rd.Item("leaf_stmt"))
                End If
                If UBound(cmd_typed_split) = 3 Then
                    If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                        If rd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & rd.Item("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                    End If
                End If

                If rd.Item("nextlevel") = False And UBound(cmd_typed_split) > 3 Then

                End If

                ' Only the first validated placeholder is used.
                Exit While
            End If
        End While
        rd.Close()
    End Sub
    ''' <summary>
    ''' Resolves word 4 against commands4, whose rows are constrained through all three ancestor
    ''' indices cmdindex(3), cmdindex(2) and cmdindex(1).
    ''' </summary>
    Private Sub check_help_commandinfourthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim tmpmaxcommand As String
        tmpmaxcommand = cmd_typed_split(4) & "%"
        Dim query As String = ""
        Dim i As Integer
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then


            ' Three nested subqueries: commands4.ref must be a commands3 index equal to
            ' cmdindex(3) whose own ref chain matches cmdindex(2) and then cmdindex(1).
            query = "SELECT * From commands4 WHERE commands4.command like ? and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "
            Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
            Dim rd As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
            While rd.Read
                i = i + 1
            End While
            rd.Close()
            If i = 0 Then
                Call anglebrac_checkfor_helpcmdinfourthlevel_withoutspace()
            ElseIf i >= 2 Then
                ' Candidates are listed only when word 4 is the last word.
                If UBound(cmd_typed_split) = 4 Then
                    cmd = New System.Data.OleDb.OleDbCommand(query, con)
                    cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
                    rd = cmd.ExecuteReader()
                    While rd.Read
                        If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                            If rd.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & rd.Item("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                        End If
                    End While
                    rd.Close()
                ElseIf UBound(cmd_typed_split) > 4 Then

                End If
            ElseIf i = 1 Then
                cmd = New System.Data.OleDb.OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("@command", tmpmaxcommand)
                rd = cmd.ExecuteReader()
                rd.Read()
                ' Word 4 fills commands(3) and cmdindex(4); with further words and a next level,
                ' control passes to check_help_commandinfifthlevel_withoutspace.
                commands(3) = rd.Item("command")
                cmdindex(4) = rd.Item("cmd_index")
                If rd.Item("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmdindex(4) = rd.Item("cmd_index")
                    leaf_stmt = rd.Item("leaf_stmt")
                    check_help_commandinfifthlevel_withoutspace(leaf_stmt)
                    GoTo a
                ElseIf rd.Item("nextlevel") = False And UBound(cmd_typed_split) > 4 Then
                    GoTo a
                End If
                ' Word 4 is last, so the single match's help line is appended.
                If UBound(cmd_typed_split) = 4 Then
                    If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                        If rd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & rd.Item("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                    End If

                End If
a:
                rd.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Placeholder fallback for word 4; it updates commands(3) with the typed text and sets
    ''' cmdindex(4) only when it descends.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfourthlevel_withoutspace()


        Dim tmpmaxcommand As String
        tmpmaxcommand = "<%"
        Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT * From commands4 WHERE commands4.command like '" & tmpmaxcommand & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) ", con)
        Dim rd As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
        While rd.Read
            Dim maxstr As String = rd.Item("command")
            Dim onestr As String = cmd_typed_split(4)
            If identfier_syntax_validate(maxstr, onestr) = True Then
                commands(3) = cmd_typed_split(4)

                If rd.Item("nextlevel") = True And UBound(cmd_typed_split) > 4 Then

                    cmdindex(4) = rd.Item("cmd_index")
                    Call check_help_commandinfifthlevel_withoutspace(rd.Item("leaf_stmt"))
                End If
                ' Help for the placeholder is added only when word 4 ends the typed command.
                If UBound(cmd_typed_split) = 4 Then
                    If rd.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then


                        If rd.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & rd.Item("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(rd.Item("command"))) & rd.Item("command_desc")
                    End If
                End If

                If rd.Item("nextlevel") = False And UBound(cmd_typed_split) > 4 Then

                End If

                ' Exit While stops at the first validated placeholder, leaving the reader to be
                ' closed below.
                Exit While
            End If
        End While
        rd.Close()
    End Sub

End Class
