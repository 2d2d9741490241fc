' Resolves the sixth and seventh words of a typed command against the commands6 and commands7
' tables. Each query uses nested IN subqueries to return only rows under the parents already
' stored in cmdindex(1) onward. A single prefix match is recorded into the shared commands,
' cmd_smae_hier, blnLeafStmt and cmdindex arrays, refills routvbles, and passes the statement to
' config_modify or config_rename_check. The routine then descends a level, reports a leftover or
' missing word in cmd_status, or looks one level down for an end_cmd row. When no literal word
' matches, rows whose command starts with "<" are tested with identfier_syntax_validate. Each
' level relies on cmd_typed_split and the lower cmdindex slots filled by earlier levels, and
' clears statementpathcheck when a rename or annotate check fails.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks cmd_typed_split(6) against the children of the level-five row. cmd_status starts as
    ''' "Command Not Found" and ends empty on success, or holds the reason the word was rejected.
    ''' leaf_stmt is the leaf flag of the level-five row; with the "edit" verb a leaf cannot be
    ''' entered, so the search is skipped.
    ''' </summary>
    Private Sub check_commandinsixthlevel(ByVal leaf_stmt As Boolean)
        Dim str_search As String
        Dim nextcmdsamehier As Boolean
        ' Doubling single quotes keeps the word inside the SQL literal, and the trailing "%" makes
        ' it a prefix pattern: "a'b" becomes "a''b%", which also matches "a'bc".
        str_search = Replace(cmd_typed_split(6), "'", "''") & "%"
        cmd_status = "Command Not Found"
        ' Only "edit" on a leaf statement is refused; every other verb, and edit on a non-leaf,
        ' goes on to the search.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            Dim sqlquerycommandlevel2 As String
            ' Each nested IN limits ref to the cmd_index chosen one level up, so only level-six
            ' rows under the exact path cmdindex(1) to cmdindex(5) are returned.
            sqlquerycommandlevel2 = "SELECT * From commands6 WHERE commands6.command like '" & str_search & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE " & _
                                        "commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(" & _
                                        "SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(" & _
                                        "SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index" & _
                                        " like '" & cmdindex(1) & "'))))) "
            Dim cmdcommandlevel2 As OleDbCommand
            Dim objrecords2 As OleDbDataReader
            Dim commandcount As Integer
            commandcount = 0
            cmdcommandlevel2 = New OleDbCommand(sqlquerycommandlevel2, con)
            objrecords2 = cmdcommandlevel2.ExecuteReader


            ' The reader is forward-only, so it is drained here just to count the matches, and the
            ' query is run a second time below to fetch the single row.
            While objrecords2.Read()
                commandcount = commandcount + 1

            End While
            objrecords2.Close()
            ' With no literal match, placeholder rows are tried next; the syntax error status
            ' stays unless that fallback clears it.
            If commandcount = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_sixthlevel()
            Else
                ' Example: if "ro" is typed and two level-six rows begin with "ro", the count is 2
                ' and the word is reported as ambiguous without recording either row.
                If commandcount >= 2 Then
                    cmd_status = "Ambigiuos Command"
                Else
                    If commandcount = 1 Then
                        cmdcommandlevel2 = New OleDbCommand(sqlquerycommandlevel2, con)
                        objrecords2 = cmdcommandlevel2.ExecuteReader
                        objrecords2.Read()
                        cmd_status = ""
                        ' Level-six data goes into slot 5 of commands, cmd_smae_hier and
                        ' blnLeafStmt, but into slot 6 of cmdindex; the next level's query reads
                        ' cmdindex(6).
                        commands(5) = objrecords2("command")
                        cmd_smae_hier(5) = objrecords2("nextcmd_same_hierarchy")
                        blnLeafStmt(5) = objrecords2("leaf_stmt")
                        cmdindex(6) = objrecords2("cmd_index")
                        ' Called only after the slot-5 values are filled, because it receives them
                        ' together with the slot number 5.
                        ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)
                        Dim sttmt As String
                        Dim intndx2 As Integer

                        Dim index2 As Integer
                        ' routvbles is blanked before find_rout_vbles refills it from the same
                        ' query, so no values from an earlier level remain.
                        index2 = UBound(routvbles)
                        For intndx2 = 0 To index2
                            routvbles(intndx2) = ""
                        Next
                        find_rout_vbles(sqlquerycommandlevel2)
                        ' The statement path is words 1 to 4; word 0 is the verb, and word 6 is
                        ' passed separately as the value.
                        sttmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " &
                        cmd_typed_split(3) & " " & cmd_typed_split(4)

                        ' Word 5 joins the path when cmd_smae_hier(3) is True or blnLeafStmt(4) is
                        ' False. Example: for split {"set","p1","p2","p3","p4","p5","p6"} the path
                        ' is "p1 p2 p3 p4" or "p1 p2 p3 p4 p5", and "p6" is the value.
                        If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                            sttmt = sttmt & " " & cmd_typed_split(5)
                        End If
                        ' rename and annotate only run config_rename_check; a failed check clears
                        ' statementpathcheck and ends the walk with the reader closed. Every other
                        ' verb goes through config_modify.
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            Dim rncheck As Boolean
                            rncheck = config_rename_check(routvbles, sttmt, cmd_typed_split(6))
                            If rncheck = False Then
                                statementpathcheck = False
                                objrecords2.Close()
                                Exit Sub
                            End If

                        Else
                            config_modify(routvbles, sttmt, cmd_typed_split(6))
                        End If


                        ' UBound above 6 means a seventh word was typed; the row must allow a next
                        ' level for that word to be resolved there.
                        If (objrecords2("nextlevel") = True And UBound(cmd_typed_split) > 6) Then
                            cmdindex(6) = objrecords2("cmd_index")
                            leaf_stmt = objrecords2("leaf_stmt")
                            check_commandinseventhlevel(leaf_stmt)

                        Else
                            ' The row ends the command but more words remain, so the leftover is
                            ' reported as not found.
                            If (objrecords2("nextlevel") = False And UBound(cmd_typed_split) >= 7) Then
                                cmd_status = "Command Not Found"

                            Else
                                ' Exactly seven words and a terminal row. edit may not stop on a
                                ' leaf; otherwise the status is cleared, and the hierarchy check,
                                ' variable reload and config call run once more for this word.
                                If (objrecords2("nextlevel") = False And UBound(cmd_typed_split) = 6) Then
                                    If cmd_typed_split(0) = "edit" And objrecords2("leaf_stmt") = True Then
                                        cmd_status = "Synatx error,cannot move to that hiererchy"
                                    Else
                                        cmd_status = ""
                                        ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)
                                        Dim intndx2t As Integer

                                        Dim index2t As Integer
                                        index2t = UBound(routvbles, 1)
                                        For intndx2t = 0 To index2t
                                            routvbles(intndx2t) = ""
                                        Next
                                        find_rout_vbles(sqlquerycommandlevel2)
                                        sttmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)

                                        If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                                            sttmt = sttmt & " " & cmd_typed_split(5)
                                        End If

                                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then

                                            Dim rncheck As Boolean
                                            rncheck = config_rename_check(routvbles, sttmt, cmd_typed_split(6))
                                            If rncheck = False Then
                                                statementpathcheck = False
                                                objrecords2.Close()
                                                Exit Sub
                                            Else


                                            End If
                                        Else
                                            config_modify(routvbles, sttmt, cmd_typed_split(6))

                                        End If
                                    End If
                                Else

                                    ' The row expects more words but none were typed; the status
                                    ' stays "Incomplete Command" unless the level-seven end_cmd
                                    ' check clears it.
                                    If (objrecords2("nextlevel") = True And UBound(cmd_typed_split) = 6) Then

                                        cmd_status = "Incomplete Command"
                                        leaf_stmt = objrecords2("leaf_stmt")
                                        nextcmdsamehier = objrecords2("nextcmd_same_hierarchy")
                                        checkfor_endcommandin_seventhlevel(leaf_stmt, nextcmdsamehier)
                                    End If
                                End If
                            End If

                        End If
                        ' Closes the second reader on every path that did not already leave early.
                        objrecords2.Close()
                    End If
                End If
            End If
        Else
            ' edit on a leaf statement cannot go deeper than level five.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub

    ''' <summary>
    ''' Fallback for a sixth word that no literal command matches. Each placeholder row under the
    ''' current path is tested with identfier_syntax_validate, and a row that accepts the word is
    ''' used as the level-six command. The caller has already set the syntax error status, and it
    ''' stays if no row validates.
    ''' </summary>
    Private Sub checkfor_anglebracfor_sixthlevel()
        Dim str_search As String
        Dim cmdtpd As String
        Dim cmdmatch As String
        Dim sqlquerycommandlevel6, sttmt As String
        ' "<%" selects rows whose command text starts with "<", like the "<identifier>" named in
        ' the caller's error message.
        str_search = "<%"
        sqlquerycommandlevel6 = "SELECT * From commands6 WHERE commands6.command like '" & str_search & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE " & _
                                        "commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(" & _
                                        "SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(" & _
                                        "SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index" & _
                                        " like '" & cmdindex(1) & "'))))) "

        Dim cmdlevel6 As OleDbCommand
        Dim objrecordslevel6 As OleDbDataReader
        Dim leaf_stmt As Boolean
        cmdlevel6 = New OleDbCommand(sqlquerycommandlevel6, con)
        objrecordslevel6 = cmdlevel6.ExecuteReader
        While objrecordslevel6.Read
            ' cmdtpd is the placeholder text from the table and cmdmatch is the typed word; the
            ' validator decides whether the word fits the placeholder.
            cmdtpd = objrecordslevel6!command
            cmdmatch = cmd_typed_split(6)
            If identfier_syntax_validate(cmdtpd, cmdmatch) Then
                ' The typed word, not the placeholder text, is stored as the level-six command.
                commands(5) = cmd_typed_split(6)
                cmd_smae_hier(5) = objrecordslevel6!nextcmd_same_hierarchy
                blnLeafStmt(5) = objrecordslevel6!leaf_stmt
                ChkForHieriarchy(cmd_smae_hier(5), blnLeafStmt(5), 5)
                Dim intndx2 As Integer

                Dim index2 As Integer
                index2 = UBound(routvbles, 1)
                For intndx2 = 0 To index2
                    routvbles(intndx2) = ""
                Next
                find_rout_vbles(sqlquerycommandlevel6)
                ' The path and value are built the same way as for a literal match at this level.
                sttmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)

                If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                    sttmt = sttmt & " " & cmd_typed_split(5)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    Dim rncheck As Boolean
                    rncheck = config_rename_check(routvbles, sttmt, cmd_typed_split(6))
                    ' A failed rename or annotate check leaves cmd_status at the caller's syntax
                    ' error.
                    If rncheck = False Then
                        statementpathcheck = False
                        objrecordslevel6.Close()
                        Exit Sub
                    Else


                    End If

                Else
                    config_modify(routvbles, sttmt, cmd_typed_split(6))

                End If


                ' The row needs more words and none follow (UBound cannot be below 6 here). The
                ' word is recorded, the level-seven end_cmd check decides whether the command is
                ' complete, and the loop stops at this row.
                If (objrecordslevel6!nextlevel = True And UBound(cmd_typed_split) <= 6) Then
                    cmd_status = "Incomplete Command"

                    cmdindex(6) = objrecordslevel6("cmd_index")
                    leaf_stmt = objrecordslevel6!leaf_stmt
                    Dim nxtcmdsamehier As Boolean
                    nxtcmdsamehier = objrecordslevel6!nextcmd_same_hierarchy
                    checkfor_endcommandin_seventhlevel(leaf_stmt, nxtcmdsamehier)
                    Exit While
                Else
                    ' Extra words follow a terminal placeholder, so the loop stops and the
                    ' caller's syntax error status is kept.
                    If (objrecordslevel6!nextlevel = False And UBound(cmd_typed_split) >= 7) Then
                        Exit While

                    Else

                        ' A terminal placeholder with no more words: the command is accepted.
                        If (objrecordslevel6!nextlevel = False And UBound(cmd_typed_split) = 6) Then
                            cmd_status = ""
                            Exit While


                        Else


                            ' More words follow a placeholder that allows a next level; the status
                            ' is cleared here and the descent happens below.
                            If (objrecordslevel6!nextlevel = True And UBound(cmd_typed_split) > 6) Then
                                cmd_status = ""

                            End If
                        End If
                    End If
                End If

                ' The other nextlevel True case has already left the loop, so only the more-words
                ' case reaches here. The seventh-level check then replaces cmd_status with its own
                ' result.
                If objrecordslevel6!nextlevel = True Then
                    cmdindex(6) = objrecordslevel6("cmd_index")
                    leaf_stmt = objrecordslevel6!leaf_stmt
                    check_commandinseventhlevel(leaf_stmt)
                End If
            End If
        End While

        objrecordslevel6.Close()
    End Sub

    ''' <summary>
    ''' Decides whether the command may stop after word 6. A commands7 row whose command is
    ''' "end_cmd", under the current path, lets the level-six row close the statement, which is then
    ''' applied with an empty value. Without that row, leaf_stmt and nxtcmdher (the level-six row's
    ''' flags) decide whether the caller's "Incomplete Command" status is cleared.
    ''' </summary>
    Private Sub checkfor_endcommandin_seventhlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim str_search, sttmt As String
        ' No "%" is appended, so the pattern has no wildcard and only rows whose command is the
        ' text end_cmd match.
        str_search = "end_cmd"
        Dim sqlqueryendcommand6 As String
        ' The chain now includes cmdindex(6), which the caller sets before this call.
        sqlqueryendcommand6 = "SELECT * From commands7 WHERE commands7.command like '" & str_search & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE " & _
                                        "commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(" & _
                                        "SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(" & _
                                        "SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index" & _
                                        " like '" & cmdindex(1) & "')))))) "
        Dim cmdendlevel6 As OleDbCommand
        Dim objrecordsendlevel6 As OleDbDataReader
        cmdendlevel6 = New OleDbCommand(sqlqueryendcommand6, con)
        objrecordsendlevel6 = cmdendlevel6.ExecuteReader
        ' Only the existence of a row matters, so HasRows is tested and the reader is closed at
        ' once, before find_rout_vbles and the config calls run.
        If objrecordsendlevel6.HasRows Then
            objrecordsendlevel6.Close()
            cmd_status = ""
            Dim intndx2 As Integer

            Dim index2 As Integer
            index2 = UBound(routvbles, 1)
            For intndx2 = 0 To index2
                routvbles(intndx2) = ""
            Next
            find_rout_vbles(sqlqueryendcommand6)
            ' The path is built as at level six, but an empty string is passed instead of word 6
            ' as the value.
            sttmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4)

            If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                sttmt = sttmt & " " & cmd_typed_split(5)
            End If
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                Dim rncheck As Boolean
                rncheck = config_rename_check(routvbles, sttmt, "")
                If rncheck = False Then
                    statementpathcheck = False
                    Exit Sub
                Else


                End If

            Else

                config_modify(routvbles, sttmt, "")

            End If

        Else
            objrecordsendlevel6.Close()
            ' Without an end_cmd row, edit still may not stop on a leaf.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            Else
                ' A row with no same-hierarchy continuation may end the command for any verb
                ' except "set"; in every other case cmd_status keeps the caller's "Incomplete
                ' Command".
                If nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                    cmd_status = ""
                Else

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Seventh-level counterpart of check_commandinsixthlevel. It resolves cmd_typed_split(7) among
    ''' commands7 rows under cmdindex(1) to cmdindex(6), stores the match in slot 6 of commands,
    ''' cmd_smae_hier and blnLeafStmt and in cmdindex(7), and passes an eighth word to
    ''' check_commandineigthlevel.
    ''' </summary>
    Private Sub check_commandinseventhlevel(ByVal leaf_stmt As Boolean)
        Dim str_search As String
        ' Same quote escaping and prefix pattern as at level six.
        str_search = Replace(cmd_typed_split(7), "'", "''") & "%"
        Dim sqlquerycommandlevel7 As String
        sqlquerycommandlevel7 = "SELECT * From commands7 WHERE commands7.command like '" & str_search & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE " & _
                                        "commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(" & _
                                        "SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(" & _
                                        "SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index" & _
                                        " like '" & cmdindex(1) & "')))))) "
        Dim cmdcommandlevel7 As OleDbCommand
        Dim objrecords7 As OleDbDataReader
        Dim commandcount As Integer
        commandcount = 0
        cmd_status = "Command Not Found"
        ' As at level six, only edit on a leaf is refused; the SQL built above is then never
        ' executed.
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then

            cmdcommandlevel7 = New OleDbCommand(sqlquerycommandlevel7, con)
            objrecords7 = cmdcommandlevel7.ExecuteReader


            ' The first reader only counts matches; the query runs again below to read the single
            ' row.
            While objrecords7.Read()
                commandcount = commandcount + 1


            End While
            objrecords7.Close()
            ' With no literal match, the seventh-level placeholder fallback gets the chance to
            ' clear the syntax error.
            If commandcount = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_seventhlevel()
            Else
                If commandcount >= 2 Then
                    cmd_status = "Ambigiuos Command"
                Else
                    If commandcount = 1 Then
                        Dim sttmt As String
                        cmd_status = ""
                        cmdcommandlevel7 = New OleDbCommand(sqlquerycommandlevel7, con)
                        objrecords7 = cmdcommandlevel7.ExecuteReader
                        objrecords7.Read()
                        ' Slot 6 holds the level-seven data, matching the one-slot offset used at
                        ' level six, while cmd_index goes to cmdindex(7).
                        commands(6) = objrecords7!command
                        cmd_smae_hier(6) = objrecords7!nextcmd_same_hierarchy
                        blnLeafStmt(6) = objrecords7!leaf_stmt
                        cmdindex(7) = objrecords7("cmd_index")
                        ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                        Dim intndx2 As Integer

                        Dim index2 As Integer
                        index2 = UBound(routvbles, 1)
                        For intndx2 = 0 To index2
                            routvbles(intndx2) = ""
                        Next
                        find_rout_vbles(sqlquerycommandlevel7)
                        ' The path is words 1 to 5, and word 7 is the value.
                        sttmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)

                        ' Word 6 joins the path when cmd_smae_hier(4) is True or blnLeafStmt(5) is
                        ' False. Example: for split {"set","p1",...,"p7"} the path is "p1 p2 p3 p4
                        ' p5" or ends in " p6", and "p7" is the value.
                        If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                            sttmt = sttmt & " " & cmd_typed_split(6)
                        End If
                        ' As at level six, a failed rename or annotate check clears
                        ' statementpathcheck and leaves with the reader closed.
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            Dim rncheck As Boolean
                            rncheck = config_rename_check(routvbles, sttmt, cmd_typed_split(7))
                            If rncheck = False Then
                                statementpathcheck = False
                                objrecords7.Close()
                                Exit Sub
                            Else


                            End If

                        Else
                            config_modify(routvbles, sttmt, cmd_typed_split(7))

                        End If


                        ' An eighth word exists and the row allows a next level, so resolution
                        ' continues at level eight.
                        If (objrecords7("nextlevel") = True And UBound(cmd_typed_split) > 7) Then
                            cmdindex(7) = objrecords7("cmd_index")
                            leaf_stmt = objrecords7!leaf_stmt
                            check_commandineigthlevel(leaf_stmt)

                        Else
                            ' The row is terminal but words remain, so the leftover is reported as
                            ' not found.
                            If (objrecords7("nextlevel") = False And UBound(cmd_typed_split) >= 8) Then
                                cmd_status = "Command Not Found"

                            Else
                                ' Exactly eight words and a terminal row. edit may not stop on a
                                ' leaf; otherwise the hierarchy check, variable reload and config
                                ' call run once more for word 7.
                                If (objrecords7("nextlevel") = False And UBound(cmd_typed_split) = 7) Then
                                    If cmd_typed_split(0) = "edit" And objrecords7("leaf_stmt") = True Then
                                        cmd_status = "Synatx error,cannot move to that hiererchy"
                                    Else
                                        cmd_status = ""
                                        ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                                        Dim intndx2t As Integer

                                        Dim index2t As Integer
                                        index2t = UBound(routvbles, 1)
                                        For intndx2t = 0 To index2t
                                            routvbles(intndx2t) = ""
                                        Next
                                        find_rout_vbles(sqlquerycommandlevel7)
                                        sttmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)

                                        If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                                            sttmt = sttmt & " " & cmd_typed_split(6)
                                        End If

                                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then

                                            Dim rncheck As Boolean
                                            rncheck = config_rename_check(routvbles, sttmt, cmd_typed_split(7))
                                            If rncheck = False Then
                                                statementpathcheck = False
                                                objrecords7.Close()
                                                Exit Sub
                                            Else


                                            End If
                                        Else
                                            config_modify(routvbles, sttmt, cmd_typed_split(7))

                                        End If
                                    End If
                                Else

                                    ' The row needs more words but none were typed; the
                                    ' eighth-level end_cmd check may still clear the status.
                                    If (objrecords7("nextlevel") = True And UBound(cmd_typed_split) = 7) Then

                                        cmd_status = "Incomplete Command"
                                        leaf_stmt = objrecords7("leaf_stmt")
                                        Dim nxtcmdsamehier As Boolean
                                        nxtcmdsamehier = objrecords7("nextcmd_same_hierarchy")
                                        checkfor_endcommandin_eighthlevel(leaf_stmt, nxtcmdsamehier)

                                    End If
                                End If
                            End If

                        End If
                        ' Closes the second reader on every path that did not already leave early.
                        objrecords7.Close()


                    End If
                End If
            End If
        Else
            ' edit on a leaf statement cannot go deeper than level six.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If

    End Sub

    ''' <summary>
    ''' Seventh-level placeholder fallback. Unlike the sixth-level one, each stopping case closes
    ''' the reader and leaves with Exit Sub instead of Exit While.
    ''' </summary>
    Private Sub checkfor_anglebracfor_seventhlevel()
        Dim str_search As String
        ' Selects rows whose command text starts with "<".
        str_search = "<%"
        Dim cmdtpd, cmdmatch As String
        Dim sqlquerycommandlevel7, sttmt As String
        Dim leaf_stmt As Boolean
        sqlquerycommandlevel7 = "SELECT * From commands7 WHERE commands7.command like '" & str_search & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE " & _
                                        "commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(" & _
                                        "SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(" & _
                                        "SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index" & _
                                        " like '" & cmdindex(1) & "')))))) "

        Dim cmdlevel7 As OleDbCommand
        Dim objrecordslevel7 As OleDbDataReader

        cmdlevel7 = New OleDbCommand(sqlquerycommandlevel7, con)
        objrecordslevel7 = cmdlevel7.ExecuteReader
        While objrecordslevel7.Read
            cmdtpd = objrecordslevel7!command
            cmdmatch = cmd_typed_split(7)
            If identfier_syntax_validate(cmdtpd, cmdmatch) Then
                ' The typed word is stored in place of the placeholder text.
                commands(6) = cmd_typed_split(7)

                cmd_smae_hier(6) = objrecordslevel7!nextcmd_same_hierarchy
                blnLeafStmt(6) = objrecordslevel7!leaf_stmt
                ChkForHieriarchy(cmd_smae_hier(6), blnLeafStmt(6), 6)
                Dim intndx2 As Integer

                Dim index2 As Integer
                index2 = UBound(routvbles, 1)
                For intndx2 = 0 To index2
                    routvbles(intndx2) = ""
                Next
                find_rout_vbles(sqlquerycommandlevel7)
                ' The path and value are built as for a literal level-seven match.
                sttmt = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5)

                If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                    sttmt = sttmt & " " & cmd_typed_split(6)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    Dim rncheck As Boolean
                    rncheck = config_rename_check(routvbles, sttmt, cmd_typed_split(7))
                    ' A failed check leaves cmd_status at the caller's syntax error.
                    If rncheck = False Then
                        statementpathcheck = False
                        objrecordslevel7.Close()
                        Exit Sub
                    Else


                    End If

                Else

                    config_modify(routvbles, sttmt, cmd_typed_split(7))
                End If
                ' The row needs more words and none follow, so cmdindex(7) is set before the
                ' eighth-level end_cmd check that decides completeness.
                If (objrecordslevel7!nextlevel = True And UBound(cmd_typed_split) <= 7) Then
                    cmd_status = "Incomplete Command"
                    cmdindex(7) = objrecordslevel7("cmd_index")
                    leaf_stmt = objrecordslevel7!leaf_stmt
                    Dim nxtcmdsamehier As Boolean
                    nxtcmdsamehier = objrecordslevel7!nextcmd_same_hierarchy
                    checkfor_endcommandin_eighthlevel(leaf_stmt, nxtcmdsamehier)

                    objrecordslevel7.Close()
                    Exit Sub
                Else
                    ' Extra words follow a terminal placeholder, so the caller's syntax error
                    ' status is kept.
                    If (objrecordslevel7!nextlevel = False And UBound(cmd_typed_split) >= 8) Then
                        objrecordslevel7.Close()
                        Exit Sub

                    Else

                        ' A terminal placeholder with no more words: the command is accepted.
                        If (objrecordslevel7!nextlevel = False And UBound(cmd_typed_split) = 7) Then
                            cmd_status = ""
                            objrecordslevel7.Close()
                            Exit Sub


                        Else


                            ' More words follow a placeholder that allows a next level; the status
                            ' is cleared, and the eighth-level call below then sets its own.
                            If (objrecordslevel7!nextlevel = True And UBound(cmd_typed_split) > 7) Then
                                cmd_status = ""
                            End If
                        End If
                    End If
                End If

                ' The other nextlevel True case has already returned, so only the more-words case
                ' reaches here and descends to level eight.
                If objrecordslevel7!nextlevel = True Then
                    cmdindex(7) = objrecordslevel7("cmd_index")
                    leaf_stmt = objrecordslevel7!leaf_stmt
                    check_commandineigthlevel(leaf_stmt)
                End If
            End If
        End While
        ' Reached when the loop ends; if no placeholder validated, cmd_status still holds the
        ' caller's syntax error.
        objrecordslevel7.Close()

    End Sub

End Class
