' Builds context help text for a command typed as space-separated tokens, resolving tokens five
' through seven against tables commands5 to commands7 of a command tree held in an OLE DB
' database. Each level's check method counts rows whose name starts with the typed token and whose
' parent chain matches the indexes already stored in cmdindex. It then lists the candidates,
' descends to the next level, or falls back to an angle-bracket search that matches placeholder
' rows through identfier_syntax_validate. Output accumulates in the shared cmd_help string, while
' commands and cmdindex record what each level resolved, so every lower position of cmdindex must
' be filled before a level runs. The chain runs fifth, sixth, seventh, then hands off to an
' eighth-level method.
Imports System
Imports System.Threading.Thread
Imports System.Net.Sockets
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "declare"
#End Region
    ''' <summary>
    ''' Resolves the token at index 5 of cmd_typed_split. leaf_stmt is the previous level's leaf
    ''' flag; when the first token is "edit", a leaf parent stops the search and nothing is added to
    ''' cmd_help.
    ''' </summary>
    Private Sub check_help_commandinfifthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim is_cmdvalid As Integer
        Dim cmd_value As String
        Dim sql_query As String
        Dim ocmd As OleDbCommand
        Dim ord As OleDbDataReader
        ' The trailing % makes this a prefix search, so an abbreviated token such as "ab" matches
        ' both "abc" and "abd".
        cmd_value = cmd_typed_split(5) & "%"
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' The nested IN subqueries keep only rows whose ref chain leads back through the
            ' indexes resolved at levels one to four, so the same name under another parent is not
            ' counted; only the typed token goes in through the ? parameter.
            sql_query = "SELECT * From commands5 WHERE commands5.command like ? and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) " ' perform query for fifth level cmds
            ocmd = New OleDbCommand(sql_query, con)
            ocmd.Parameters.AddWithValue("@command", cmd_value)
            ' This first pass only counts matches; the data reader is forward-only, so each branch
            ' below runs the same query again to read the rows it needs.
            ord = ocmd.ExecuteReader
            While ord.Read = True
                is_cmdvalid = is_cmdvalid + 1
            End While
            ord.Close()
            ' Zero prefix matches means the token is not a keyword at this level, so it may be a
            ' value for a placeholder row.
            If is_cmdvalid = 0 Then
                anglebrac_checkfor_helpcmdinfifthlevel_withoutspace()
            ElseIf is_cmdvalid >= 2 Then
                ' Two or more candidates make the token ambiguous; they are listed only when it is
                ' the last typed token (upper bound 5), and nothing is added if more tokens
                ' follow.
                If UBound(cmd_typed_split) = 5 Then
                    ocmd = New OleDbCommand(sql_query, con)
                    ocmd.Parameters.AddWithValue("@command", cmd_value)
                    ord = ocmd.ExecuteReader
                    While ord.Read = True
                        ' In edit mode leaf rows are left out of the list; in every other mode all
                        ' candidates are shown.
                        If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                            ' The end_cmd row marks that the command may end here and is shown as
                            ' "carriage return" instead of its stored name.
                            If ord.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ord.Item("command")
                            End If


                            ' Pads the displayed text to 40 characters so descriptions line up:
                            ' "carriage return" (15 characters) gets 25 spaces and a 3-character
                            ' name gets 37. Names must stay within 40 characters, since Space
                            ' rejects a negative count.
                            cmd_help = cmd_help & Space(40 - Len(If(ord.Item("command") = "end_cmd", "carriage return", CStr(ord.Item("command"))))) & ord.Item("command_desc")
                        End If
                    End While
                    ord.Close()
                ElseIf UBound(cmd_typed_split) > 5 Then
                End If
            ElseIf is_cmdvalid = 1 Then
                '=====================================this segment is checking for same command in another table without using cmd_lib table
                ocmd = New OleDbCommand(sql_query, con)
                ocmd.Parameters.AddWithValue("@command", cmd_value)
                ord = ocmd.ExecuteReader
                ' Exactly one row matched in the counting pass, so a single Read positions the
                ' reader on it.
                ord.Read()
                ' The full stored name is recorded even when only a prefix was typed, and
                ' cmdindex(5) becomes the parent key for the sixth-level query.
                Me.commands(4) = ord.Item("command")
                Me.cmdindex(5) = ord.Item("cmd_index")

                ' Descends only when the row has children and more tokens follow; with more tokens
                ' but no next level nothing is added, and the last-token case is handled below.
                If ord.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = ord.Item("cmd_index")
                    leaf_stmt = ord.Item("leaf_stmt")
                    check_help_commandinsixthlevel_withoutspace(leaf_stmt)
                ElseIf ord.Item("nextlevel") = False And UBound(cmd_typed_split) > 5 Then
                Else
                    ' The unique match is listed only when it is the last token, giving help for a
                    ' completed keyword.
                    If UBound(cmd_typed_split) = 5 Then
                        If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                            If ord.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ord.Item("command")
                            End If

                            cmd_help = cmd_help & Space(40 - Len(If(ord.Item("command") = "end_cmd", "carriage return", CStr(ord.Item("command"))))) & ord.Item("command_desc")
                        End If
                    End If
                End If

                ' Closed only after any deeper call has returned, so this reader stays open while
                ' the deeper levels run their queries.
                ord.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fallback for a fifth token that matched no keyword: it scans this level's rows whose names
    ''' begin with "&lt;" under the same parent chain and accepts the first one that
    ''' identfier_syntax_validate reports as matching the typed token.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinfifthlevel_withoutspace()
        Dim ord As OleDbDataReader
        Dim cmd_value As String
        Dim sql_query As String
        Dim ocmd As OleDbCommand
        cmd_value = "<%"
        ' The pattern is a fixed literal rather than typed text, so it is built into the SQL
        ' string and the command has no parameters.
        sql_query = "SELECT * From commands5 WHERE commands5.command like '" & cmd_value & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) " ' perform query for fifth level cmds
        ocmd = New OleDbCommand(sql_query, con)
        ord = ocmd.ExecuteReader
        While ord.Read = True 'use this loop when using <%> for checking help cmd
            '=====================================this segment is checking for same command in another table without using cmd_lib table
            Dim cmd_indd As String = ord.Item("command")
            Dim led As String = cmd_typed_split(5)
            ' A True result means the typed token fits the syntax of this placeholder row.
            Dim check_val As Boolean = identfier_syntax_validate(cmd_indd, led)

            If check_val = True Then ' if function returns true it means that syntax matched
                ' Records the typed value itself, not the placeholder name, as the fifth-level
                ' command.
                commands(4) = cmd_typed_split(5)
                ' When the placeholder has children and more tokens follow, resolution continues
                ' at the sixth level with this row's leaf flag.
                If ord.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmdindex(5) = ord.Item("cmd_index")
                    check_help_commandinsixthlevel_withoutspace(ord.Item("leaf_stmt"))
                End If

                '==================================if cmd_help and there is no next level it print its commands here
                If UBound(cmd_typed_split) = 5 Then
                    ' When the placeholder is the last token, its own line is added with the same
                    ' edit-mode leaf filter as the keyword path.
                    If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                        If ord.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & ord.Item("command")
                        End If


                        ' Padding here is computed from the stored name, so an end_cmd row gets 33
                        ' spaces (40 minus 7).
                        cmd_help = cmd_help & Space(40 - Len(ord.Item("command"))) & ord.Item("command_desc")
                    End If
                End If
                If ord.Item("nextlevel") = False And UBound(cmd_typed_split) > 5 Then
                End If
                ' Only the first placeholder that validates is used, so row order decides between
                ' placeholders that could both accept the token.
                Exit While
            End If
        End While
        ' If no placeholder validates, the loop ends without changing cmd_help, commands or
        ' cmdindex.
        ord.Close()
    End Sub
    ''' <summary>
    ''' Sixth-level counterpart of the fifth-level check: it reads token 6, queries commands6 under
    ''' the parent chain cmdindex(1) to cmdindex(5), and on a unique match with more tokens passes
    ''' control to the seventh level.
    ''' </summary>
    Private Sub check_help_commandinsixthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim is_cmdvalid As Integer
        Dim cmd_value As String
        Dim sql_query As String = ""
        Dim ocmd As OleDbCommand
        Dim ord As OleDbDataReader
        ' Both fifth-level callers reach this method only when the upper bound of cmd_typed_split
        ' is greater than 5, so index 6 exists.
        cmd_value = cmd_typed_split(6) & "%"
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Adds commands5 to the ancestry chain, so cmdindex(5) must already hold the row
            ' resolved at the fifth level.
            sql_query = "SELECT * From commands6 WHERE commands6.command like ? and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))" ' perform query for sixth level cmds
            ocmd = New OleDbCommand(sql_query, con)
            ocmd.Parameters.AddWithValue("@command", cmd_value)
            ord = ocmd.ExecuteReader
            While ord.Read = True
                is_cmdvalid = is_cmdvalid + 1
            End While
            ord.Close()
            If is_cmdvalid = 0 Then
                anglebrac_checkfor_helpcmdinsixthlevel_withoutspace()
            ElseIf is_cmdvalid >= 2 Then
                ' Ambiguous prefixes are listed only when the sixth token is the last one typed.
                If UBound(cmd_typed_split) = 6 Then
                    ocmd = New OleDbCommand(sql_query, con)
                    ocmd.Parameters.AddWithValue("@command", cmd_value)
                    ord = ocmd.ExecuteReader
                    While ord.Read = True
                        If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                            If ord.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ord.Item("command")
                            End If


                            ' Padding follows the stored name's length, so an end_cmd row is
                            ' followed by 33 spaces while other names reach column 40.
                            cmd_help = cmd_help & Space(40 - Len(ord.Item("command"))) & ord.Item("command_desc")
                        End If
                    End While
                    ord.Close()
                ElseIf UBound(cmd_typed_split) > 6 Then
                End If
            ElseIf is_cmdvalid = 1 Then
                '=====================================this segment is checking for same command in another table without using cmd_lib table
                ocmd = New OleDbCommand(sql_query, con)
                ocmd.Parameters.AddWithValue("@command", cmd_value)
                ord = ocmd.ExecuteReader
                ' The count was exactly one, so this Read lands on that row; commands(5) and
                ' cmdindex(6) then record it for the seventh level.
                ord.Read()
                Me.commands(5) = ord.Item("command")
                Me.cmdindex(6) = ord.Item("cmd_index")

                ' Moves to the seventh level only if this row has a next level and a seventh token
                ' exists.
                If ord.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = ord.Item("cmd_index")
                    leaf_stmt = ord.Item("leaf_stmt")
                    check_help_commandinseventhlevel_withoutspace(leaf_stmt)
                ElseIf ord.Item("nextlevel") = False And UBound(cmd_typed_split) > 6 Then
                Else
                    If UBound(cmd_typed_split) = 6 Then
                        If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                            If ord.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ord.Item("command")
                            End If

                            cmd_help = cmd_help & Space(40 - Len(ord.Item("command"))) & ord.Item("command_desc")
                        End If
                    End If
                End If

                ord.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Placeholder fallback for the sixth token, matching rows of commands6 whose names begin with
    ''' "&lt;" under the resolved parents and stopping at the first that validates.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinsixthlevel_withoutspace()
        Dim ord As OleDbDataReader
        Dim cmd_value As String
        Dim sql_query As String
        Dim ocmd As OleDbCommand
        cmd_value = "<%"
        ' The "<%" literal selects only placeholder rows; the ancestry chain is the same as in the
        ' sixth-level keyword query.
        sql_query = "SELECT * From commands6 WHERE commands6.command like '" & cmd_value & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) " ' perform query for sixth level cmds
        ocmd = New OleDbCommand(sql_query, con)
        ord = ocmd.ExecuteReader
        While ord.Read = True 'use this loop when using <%> for checking help cmd
            '=====================================this segment is checking for same command in another table without using cmd_lib table
            Dim cmd_indd As String = ord.Item("command")
            Dim led As String = cmd_typed_split(6)
            Dim check_val As Boolean = identfier_syntax_validate(cmd_indd, led)

            If check_val = True Then ' if function returns true it means that syntax matched
                commands(5) = cmd_typed_split(6)
                If ord.Item("nextlevel") = True And UBound(cmd_typed_split) > 6 Then
                    cmdindex(6) = ord.Item("cmd_index")
                    check_help_commandinseventhlevel_withoutspace(ord.Item("leaf_stmt"))
                End If

                '==================================if cmd_help and there is no next level it print its commands here
                If UBound(cmd_typed_split) = 6 Then
                    If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                        If ord.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & ord.Item("command")
                        End If


                        cmd_help = cmd_help & Space(40 - Len(ord.Item("command"))) & ord.Item("command_desc")
                    End If
                End If
                If ord.Item("nextlevel") = False And UBound(cmd_typed_split) > 6 Then
                End If
                ' Leaves the loop after the first accepted placeholder, whether or not it produced
                ' help or a deeper call.
                Exit While
            End If
        End While
        ord.Close()
    End Sub
    ''' <summary>
    ''' Seventh-level check, one step deeper: token 7, table commands7, a parent chain of six
    ''' indexes, and the eighth-level method as the next step.
    ''' </summary>
    Private Sub check_help_commandinseventhlevel_withoutspace(ByVal leaf_stmt As Boolean)

        Dim cmd_value As String = cmd_typed_split(7) & "%"
        Dim sql_query As String = ""
        Dim is_cmdvalid As Integer = 0
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            ' Six nested subqueries tie each candidate to the full path already resolved, from
            ' cmdindex(1) to cmdindex(6).
            sql_query = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
            Dim ocmd As OleDbCommand = New OleDbCommand(sql_query, con)
            ocmd.Parameters.AddWithValue("@command", cmd_value)
            Dim ord As OleDbDataReader = ocmd.ExecuteReader
            While ord.Read = True
                is_cmdvalid = is_cmdvalid + 1
            End While
            ord.Close()
            If is_cmdvalid = 0 Then
                ' Placeholder fallback when no keyword at this level starts with the seventh
                ' token.
                anglebrac_checkfor_helpcmdinseventhlevel_withoutspace()
            ElseIf is_cmdvalid >= 2 Then
                ' An upper bound of 7 means the seventh token is the last one typed, the only case
                ' where ambiguous candidates are listed.
                If UBound(cmd_typed_split) = 7 Then
                    ocmd = New OleDbCommand(sql_query, con)
                    ocmd.Parameters.AddWithValue("@command", cmd_value)
                    ord = ocmd.ExecuteReader
                    While ord.Read = True
                        If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                            If ord.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ord.Item("command")
                            End If


                            cmd_help = cmd_help & Space(40 - Len(ord.Item("command"))) & ord.Item("command_desc")
                        End If
                    End While
                    ord.Close()
                ElseIf UBound(cmd_typed_split) > 7 Then
                End If
            ElseIf is_cmdvalid = 1 Then
                '=====================================this segment is checking for same command in another table without using cmd_lib table
                ocmd = New OleDbCommand(sql_query, con)
                ocmd.Parameters.AddWithValue("@command", cmd_value)
                ord = ocmd.ExecuteReader
                ' Reads the single matching row to store its full name in commands(6) and its key
                ' in cmdindex(7), which the eighth-level query depends on.
                ord.Read()
                Me.commands(6) = ord.Item("command")
                Me.cmdindex(7) = ord.Item("cmd_index")

                ' With children and an eighth token present, resolution continues at the next
                ' level with this row's leaf flag.
                If ord.Item("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = ord.Item("cmd_index")
                    leaf_stmt = ord.Item("leaf_stmt")
                    check_help_commandineighthlevel_withoutspace(leaf_stmt)
                ElseIf ord.Item("nextlevel") = False And UBound(cmd_typed_split) > 7 Then
                Else
                    If UBound(cmd_typed_split) = 7 Then
                        If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                            If ord.Item("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & ord.Item("command")
                            End If

                            cmd_help = cmd_help & Space(40 - Len(ord.Item("command"))) & ord.Item("command_desc")
                        End If
                    End If
                End If

                ord.Close()
            End If
        End If



    End Sub

    ''' <summary>
    ''' Placeholder fallback for the seventh token, using rows of commands7 whose names begin with
    ''' "&lt;" under the resolved parent chain.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseventhlevel_withoutspace()


        Dim cmd_value As String = "<%"
        Dim sql_query As String = "SELECT * From commands7 WHERE commands7.command like '" & cmd_value & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))) "
        Dim ocmd As OleDbCommand = New OleDbCommand(sql_query, con)
        Dim ord As OleDbDataReader = ocmd.ExecuteReader
        While ord.Read = True 'use this loop when using <%> for checking help cmd
            '=====================================this segment is checking for same command in another table without using cmd_lib table
            Dim cmd_indd As String = ord.Item("command")
            Dim led As String = cmd_typed_split(7)
            Dim check_val As Boolean = identfier_syntax_validate(cmd_indd, led)

            If check_val = True Then ' if function returns true it means that syntax matched
                ' The typed value, not the placeholder pattern, becomes commands(6).
                commands(6) = cmd_typed_split(7)
                If ord.Item("nextlevel") = True And UBound(cmd_typed_split) > 7 Then
                    cmdindex(7) = ord.Item("cmd_index")
                    ' The eighth level receives this row's leaf flag, which in edit mode decides
                    ' whether that level searches at all.
                    check_help_commandineighthlevel_withoutspace(ord.Item("leaf_stmt"))
                End If

                '==================================if cmd_help and there is no next level it print its commands here
                If UBound(cmd_typed_split) = 7 Then
                    If ord.Item("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then 'check for command which is not leaf_statement cmds or which are not showing with their arguments on other modes
                        If ord.Item("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & ord.Item("command")
                        End If


                        ' Reached only when the seventh token is last and passes the edit-mode
                        ' leaf filter; padding follows the stored name length.
                        cmd_help = cmd_help & Space(40 - Len(ord.Item("command"))) & ord.Item("command_desc")
                    End If
                End If
                If ord.Item("nextlevel") = False And UBound(cmd_typed_split) > 7 Then
                End If
                Exit While
            End If
        End While
        ' Closed after any eighth-level call returns, so the reader stays open through the deeper
        ' queries.
        ord.Close()
    End Sub

End Class
