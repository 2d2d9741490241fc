' Checks the fourth and fifth words of the typed command in cmd_typed_split against the commands4
' and commands5 tables, and looks for end_cmd rows in commands5 and commands6. Each query is
' limited through nested subqueries to the cmdindex values chosen at earlier levels. A level
' counts the rows whose command starts with the typed word. No match sends it to a fallback that
' tests rows starting with "<" through identfier_syntax_validate, two or more set an ambiguous
' status, and exactly one records the match and either descends or checks for an end_cmd row.
' cmdindex(1) to cmdindex(3) must already be set before the fourth level runs, and each level sets
' the next cmdindex before descending, with results reported through cmd_status and
' statementpathcheck.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits Form

    ''' <summary>
    ''' Validates word 4 under the command path fixed by cmdindex(1) to cmdindex(3); leaf_stmt is
    ''' the leaf flag of the row matched at the previous level. The status starts as "Command Not
    ''' Found" and keeps that value on any path that does not overwrite it.
    ''' </summary>
    Private Sub check_commandinfourthlevel(ByVal leaf_stmt As Boolean)
        Dim i As Integer
        Dim dbsource As String
        Dim pathcheck As String
        'Modify datbase path to matach for set and edit
        Dim path As String = Replace(cmd_typed_split(4), "'", "''") & "%"
        cmd_status = "Command Not Found"
        ' An edit whose previous match was a leaf cannot go deeper, so the lookup is skipped
        ' entirely.
        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
            GoTo l1
        End If

        'Chk for same command in Database'
        dbsource = "SELECT * From commands4 WHERE commands4.command like '" & path & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "

        ' The nested IN subqueries accept only commands4 rows whose ref chain leads back through
        ' cmdindex(3), cmdindex(2) and cmdindex(1), so the same word can match different rows
        ' under different parent commands.
        Dim cmdr As New OleDbCommand(dbsource, modsim.con)
        Dim rdr As OleDbDataReader = cmdr.ExecuteReader()
        ' The reader only moves forward, so this first pass only counts matches; the query is run
        ' again below to read the single row.
        i = 0
        While rdr.Read
            i = i + 1
        End While
        rdr.Close()

        ' With no prefix match the status is preset to the identifier error before placeholder
        ' rows are tried, so that message stays if no placeholder accepts the word.
        If i = 0 Then
            cmd_status = "syntax error, expecting <identifier>."
            checkfor_anglebracfor_fourthlevel()
            GoTo l1
        End If

        ' Two or more rows share the typed prefix, for example "in" matching both "interface" and
        ' "info", so no row is chosen.
        If i >= 2 Then
            cmd_status = "Ambigiuos Command"
            GoTo l1
        ElseIf i = 1 Then
            ' Re-running the query gives a fresh reader before the one matching row; it stays open
            ' through the branches below because nextlevel and leaf_stmt are read from it later.
            cmdr = New OleDbCommand(dbsource, modsim.con)
            rdr = cmdr.ExecuteReader()
            rdr.Read()
            cmd_status = ""
            ' The database spelling of the command is stored, not the abbreviation typed. The
            ' fourth word goes into slot 3 of commands, cmd_smae_hier and blnLeafStmt but into
            ' cmdindex(4).
            commands(3) = rdr("command")
            cmd_smae_hier(3) = rdr("nextcmd_same_hierarchy")
            blnLeafStmt(3) = rdr("leaf_stmt")
            cmdindex(4) = rdr("cmd_index")
            ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3) 'Change heiriarchy level
            ' routvbles is emptied before find_rout_vbles is given the same query text, so no
            ' value from an earlier lookup carries over.
            For j = 0 To UBound(routvbles)
                routvbles(j) = ""
            Next
            find_rout_vbles(dbsource)
            'Get string for configuration'
            pathcheck = cmd_typed_split(1) + " " + cmd_typed_split(2)
            ' pathcheck is words 1 and 2 joined by a space, with word 3 added when
            ' cmd_smae_hier(1) is True or blnLeafStmt(2) is False; for the words set a b c d that
            ' gives "a b" or "a b c".
            If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                pathcheck = pathcheck + " " + cmd_typed_split(3)
            End If
            ' rename and annotate only run config_rename_check, and a False result marks
            ' statementpathcheck False and skips the rest of the level. Every other verb goes to
            ' config_modify with the same arguments.
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, pathcheck, cmd_typed_split(4)) = False Then
                    statementpathcheck = False
                    GoTo l1
                End If
            Else
                config_modify(routvbles, pathcheck, cmd_typed_split(4))
            End If

            ' UBound(cmd_typed_split) greater than 4 means a fifth word exists at index 5, so the
            ' row must allow a next level for checking to continue in check_commandinfifthlevel.
            If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                cmdindex(4) = rdr("cmd_index")
                leaf_stmt = rdr("leaf_stmt")
                check_commandinfifthlevel(leaf_stmt)
            ElseIf rdr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 5 Then
                cmd_status = "Command Not Found"
            ElseIf rdr.Item("nextlevel") = False And UBound(cmd_typed_split) = 4 Then
                If cmd_typed_split(0) = "edit" And rdr("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                Else
                    cmd_status = ""
                    ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3) 'Change heiriarchy level
                    For j = 0 To UBound(routvbles)
                        routvbles(j) = ""
                    Next
                    find_rout_vbles(dbsource)
                    'Get string for configuration'
                    pathcheck = cmd_typed_split(1) + " " + cmd_typed_split(2)
                    If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                        pathcheck = pathcheck + " " + cmd_typed_split(3)
                    End If
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, pathcheck, cmd_typed_split(4)) = False Then
                            statementpathcheck = False
                            GoTo l1
                        End If
                    Else
                        config_modify(routvbles, pathcheck, cmd_typed_split(4))
                    End If
                End If
            ElseIf rdr.Item("nextlevel") = True And UBound(cmd_typed_split) = 4 Then

                ' The command needs more words but none were typed. The status stays "Incomplete
                ' Command" unless checkfor_endcommandin_fifthlevel finds an end_cmd child or
                ' accepts the statement ending here.
                cmd_status = "Incomplete Command"
                leaf_stmt = rdr("leaf_stmt")
                Dim nxtcmdher1 As Boolean = rdr("nextcmd_same_hierarchy")
                checkfor_endcommandin_fifthlevel(leaf_stmt, nxtcmdher1)
            End If

        End If
l1:
        ' rdr is still Nothing when the edit check jumps here before the query runs, hence the
        ' test before closing.
        If rdr IsNot Nothing Then rdr.Close()
    End Sub


    ''' <summary>
    ''' Fallback for a fourth word that matched no command text: rows whose command begins with
    ''' "&lt;" are candidates, and identfier_syntax_validate decides whether the typed word fits
    ''' each one.
    ''' </summary>
    Private Sub checkfor_anglebracfor_fourthlevel()
        Dim path As String = "<%"
        Dim dbsource As String
        Dim pathcheck As String
        Dim leaf_stmt As Boolean
        'Modify datbase path to matach for set and edit


        'Chk for same command in Database'
        dbsource = "SELECT * From commands4 WHERE commands4.command like '" & path & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "

        Dim cmdr As New OleDbCommand(dbsource, modsim.con)
        Dim rdr As OleDbDataReader = cmdr.ExecuteReader()
        Dim key_nxt As String
        Dim key As String
        While rdr.Read
            key_nxt = rdr("command")
            key = cmd_typed_split(4)
            If identfier_syntax_validate(key_nxt, key) = True Then
                ' The typed word itself is kept, since the row's command text is only the
                ' placeholder. cmdindex(4) is assigned only on the branches below that go deeper.
                commands(3) = cmd_typed_split(4)
                cmd_smae_hier(3) = rdr("nextcmd_same_hierarchy")
                blnLeafStmt(3) = rdr("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(3), blnLeafStmt(3), 3) 'Change heiriarchy level
                For j = 0 To UBound(routvbles)
                    routvbles(j) = ""
                Next
                find_rout_vbles(dbsource)
                'Get string for configuration'
                pathcheck = cmd_typed_split(1) + " " + cmd_typed_split(2)
                If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                    pathcheck = pathcheck + " " + cmd_typed_split(3)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, pathcheck, cmd_typed_split(4)) = False Then
                        statementpathcheck = False
                        ' The reader is closed here because the label sits after the normal Close.
                        rdr.Close()
                        GoTo l1
                    End If
                Else
                    config_modify(routvbles, pathcheck, cmd_typed_split(4))
                End If

                ' nextlevel True with no fifth word (UBound of 4 or less) counts as incomplete,
                ' and the end_cmd check decides whether the status is cleared; the loop then
                ' stops.
                If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) <= 4 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(4) = rdr("cmd_index")
                    leaf_stmt = rdr("leaf_stmt")
                    Dim nxtcmdher1 As Boolean = rdr("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fifthlevel(leaf_stmt, nxtcmdher1)
                    Exit While
                End If

                ' After a placeholder is accepted the loop stops in the two no-next-level cases.
                ' With nextlevel True and a fifth word it clears the status and descends below
                ' without leaving the loop, so a later placeholder row that also validates is
                ' processed too.
                If rdr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 5 Then
                    Exit While
                ElseIf rdr.Item("nextlevel") = False And UBound(cmd_typed_split) = 4 Then
                    cmd_status = ""
                    Exit While
                ElseIf rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 4 Then
                    cmd_status = ""
                End If

                If rdr.Item("nextlevel") = True Then
                    cmdindex(4) = rdr("cmd_index")
                    leaf_stmt = rdr("leaf_stmt")
                    check_commandinfifthlevel(leaf_stmt)
                End If

            End If
        End While

        rdr.Close()
l1:
    End Sub

    ''' <summary>
    ''' Same procedure as the fourth level, one step deeper: it validates cmd_typed_split(5) against
    ''' commands5 rows under cmdindex(4), stores into slot 4 of commands, cmd_smae_hier and
    ''' blnLeafStmt and into cmdindex(5), and continues to the sixth level.
    ''' </summary>
    Private Sub check_commandinfifthlevel(ByVal leaf_stmt As Boolean)
        Dim i As Integer
        Dim dbsource As String
        Dim pathcheck As String
        Dim cmdr As OleDbCommand
        Dim rdr As OleDbDataReader
        'Modify datbase path to matach for set and edit
        Dim path As String = Replace(cmd_typed_split(5), "'", "''") & "%"
        i = 0
        cmd_status = "Command Not Found"
        If leaf_stmt = True And cmd_typed_split(0) = "edit" Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
            GoTo l1
        End If

        'Chk for same command in Database'
        dbsource = "SELECT * From commands5 WHERE commands5.command like '" & path & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "

        ' The query adds cmdindex(4) as a fourth nested parent condition.
        cmdr = New OleDbCommand(dbsource, modsim.con)
        rdr = cmdr.ExecuteReader()

        While rdr.Read
            i = i + 1
        End While
        rdr.Close()

        ' As at the fourth level, zero matches fall back to placeholder rows with the identifier
        ' error preset.
        If i = 0 Then
            cmd_status = "syntax error, expecting <identifier>."
            checkfor_anglebracfor_fifthlevel()
            GoTo l1
        End If

        If i >= 2 Then
            cmd_status = "Ambigiuos Command"
            GoTo l1
        ElseIf i = 1 Then
            ' A second reader is needed because the counting pass consumed the first.
            cmdr = New OleDbCommand(dbsource, modsim.con)
            rdr = cmdr.ExecuteReader()
            rdr.Read()
            cmd_status = ""
            commands(4) = rdr("command")
            cmd_smae_hier(4) = rdr("nextcmd_same_hierarchy")
            blnLeafStmt(4) = rdr("leaf_stmt")
            cmdindex(5) = rdr("cmd_index")
            ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4) 'Change heiriarchy level
            For j = 0 To UBound(routvbles)
                routvbles(j) = ""
            Next
            find_rout_vbles(dbsource)
            'Get string for configuration'
            pathcheck = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3)
            ' At this depth pathcheck starts from words 1 to 3 and gains word 4 when
            ' cmd_smae_hier(2) is True or blnLeafStmt(3) is False; for set a b c d e that gives "a
            ' b c" or "a b c d".
            If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                pathcheck = pathcheck + " " + cmd_typed_split(4)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, pathcheck, cmd_typed_split(5)) = False Then
                    statementpathcheck = False
                    GoTo l1
                End If
            Else
                config_modify(routvbles, pathcheck, cmd_typed_split(5))
            End If
            ' UBound greater than 5 means a sixth word was typed at index 6.
            If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                cmdindex(5) = rdr("cmd_index")
                leaf_stmt = rdr("leaf_stmt")
                check_commandinsixthlevel(leaf_stmt)
            ElseIf rdr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then
                cmd_status = "Command Not Found"
            ElseIf rdr.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                If cmd_typed_split(0) = "edit" And rdr("leaf_stmt") = True Then
                    cmd_status = "Synatx error,cannot move to that hiererchy"
                Else
                    cmd_status = ""
                    ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4) 'Change heiriarchy level
                    For j = 0 To UBound(routvbles)
                        routvbles(j) = ""
                    Next
                    find_rout_vbles(dbsource)
                    'Get string for configuration'
                    pathcheck = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3)
                    If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                        pathcheck = pathcheck + " " + cmd_typed_split(4)
                    End If
                    If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                        If config_rename_check(routvbles, pathcheck, cmd_typed_split(5)) = False Then
                            statementpathcheck = False
                            GoTo l1
                        End If
                    Else
                        config_modify(routvbles, pathcheck, cmd_typed_split(5))
                    End If
                End If
            ElseIf rdr.Item("nextlevel") = True And UBound(cmd_typed_split) = 5 Then

                cmd_status = "Incomplete Command"
                leaf_stmt = rdr("leaf_stmt")
                Dim nxtcmdher1 As Boolean = rdr("nextcmd_same_hierarchy")
                checkfor_endcommandin_sixthlevel(leaf_stmt, nxtcmdher1)
            End If

        End If
l1:
        ' rdr is declared without a value in this method, so it is Nothing when the edit check
        ' skips the query.
        If rdr IsNot Nothing Then rdr.Close()
    End Sub


    ''' <summary>
    ''' Placeholder fallback for the fifth word, following checkfor_anglebracfor_fourthlevel but
    ''' with commands5, cmd_typed_split(5) and the slot-4 arrays.
    ''' </summary>
    Private Sub checkfor_anglebracfor_fifthlevel()
        Dim path As String = "<%"
        Dim dbsource As String
        Dim pathcheck As String
        Dim leaf_stmt As Boolean
        'Modify datbase path to matach for set and edit

        'Chk for same command in Database'
        dbsource = "SELECT * From commands5 WHERE commands5.command like '" & path & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "

        Dim key_nxt As String
        Dim key As String
        Dim cmdr As New OleDbCommand(dbsource, modsim.con)
        Dim rdr As OleDbDataReader = cmdr.ExecuteReader()

        While rdr.Read
            key_nxt = rdr("command")
            key = cmd_typed_split(5)
            If identfier_syntax_validate(key_nxt, key) = True Then
                ' The typed word is stored, not the placeholder text from the row.
                commands(4) = cmd_typed_split(5)
                cmd_smae_hier(4) = rdr("nextcmd_same_hierarchy")
                blnLeafStmt(4) = rdr("leaf_stmt")

                ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4) 'Change heiriarchy level
                For j = 0 To UBound(routvbles)
                    routvbles(j) = ""
                Next
                find_rout_vbles(dbsource)
                'Get string for configuration'
                pathcheck = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3)
                If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                    pathcheck = pathcheck + " " + cmd_typed_split(4)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, pathcheck, cmd_typed_split(5)) = False Then
                        statementpathcheck = False
                        rdr.Close()
                        GoTo l1
                    End If
                Else
                    config_modify(routvbles, pathcheck, cmd_typed_split(5))
                End If

                ' nextlevel True with no sixth word counts as incomplete and hands over to
                ' checkfor_endcommandin_sixthlevel.
                If rdr.Item("nextlevel") = True And UBound(cmd_typed_split) <= 5 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(5) = rdr("cmd_index")
                    leaf_stmt = rdr("leaf_stmt")
                    Dim nxtcmdher1 As Boolean = rdr("nextcmd_same_hierarchy")
                    checkfor_endcommandin_sixthlevel(leaf_stmt, nxtcmdher1)
                    Exit While
                End If

                If rdr.Item("nextlevel") = False And UBound(cmd_typed_split) >= 6 Then
                    Exit While
                ElseIf rdr.Item("nextlevel") = False And UBound(cmd_typed_split) = 5 Then
                    cmd_status = ""
                    Exit While
                ElseIf rdr.Item("nextlevel") = True And UBound(cmd_typed_split) > 5 Then
                    cmd_status = ""
                End If

                If rdr.Item("nextlevel") = True Then
                    cmdindex(5) = rdr("cmd_index")
                    leaf_stmt = rdr("leaf_stmt")
                    check_commandinsixthlevel(leaf_stmt)
                End If
            End If
        End While

        rdr.Close()
l1:
    End Sub

    ''' <summary>
    ''' Called when the fifth word's command needs more words but none were typed. It looks under
    ''' cmdindex(5) for a commands6 row named end_cmd, which marks a command that may stop here; the
    ''' caller has already set cmd_status to "Incomplete Command".
    ''' </summary>
    Private Sub checkfor_endcommandin_sixthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim cmd As String = "end_cmd"
        'Chk for same command in Database'
        Dim dbsource As String = "SELECT * From commands6 WHERE commands6.command like '" & cmd & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))) "

        Dim cmdr As New OleDbCommand(dbsource, modsim.con)
        Dim rdr As OleDbDataReader = cmdr.ExecuteReader()
        Dim pathcheck As String
        ' An end_cmd child clears the status and applies the configuration with an empty value in
        ' place of a next word.
        If rdr.HasRows Then
            'Get string for configuration'
            cmd_status = ""
            For j = 0 To UBound(routvbles)
                routvbles(j) = ""
            Next
            find_rout_vbles(dbsource)
            ' pathcheck follows the same fifth-level rule as check_commandinfifthlevel.
            pathcheck = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3)
            If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                pathcheck = pathcheck + " " + cmd_typed_split(4)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, pathcheck, "") = False Then
                    statementpathcheck = False
                    GoTo l1
                End If
            Else
                config_modify(routvbles, pathcheck, "")
            End If
        Else
            ' Without an end_cmd row, edit on a leaf is an error, a verb other than set on a
            ' command whose nextcmd_same_hierarchy is False is accepted, and otherwise the
            ' caller's "Incomplete Command" stands. For example, delete with nxtcmdher False
            ' clears the status, while set keeps it incomplete.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If

l1:
        ' Reached on both the normal path and the rename-check jump, so the reader is always
        ' closed.
        rdr.Close()

    End Sub

    ''' <summary>
    ''' Fourth-level counterpart of checkfor_endcommandin_sixthlevel. It looks for end_cmd in
    ''' commands5 under cmdindex(4) and builds pathcheck with the fourth-level rule: words 1 and 2,
    ''' plus word 3 when cmd_smae_hier(1) is True or blnLeafStmt(2) is False.
    ''' </summary>
    Private Sub checkfor_endcommandin_fifthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim cmd As String = "end_cmd"
        'Chk for same command in Database'
        Dim dbsource As String = "SELECT * From commands5 WHERE commands5.command like '" & cmd & "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))) "
        Dim pathcheck As String
        Dim cmdr As New OleDbCommand(dbsource, modsim.con)
        Dim rdr As OleDbDataReader = cmdr.ExecuteReader()

        ' An end_cmd row lets the command end at the fourth word, so the status is cleared and the
        ' configuration runs with an empty value.
        If rdr.HasRows Then
            'Get string for configuration'
            cmd_status = ""
            For j = 0 To UBound(routvbles)
                routvbles(j) = ""
            Next
            find_rout_vbles(dbsource)
            pathcheck = cmd_typed_split(1) + " " + cmd_typed_split(2)
            If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                pathcheck = pathcheck + " " + cmd_typed_split(3)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, pathcheck, "") = False Then
                    statementpathcheck = False
                    GoTo l1
                End If
            Else
                config_modify(routvbles, pathcheck, "")
            End If
        Else
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If
l1:
        ' Reached on both the normal path and the rename-check jump, so the reader is always
        ' closed.
        rdr.Close()

    End Sub
End Class
