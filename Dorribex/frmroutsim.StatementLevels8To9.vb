' Matches the eighth and ninth words of a typed configuration command against a tree of command
' tables, one table per level, where each row points to its parent row through ref. Every lookup
' is a nested query that pins the parent levels to the cmdindex values picked earlier, so a word
' only matches under its own path. When a word matches, its row goes into the form's shared
' commands, cmd_smae_hier, blnLeafStmt and cmdindex arrays. The preceding words are then passed to
' config_modify or config_rename_check, and control moves on to the next level, an end-command
' check or a placeholder match. The methods must run in level order, because each one reads
' cmdindex entries written by earlier levels. Results come back through cmd_status, and through
' statementpathcheck set to False when a rename or annotate check fails.
Imports System.Data.OleDb

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "Class Variables"

#End Region

#Region " 8 Levels"

#Region " Check for optional <end-cmd>,if found then config else prompt for next cmd"
    ''' <summary>
    ''' Runs when the typed words stop before level 8. It asks whether the current level-7 row has
    ''' an end_cmd child. leaf_stmt and nxtcmdher are the parent row's flags, and they decide the
    ''' status when no such child exists.
    ''' </summary>
    Private Sub checkfor_endcommandin_eighthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim endcmd As String = "end_cmd"
        Dim sqleighth As String
        Dim previousCommand As String
        ' The LIKE pattern has no %, but the underscore in end_cmd is itself a single-character
        ' wildcard under the same LIKE syntax that gives % its meaning elsewhere in this file.
        sqleighth = "SELECT * From commands8 WHERE commands8.command like '" & endcmd & "' and ref in" _
                    & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in" _
                    & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in" _
                    & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in" _
                    & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" _
                    & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" _
                    & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" _
                    & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
        Dim eighthlvl_cmd1cmd As New OleDbCommand(sqleighth, con)
        Dim eighthread As OleDbDataReader = eighthlvl_cmd1cmd.ExecuteReader
        ' Only existence matters here, so the reader is closed at once before the shared state is
        ' rebuilt.
        If eighthread.HasRows = True Then
            eighthread.Close()
            cmd_status = ""
            ' Blanks every routvbles slot so nothing from an earlier level's lookup is left before
            ' find_rout_vbles runs with this query.
            For j As Integer = 0 To UBound(routvbles)
                routvbles(j) = ""
            Next
            find_rout_vbles(sqleighth)
            ' The words before the end point are joined with single spaces, for example "a b c d
            ' e" for tokens 1 to 5.
            previousCommand = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)
            ' Token 6 is added only when the flags saved at indices 4 and 5 by earlier levels say
            ' the path continues through it.
            If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                previousCommand = previousCommand & " " & cmd_typed_split(6)
            End If
            ' rename and annotate are checked instead of modified, and the third argument is empty
            ' because no final word is being set.
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                ' A failed check stops the whole statement walk through statementpathcheck before
                ' anything else runs.
                If config_rename_check(routvbles, previousCommand, "") = False Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else
                config_modify(routvbles, previousCommand, "")
            End If
        Else
            eighthread.Close()
            ' With no end_cmd child, edit cannot stop on a leaf row. Otherwise the status is
            ' cleared only for verbs other than set when nxtcmdher is False. In every other case
            ' the caller's status, such as "Incomplete Command", stays as it was.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If
    End Sub
#End Region

#Region " Check for command in eighth level"
    ''' <summary>
    ''' Resolves token 8 under the path chosen so far. leaf_stmt is the leaf flag of the matched
    ''' level-7 row.
    ''' </summary>
    Private Sub check_commandineigthlevel(ByVal leaf_stmt As Boolean)
        Dim eigth_lvlcmd As String
        Dim counter As Integer = 0
        Dim sqleigth_lvl As String
        Dim eigthlvl_cmd As OleDbCommand
        Dim eighlvl_rd As OleDbDataReader
        Dim previousConfig As String
        ' Doubles single quotes so the word stays inside the SQL string literal, and appends % for
        ' a prefix match. For example, o'x becomes o''x%.
        eigth_lvlcmd = Replace(cmd_typed_split(8), "'", "''") & "%"
        ' This default stays if nothing below changes it.
        cmd_status = "Command Not Found"
        ' edit may not descend below a leaf row. Every other verb may.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            sqleigth_lvl = "SELECT * From commands8 WHERE commands8.command like '" + eigth_lvlcmd + "' and ref in" _
       + "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in" _
       + "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in" _
       + "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' and ref in" _
       + "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" _
       + "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" _
       + "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" _
       + "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))) "
            eigthlvl_cmd = New OleDbCommand(sqleigth_lvl, con)
            eighlvl_rd = eigthlvl_cmd.ExecuteReader
            ' An OleDbDataReader gives no row count, so every row is read to count the prefix
            ' matches.
            Do While eighlvl_rd.Read = True
                counter = counter + 1
            Loop
            eighlvl_rd.Close()
            ' No keyword matched, so the word may be a value for a placeholder row such as
            ' <identifier>. The status set here stays if no placeholder accepts it.
            If counter = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_eighthlevel()
            ElseIf counter >= 2 Then
                ' A prefix such as "a" that fits two keywords cannot be resolved.
                cmd_status = "Ambigiuos Command"
            ElseIf counter = 1 Then
                ' The counting reader was consumed and closed, so the same query is run again to
                ' read the single matching row.
                eigthlvl_cmd = New OleDbCommand(sqleigth_lvl, con)
                eighlvl_rd = eigthlvl_cmd.ExecuteReader
                eighlvl_rd.Read()
                cmd_status = ""
                ' Level-8 data is stored at index 7 of commands, cmd_smae_hier and blnLeafStmt,
                ' but at index 8 of cmdindex. The later levels read these positions.
                commands(7) = eighlvl_rd("command")
                cmd_smae_hier(7) = eighlvl_rd("nextcmd_same_hierarchy")
                blnLeafStmt(7) = eighlvl_rd("leaf_stmt")
                cmdindex(8) = eighlvl_rd("cmd_index")
                ' Runs before routvbles is rebuilt, using the flags just stored for this level.
                ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                For i As Integer = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(sqleigth_lvl)
                ' Joins tokens 1 to 6 into the path passed as context, with token 7 added when the
                ' flags stored earlier at indices 5 and 6 require it. Token 8 goes separately as
                ' the value.
                previousConfig = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) _
                                 & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) _
                                 & " " & cmd_typed_split(6)
                If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                    previousConfig = previousConfig & " " & cmd_typed_split(7)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, previousConfig, cmd_typed_split(8)) = False Then
                        statementpathcheck = False
                        eighlvl_rd.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, previousConfig, cmd_typed_split(8))
                End If
                ' The four branches cover two cases: whether the row has children, and whether
                ' more words follow token 8 (UBound above 8) or token 8 is the last word (UBound
                ' 8).
                If eighlvl_rd("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                    cmdindex(8) = eighlvl_rd("cmd_index")
                    leaf_stmt = eighlvl_rd("leaf_stmt")
                    check_commandinninethlevel(leaf_stmt)
                ElseIf eighlvl_rd("nextlevel") = False And UBound(cmd_typed_split) >= 9 Then
                    cmd_status = "Command Not Found"
                ElseIf eighlvl_rd("nextlevel") = False And UBound(cmd_typed_split) = 8 Then
                    ' When token 8 ends the command on a childless row, edit fails if that row is
                    ' a leaf.
                    If cmd_typed_split(0) = "edit" And eighlvl_rd("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        ' The hierarchy check and the config call run a second time for this row
                        ' with the same arguments built above.
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                        For i As Integer = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(sqleigth_lvl)
                        previousConfig = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) _
                                         & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) _
                                         & " " & cmd_typed_split(6)
                        If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                            previousConfig = previousConfig & " " & cmd_typed_split(7)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, previousConfig, cmd_typed_split(8)) = False Then
                                statementpathcheck = False
                                eighlvl_rd.Close()
                                Exit Sub
                            End If
                        Else
                            config_modify(routvbles, previousConfig, cmd_typed_split(8))
                        End If
                    End If
                ElseIf eighlvl_rd("nextlevel") = True And UBound(cmd_typed_split) <= 8 Then
                    ' The row expects children but the command ends here. Whether a ninth-level
                    ' end_cmd exists then decides if this status stands.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = eighlvl_rd("leaf_stmt")
                    Dim nxt As Boolean = eighlvl_rd("nextcmd_same_hierarchy")
                    checkfor_endcommandin_ninethlevel(leaf_stmt, nxt)
                End If
                ' This runs on every path except the rename-failure exit, which closes the reader
                ' itself.
                eighlvl_rd.Close()

            End If
        Else
            ' edit is trying to move below a leaf row.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
#End Region

#Region " Check for angle bracket in eighth level"
    ''' <summary>
    ''' Tries each placeholder row under the current level-7 row in turn, and accepts the first
    ''' whose pattern validates token 8.
    ''' </summary>
    Private Sub checkfor_anglebracfor_eighthlevel()
        ' Matches every command text that starts with "<", which are the placeholder rows.
        Dim angle_brac As String = "<%"
        Dim commandHierarchy, previousConfiguration As String
        Dim sql As String = "SELECT * From commands8 WHERE commands8.command like '" & angle_brac & "' and ref in" _
                            & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in" _
                            & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in" _
                            & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in" _
                            & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" _
                            & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" _
                            & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" _
                            & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))"
        Dim eighth_cmd As New OleDbCommand(sql, con)
        Dim eighthrd_reader As OleDbDataReader = eighth_cmd.ExecuteReader
        Do While eighthrd_reader.Read = True
            commandHierarchy = eighthrd_reader("command")
            ' Usually only token 8 is the value being checked.
            previousConfiguration = cmd_typed_split(8)
            ' For an inet6 address, the value spans two words, so tokens 8 and 9 are validated
            ' together, for example an address followed by eui-64.
            If cmd_typed_split(6) = "inet6" And cmd_typed_split(7) = "address" And UBound(cmd_typed_split) >= 9 Then
                previousConfiguration = cmd_typed_split(8) & " " & cmd_typed_split(9)
            End If
            ' Rows that fail validation are skipped. If none pass, cmd_status keeps the value the
            ' caller set before this call.
            If identfier_syntax_validate(commandHierarchy, previousConfiguration) = True Then
                ' Stores the typed word rather than the placeholder text, unlike a keyword match.
                commands(7) = cmd_typed_split(8)
                cmd_smae_hier(7) = eighthrd_reader("nextcmd_same_hierarchy")
                blnLeafStmt(7) = eighthrd_reader("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                For i As Integer = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(sql)
                Dim previousCommand As String = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) _
                                 & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) _
                                 & " " & cmd_typed_split(6)
                If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                    previousCommand = previousCommand & " " & cmd_typed_split(7)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, previousCommand, cmd_typed_split(8)) = False Then
                        statementpathcheck = False
                        eighthrd_reader.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, previousCommand, cmd_typed_split(8))
                End If
                ' The row expects more words but none were typed. cmdindex(8) is set here so the
                ' end-command check can find this row's children.
                If eighthrd_reader("nextlevel") = True And UBound(cmd_typed_split) <= 8 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(8) = eighthrd_reader("cmd_index")
                    Dim leafS As Boolean = eighthrd_reader("leaf_stmt")
                    Dim nxt As Boolean = eighthrd_reader("nextcmd_same_hierarchy")
                    checkfor_endcommandin_ninethlevel(leafS, nxt)
                    Exit Do
                ElseIf eighthrd_reader("nextlevel") = False And UBound(cmd_typed_split) >= 9 Then
                    ' The only extra word accepted after a childless placeholder is EUI-64 in the
                    ' inet6 two-word form. Any other extra word leaves cmd_status unchanged here.
                    If cmd_typed_split(6) = "inet6" And UCase(cmd_typed_split(9)) = "EUI-64" Then
                        cmd_status = ""
                    End If
                    Exit Do
                ElseIf eighthrd_reader("nextlevel") = False And UBound(cmd_typed_split) = 8 Then
                    ' The value was the last word and the row needs nothing more.
                    cmd_status = ""
                    Exit Do
                ElseIf eighthrd_reader("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                    ' This branch is reached only with more words left, so the following If always
                    ' descends.
                    cmd_status = ""
                End If
                ' Only reached when nextlevel is True and words remain, because every other branch
                ' above exits the loop first.
                If eighthrd_reader("nextlevel") = True Then
                    cmdindex(8) = eighthrd_reader("cmd_index")
                    Dim leaf_stmt As Boolean = eighthrd_reader("leaf_stmt")
                    check_commandinninethlevel(leaf_stmt)
                    Exit Do
                End If
            End If
        Loop
        ' Also closes the reader when the loop ends without a validated placeholder.
        eighthrd_reader.Close()
    End Sub
#End Region

#Region " Check for command in ninth level"
    ''' <summary>
    ''' Works the same way as the level-8 keyword lookup, one level deeper. It reads commands9 under
    ''' cmdindex(1) to cmdindex(8), stores the row at index 8 (cmdindex(9)), and builds context from
    ''' tokens 1 to 7 plus token 8 when the flags at indices 6 and 7 require it.
    ''' </summary>
    Private Sub check_commandinninethlevel(ByVal leaf_stmt As Boolean)
        ' Quotes are doubled and % is appended, so token 9 matches as a prefix.
        Dim ninecmd As String = Replace(cmd_typed_split(9), "'", "''") & "%"
        cmd_status = "Command Not Found"
        Dim sqlninth As String
        Dim ninthlvl_cmd As OleDbCommand
        Dim ninthlvl_rd As OleDbDataReader
        Dim counter As Integer = 0
        Dim configs As String
        ' edit may not continue past a leaf row.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            sqlninth = "SELECT * From commands9 WHERE commands9.command like '" & ninecmd & "' and ref in" _
                             & "(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in" _
                             & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in" _
                             & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in" _
                             & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in" _
                             & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" _
                             & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" _
                             & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" _
                             & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
            ninthlvl_cmd = New OleDbCommand(sqlninth, con)
            ninthlvl_rd = ninthlvl_cmd.ExecuteReader
            Do While ninthlvl_rd.Read = True
                counter = counter + 1
            Loop
            ninthlvl_rd.Close()
            ' Zero matches fall back to placeholder rows, and two or more are ambiguous.
            If counter = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_ninethlevel()
            ElseIf counter >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf counter = 1 Then
                cmd_status = ""
                ' The matched row is read with a second run of the query, because the counting
                ' reader is already closed.
                ninthlvl_cmd = New OleDbCommand(sqlninth, con)
                ninthlvl_rd = ninthlvl_cmd.ExecuteReader
                ninthlvl_rd.Read()
                ' Index 8 of the flag arrays and index 9 of cmdindex hold the ninth level's data.
                commands(8) = ninthlvl_rd("command")
                cmd_smae_hier(8) = ninthlvl_rd("nextcmd_same_hierarchy")
                blnLeafStmt(8) = ninthlvl_rd("leaf_stmt")
                cmdindex(9) = ninthlvl_rd("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)
                For i As Integer = 0 To UBound(routvbles)
                    routvbles(i) = ""
                Next
                find_rout_vbles(sqlninth)
                configs = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) _
                                 & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) _
                                 & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                ' Uses the flags saved at indices 6 and 7 to decide whether token 8 belongs in the
                ' context string.
                If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                    configs = configs & " " & cmd_typed_split(8)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, configs, cmd_typed_split(9)) = False Then
                        statementpathcheck = False
                        ninthlvl_rd.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, configs, cmd_typed_split(9))
                End If
                ' Extra words go on to the tenth level only when this row has children.
                If ninthlvl_rd("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    cmdindex(9) = ninthlvl_rd("cmd_index")
                    leaf_stmt = ninthlvl_rd("leaf_stmt")
                    check_commandintenthlevel(leaf_stmt)
                ElseIf ninthlvl_rd("nextlevel") = False And UBound(cmd_typed_split) >= 10 Then
                    ' A childless row followed by more words is rejected.
                    cmd_status = "Command Not Found"
                ElseIf ninthlvl_rd("nextlevel") = False And UBound(cmd_typed_split) = 9 Then
                    ' edit command & end there
                    If cmd_typed_split(0) = "edit" And ninthlvl_rd("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)
                        For i As Integer = 0 To UBound(routvbles)
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(sqlninth)
                        configs = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) _
                                         & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) _
                                         & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)
                        If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                            configs = configs & " " & cmd_typed_split(8)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, configs, cmd_typed_split(9)) = False Then
                                statementpathcheck = False
                                ninthlvl_rd.Close()
                                Exit Sub
                            End If
                        Else
                            config_modify(routvbles, configs, cmd_typed_split(9))
                        End If
                    End If
                ElseIf ninthlvl_rd("nextlevel") = True And UBound(cmd_typed_split) = 9 Then
                    ' This level is reached only when UBound is above 8, so UBound = 9 here has
                    ' the same effect as the level-8 test UBound <= 8.
                    cmd_status = "Incomplete Command"
                    leaf_stmt = ninthlvl_rd("leaf_stmt")
                    Dim nxt As Boolean = ninthlvl_rd("nextcmd_same_hierarchy")
                    checkfor_endcommandin_tenthlevel(leaf_stmt, nxt)
                End If
                ' Every path closes the reader, but the rename-failure exit closes it before it
                ' leaves.
                ninthlvl_rd.Close()
            End If
        Else
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If

    End Sub

#End Region
#End Region
End Class
