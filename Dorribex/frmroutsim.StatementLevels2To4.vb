' Walks a typed command through the second, third and fourth levels of a command tree kept in
' tables commands2 to commands4, where each row points to its parent row through ref. At each
' level the token first tries a fixed keyword; failing that, it tries a placeholder row whose
' command starts with '<' and that identfier_syntax_validate accepts. The matched row is recorded
' into the shared commands, cmd_smae_hier, blnLeafStmt and cmdindex arrays, routvbles is
' refreshed, and config_rename_check or config_modify is applied. The row's nextlevel flag and the
' number of tokens left in cmd_typed_split then decide the next step: descend a level, look for an
' end_cmd row that lets the command stop early, or set cmd_status, where an empty string means
' accepted. A failed rename check sets statementpathcheck to False and stops the walk.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits Form

    ''' <summary>
    ''' Resolves the second-level token cmd_typed_split(2) by exact match among commands2 rows whose
    ''' parent is the first-level row in cmdindex(1), so cmdindex(1) must be set before the call.
    ''' Second-level data goes into slot 1 of commands, cmd_smae_hier and blnLeafStmt, and the
    ''' matched row's key goes into cmdindex(2).
    ''' </summary>
    Private Sub condcheckfor_ambiguscommand_seclevel()
        Dim strambiguscmd As String = cmd_typed_split(2)
        ' Single quotes in the typed word are doubled so they stay inside the SQL literal, and the
        ' IN subquery limits the match to children of the current first-level row.
        Dim strambiguscmdsqlcheck As String = "SELECT * From commands2 WHERE commands2.command = '" & Replace(strambiguscmd, "'", "''") & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        Dim ambsqlcmdcommands2 As New OleDbCommand(strambiguscmdsqlcheck, con)
        Dim ambsqldreaderommands2 As OleDbDataReader = ambsqlcmdcommands2.ExecuteReader
        ' Only the first returned row is read. Later columns such as nextlevel are taken from this
        ' same row further down, which is why the reader stays open until the end of the method.
        ambsqldreaderommands2.Read()
        cmd_status = ""
        commands(1) = ambsqldreaderommands2("command")
        cmd_smae_hier(1) = ambsqldreaderommands2("nextcmd_same_hierarchy")
        blnLeafStmt(1) = ambsqldreaderommands2("leaf_stmt")
        cmdindex(2) = ambsqldreaderommands2("cmd_index")
        ' Slot index 1 tells ChkForHieriarchy that this is the second level.
        ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1)
        ' Entries left in routvbles by an earlier level are emptied before find_rout_vbles is
        ' given this level's query.
        Dim intntmvbles As Integer = UBound(routvbles, 1)
        For i As Integer = 0 To intntmvbles
            routvbles(i) = ""
        Next
        find_rout_vbles(strambiguscmdsqlcheck)
        Dim statementBuilder As String = ""
        ' Rename and annotate only validate the path through config_rename_check, and every other
        ' verb goes to config_modify. A False result marks statementpathcheck and abandons the
        ' rest of the walk.
        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
            If config_rename_check(routvbles, statementBuilder, cmd_typed_split(2)) = False Then
                statementpathcheck = False
                ambsqldreaderommands2.Close()
                Exit Sub
            End If
        Else
            config_modify(routvbles, statementBuilder, cmd_typed_split(2))
        End If
        ' UBound counts from zero, so UBound > 2 means a fourth token, cmd_typed_split(3), exists.
        ' Example: 'edit a b c' gives UBound 3, and with nextlevel True the walk descends into
        ' commands3.
        If ambsqldreaderommands2("nextlevel") = True And UBound(cmd_typed_split, 1) > 2 Then
            cmdindex(2) = ambsqldreaderommands2("cmd_index")
            Dim blnleafstmthold As Boolean = ambsqldreaderommands2("leaf_stmt")
            check_commandinthirdlevel(blnleafstmthold)
        ElseIf ambsqldreaderommands2("nextlevel") = False And UBound(cmd_typed_split, 1) >= 3 Then
            cmd_status = "Command Not Found"
        ElseIf ambsqldreaderommands2("nextlevel") = False And UBound(cmd_typed_split, 1) = 2 Then
            If cmd_typed_split(0) = "edit" And ambsqldreaderommands2("leaf_stmt") = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            Else
                cmd_status = ""
                'display path
                If cmd_smae_hier(0) = True And blnLeafStmt(0) = False Then
                    Dim strconfigposition As String = ""
                    Dim strconfigcommand1and2 As String = commands(0) + " " + commands(1)
                    AddStatement(strconfigposition, strconfigcommand1and2)
                ElseIf cmd_smae_hier(0) = False And blnLeafStmt(0) = False Then
                    Dim strconfigposition As String = ""
                    Dim strconfigcommandhier2 As String = commands(0)
                    AddStatement(strconfigposition, strconfigcommandhier2)
                End If
                ' routvbles is refreshed again from the same query before the second config call.
                Dim intntmvbles2 As Integer = UBound(routvbles, 1)
                For i As Integer = 0 To intntmvbles2
                    routvbles(i) = ""
                Next
                find_rout_vbles(strambiguscmdsqlcheck)
                Dim statementBuilder2 As String = ""
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, statementBuilder2, cmd_typed_split(2)) = False Then
                        statementpathcheck = False
                        ambsqldreaderommands2.Close()
                        Exit Sub
                    Else

                    End If
                Else
                    config_modify(routvbles, statementBuilder2, cmd_typed_split(2))
                End If
            End If
        ElseIf ambsqldreaderommands2("nextlevel") = True And UBound(cmd_typed_split, 1) = 2 Then
            Dim blnleafstmthold As Boolean = ambsqldreaderommands2("leaf_stmt")
            Dim tbhishadow As Boolean = ambsqldreaderommands2("nextcmd_same_hierarchy")
            checkfor_endcommandin_thirdlevel(blnleafstmthold, tbhishadow)
        End If
        ambsqldreaderommands2.Close()
    End Sub
    ''' <summary>
    ''' Decides whether a second-level command with children may stop here. It starts from
    ''' 'Incomplete Command' and clears it only if commands3 has an end_cmd row under cmdindex(2),
    ''' or if the row is not followed on the same hierarchy and the verb is not set. Edit into a
    ''' leaf is reported as a syntax error instead. leafstmt and nxtcmdher are the second-level
    ''' row's leaf_stmt and nextcmd_same_hierarchy values.
    ''' </summary>
    Private Sub checkfor_endcommandin_thirdlevel(ByVal leafstmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim strendcmd As String = "end_cmd"
        cmd_status = "Incomplete Command"
        ' end_cmd contains no wildcard, so LIKE acts as an exact match here. The nested subqueries
        ' tie the row to the chosen second-level and first-level rows.
        Dim strambiguscmdsqlcheck As String = "SELECT * From commands3 WHERE commands3.command like '" & strendcmd & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
        Dim ambsqlcmdcommands3 As New OleDbCommand(strambiguscmdsqlcheck, con)
        Dim ambsqldreaderommands3 As OleDbDataReader = ambsqlcmdcommands3.ExecuteReader
        If ambsqldreaderommands3.HasRows Then
            cmd_status = ""
            If cmd_smae_hier(0) = True And blnLeafStmt(0) = False Then
                Dim strconfigposition As String = ""
                Dim strconfigcommand1and2 As String = commands(0) + " " + commands(1)
                AddStatement(strconfigposition, strconfigcommand1and2)
            ElseIf cmd_smae_hier(0) = False And blnLeafStmt(0) = False Then
                Dim strconfigposition As String = ""
                Dim strconfigcommandhier2 As String = commands(0)
                AddStatement(strconfigposition, strconfigcommandhier2)
            End If
            Dim intntmvbles3 As Integer = UBound(routvbles, 1)
            For i As Integer = 0 To intntmvbles3
                routvbles(i) = ""
            Next
            ' find_rout_vbles reads the end_cmd query here, and the config calls receive an empty
            ' string in place of a typed token.
            find_rout_vbles(strambiguscmdsqlcheck)
            Dim statementBuilder3 As String = ""
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, statementBuilder3, "") = False Then
                    statementpathcheck = False
                    ambsqldreaderommands3.Close()
                    Exit Sub
                Else

                End If
            Else
                config_modify(routvbles, statementBuilder3, "")
            End If
        ElseIf cmd_typed_split(0) = "edit" And leafstmt = True Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
        ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
            cmd_status = ""
        End If
        ambsqldreaderommands3.Close()
    End Sub
    ''' <summary>
    ''' Handles a second-level token that matched no fixed keyword by trying placeholder rows of
    ''' commands2, those whose command starts with '&lt;', in the order the reader returns them. A
    ''' row that identfier_syntax_validate accepts for cmd_typed_split(2) is recorded. If none does,
    ''' cmd_status keeps the 'expecting &lt;identifier&gt;' message set at the start.
    ''' </summary>
    Private Sub checkfor_anglebracfor_seclevel()
        Dim stranglebrac As String = "<%"
        Dim strendcommand As String = "end_cmd"
        ' Prefix pattern built from the first-level token. It is used only in the end_cmd query
        ' below, to find the parent in commands1 by its command text rather than by cmdindex(1).
        Dim strambiguscmdsqlcheck As String = Replace(cmd_typed_split(1), "'", "''") + "%"
        'if command is ambigus 
        cmd_status = "syntax error, expecting <identifier>."
        ' '<%' matches any command beginning with '<', so every placeholder under the current
        ' first-level row is a candidate.
        Dim strambiguscmdsqlcheckfor_anglebrac As String = "SELECT * From commands2 WHERE command like '" & stranglebrac & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        Dim ambsqlcmd_forangelbrac As New OleDbCommand(strambiguscmdsqlcheckfor_anglebrac, con)
        Dim ambsqldreader_forangelbrac As OleDbDataReader = ambsqlcmd_forangelbrac.ExecuteReader
        While ambsqldreader_forangelbrac.Read()
            Dim strindbcommand2 As String = ambsqldreader_forangelbrac("command")
            Dim userinputforangelbrac As String = cmd_typed_split(2)
            If identfier_syntax_validate(strindbcommand2, userinputforangelbrac) Then
                ' The user's own text, not the placeholder template, becomes commands(1), so later
                ' paths show the typed identifier.
                commands(1) = cmd_typed_split(2)
                cmd_smae_hier(1) = ambsqldreader_forangelbrac("nextcmd_same_hierarchy")
                blnLeafStmt(1) = ambsqldreader_forangelbrac("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(1), blnLeafStmt(1), 1) 'changes config in mdi sent as one not zero because second level
                Dim intntmvbles3 As Integer = UBound(routvbles, 1)
                For i As Integer = 0 To intntmvbles3
                    routvbles(i) = ""
                Next
                find_rout_vbles(strambiguscmdsqlcheckfor_anglebrac)
                Dim tbchckdrt As String = ""
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, tbchckdrt, cmd_typed_split(2)) = False Then
                        statementpathcheck = False
                        ambsqldreader_forangelbrac.Close()
                        Exit Sub
                    Else

                    End If
                Else
                    config_modify(routvbles, tbchckdrt, cmd_typed_split(2))
                End If
                ' The row has children but no token was typed beyond cmd_typed_split(2). The code
                ' looks for an end_cmd child to see whether the command is complete, and the loop
                ' ends after this branch either way.
                If ambsqldreader_forangelbrac("nextlevel") = True And UBound(cmd_typed_split, 1) <= 2 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(2) = ambsqldreader_forangelbrac("cmd_index")
                    ' Unlike checkfor_endcommandin_thirdlevel, the first-level parent is matched
                    ' here by command LIKE the typed first-level word plus '%'.
                    Dim strambiguscmdsqlcheckforendcommand As String = "SELECT * From commands3 WHERE commands3.command like '" & strendcommand & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.command like '" & strambiguscmdsqlcheck & "' )) "
                    Dim ambsqlcmdcommands3forendcommand As New OleDbCommand(strambiguscmdsqlcheckforendcommand, con)
                    Dim ambsqldreaderommands3forendcommand As OleDbDataReader = ambsqlcmdcommands3forendcommand.ExecuteReader
                    If ambsqldreaderommands3forendcommand.HasRows = True Then
                        cmd_status = ""
                        Dim intntmvbles4 As Integer = UBound(routvbles, 1)
                        For i As Integer = 0 To intntmvbles4
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(strambiguscmdsqlcheckforendcommand)
                        Dim tbchckdrt3 As String = ""
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, tbchckdrt3, "") = False Then
                                statementpathcheck = False
                                ambsqldreaderommands3forendcommand.Close()
                                ambsqldreader_forangelbrac.Close()
                                Exit Sub
                            Else

                            End If
                        Else
                            config_modify(routvbles, tbchckdrt3, "")
                        End If
                    ElseIf cmd_typed_split(0) = "edit" And ambsqldreader_forangelbrac("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    ElseIf ambsqldreader_forangelbrac("nextcmd_same_hierarchy") = False And cmd_typed_split(0) <> "set" Then
                        cmd_status = ""
                    End If
                    ambsqldreaderommands3forendcommand.Close()
                    Exit While
                ElseIf ambsqldreader_forangelbrac("nextlevel") = False And UBound(cmd_typed_split, 1) >= 3 Then
                    Exit While
                ElseIf ambsqldreader_forangelbrac("nextlevel") = False And UBound(cmd_typed_split, 1) = 2 Then
                    cmd_status = ""
                    Exit While
                ElseIf ambsqldreader_forangelbrac("nextlevel") = True And UBound(cmd_typed_split, 1) > 2 Then
                    cmd_status = ""
                End If
                ' Only the last branch above reaches this point with nextlevel True, since the
                ' first such branch leaves the loop. The loop does not exit after descending, so
                ' reading continues with any further placeholder rows.
                If ambsqldreader_forangelbrac("nextlevel") = True Then
                    cmdindex(2) = ambsqldreader_forangelbrac("cmd_index")
                    Dim blnleafstmthold As Boolean = ambsqldreader_forangelbrac("leaf_stmt")
                    check_commandinthirdlevel(blnleafstmthold) 'hasawel arg. to function
                End If
            End If
        End While
        ambsqldreader_forangelbrac.Close()
    End Sub
    ''' <summary>
    ''' Resolves the third-level token by prefix, so an abbreviation works: typed 'ab' becomes the
    ''' pattern 'ab%'. Zero matches fall back to placeholder rows, and two or more are reported as
    ''' ambiguous. Exactly one match is recorded into slot 2 of the shared arrays and into
    ''' cmdindex(3). leaf_stmt is the second-level row's flag, and edit into a leaf second-level row
    ''' is refused before any query runs.
    ''' </summary>
    Private Sub check_commandinthirdlevel(ByVal leaf_stmt As Boolean)
        cmd_status = "Command Not Found"
        Dim strambiguscmdsqlcheck As String = Replace(cmd_typed_split(3), "'", "''") + "%"
        Dim strambiguscmdsqlcheckforcommands3 As String = "SELECT * From commands3 WHERE commands3.command like '" & strambiguscmdsqlcheck & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            Dim ambsqlcmdcommands3 As New OleDbCommand(strambiguscmdsqlcheckforcommands3, con)
            Dim ambsqldreaderomands3 As OleDbDataReader = ambsqlcmdcommands3.ExecuteReader
            Dim counter3 As Integer = 0
            ' Rows are counted first to classify the match. Example: 'ab' against keywords 'ab'
            ' and 'abc' gives counter3 = 2, so even an exact keyword is ambiguous when it is also
            ' the prefix of another keyword.
            Do While (ambsqldreaderomands3.Read() = True)
                counter3 = counter3 + 1
            Loop
            ambsqldreaderomands3.Close()
            If counter3 = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_thirdlevel()
                Exit Sub
            ElseIf counter3 >= 2 Then
                cmd_status = "Ambigiuos Command"
                Exit Sub
            ElseIf counter3 = 1 Then
                cmd_status = ""
                ' The counting reader has been consumed and closed, so the query runs again to
                ' read the single matching row.
                ambsqlcmdcommands3 = New OleDbCommand(strambiguscmdsqlcheckforcommands3, con)
                ambsqldreaderomands3 = ambsqlcmdcommands3.ExecuteReader
                ambsqldreaderomands3.Read()
                commands(2) = ambsqldreaderomands3("command")
                cmd_smae_hier(2) = ambsqldreaderomands3("nextcmd_same_hierarchy")
                blnLeafStmt(2) = ambsqldreaderomands3("leaf_stmt")
                cmdindex(3) = ambsqldreaderomands3("cmd_index")
                ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2) 'changes config in mdi 
                Dim intntmvbles3 As Integer = UBound(routvbles, 1)
                For i As Integer = 0 To intntmvbles3
                    routvbles(i) = ""
                Next
                find_rout_vbles(strambiguscmdsqlcheckforcommands3)
                ' Name passed to the config calls: the first-level word, plus the second-level
                ' word when the first level is on the same hierarchy or the second level is not a
                ' leaf. Example: tokens 'set a b c' with a non-leaf second level give 'a b'.
                Dim tbhbrwsname As String = cmd_typed_split(1)
                If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                    tbhbrwsname = tbhbrwsname + " " + cmd_typed_split(2)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, tbhbrwsname, cmd_typed_split(3)) = False Then
                        statementpathcheck = False
                        ambsqldreaderomands3.Close()
                        Exit Sub
                    Else

                    End If
                Else
                    config_modify(routvbles, tbhbrwsname, cmd_typed_split(3))
                End If
                ' Same decision as at the second level, shifted by one: UBound > 3 means a fifth
                ' token exists, and the walk continues in check_commandinfourthlevel.
                If ambsqldreaderomands3("nextlevel") = True And UBound(cmd_typed_split, 1) > 3 Then
                    cmdindex(3) = ambsqldreaderomands3("cmd_index")
                    Dim blnleafstmthold As Boolean = ambsqldreaderomands3("leaf_stmt")
                    check_commandinfourthlevel(blnleafstmthold)
                ElseIf ambsqldreaderomands3("nextlevel") = False And UBound(cmd_typed_split, 1) >= 4 Then
                    cmd_status = "Command Not Found"
                ElseIf ambsqldreaderomands3("nextlevel") = False And UBound(cmd_typed_split, 1) = 3 Then
                    If cmd_typed_split(0) = "edit" And ambsqldreaderomands3("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        'SHOW CONFIG POSITION
                        cmd_status = ""
                        ' ChkForHieriarchy is called again for slot 2 in two cases: when the
                        ' second level continues on the same hierarchy, or when neither the first
                        ' nor the second level does and the second level is not a leaf.
                        If cmd_smae_hier(1) = True And blnLeafStmt(1) = False Then
                            ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                        ElseIf cmd_smae_hier(1) = False And cmd_smae_hier(0) = False And blnLeafStmt(1) = False Then
                            ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2)
                        End If
                        Dim intntmvbles4 As Integer = UBound(routvbles, 1)
                        For i As Integer = 0 To intntmvbles4
                            routvbles(i) = ""
                        Next
                        find_rout_vbles(strambiguscmdsqlcheckforcommands3)
                        Dim tbhbrwsname1 As String = cmd_typed_split(1)
                        If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                            tbhbrwsname1 = tbhbrwsname1 + " " + cmd_typed_split(2)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, tbhbrwsname1, cmd_typed_split(3)) = False Then
                                statementpathcheck = False
                                ambsqldreaderomands3.Close()
                                Exit Sub
                            Else

                            End If
                        Else
                            config_modify(routvbles, tbhbrwsname1, cmd_typed_split(3))
                        End If
                    End If
                ElseIf ambsqldreaderomands3("nextlevel") = True And UBound(cmd_typed_split, 1) = 3 Then
                    cmd_status = "Incomplete Command"
                    Dim leaf_stmtf4 As Boolean = ambsqldreaderomands3("leaf_stmt")
                    Dim nextcmd_same_hierarchyf4 As Boolean = ambsqldreaderomands3("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fourthlevel(leaf_stmtf4, nextcmd_same_hierarchyf4)
                End If
                ambsqldreaderomands3.Close()
            End If
        Else
            ' Reached when the verb is edit and the second-level row is a leaf.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Third-level counterpart of checkfor_anglebracfor_seclevel: tries commands3 placeholder rows
    ''' under cmdindex(2) and cmdindex(1) against cmd_typed_split(3). Every outcome branch closes
    ''' the reader and returns, except the one with children and more tokens. That branch clears
    ''' cmd_status, descends into check_commandinfourthlevel and then keeps reading further
    ''' placeholder rows. If no row validates, cmd_status keeps the value check_commandinthirdlevel
    ''' set before the call.
    ''' </summary>
    Private Sub checkfor_anglebracfor_thirdlevel()
        Dim stranglebrac As String = "<%"
        Dim strambiguscmdsqlcheck As String
        Dim userinput As String
        Dim strambiguscmdsqlcheckfor_anglebrac As String = "SELECT * From commands3 WHERE commands3.command like '" & stranglebrac & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
        Dim ambsqlcmd_forangelbrac2 As New OleDbCommand(strambiguscmdsqlcheckfor_anglebrac, con)
        Dim ambsqldreader_forangelbrac2 As OleDbDataReader = ambsqlcmd_forangelbrac2.ExecuteReader
        While ambsqldreader_forangelbrac2.Read()
            strambiguscmdsqlcheck = ambsqldreader_forangelbrac2("command")
            userinput = cmd_typed_split(3)
            If identfier_syntax_validate(strambiguscmdsqlcheck, userinput) = True Then
                ' The typed identifier, not the template, is stored as the third-level command.
                commands(2) = cmd_typed_split(3)
                cmd_smae_hier(2) = ambsqldreader_forangelbrac2("nextcmd_same_hierarchy")
                blnLeafStmt(2) = ambsqldreader_forangelbrac2("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2) 'changes config in mdi hena hyb2a maktob 2
                Dim intntmvbles5 As Integer = UBound(routvbles, 1)
                For i As Integer = 0 To intntmvbles5
                    routvbles(i) = ""
                Next
                find_rout_vbles(strambiguscmdsqlcheckfor_anglebrac)
                Dim tbhbrwsname2 As String = cmd_typed_split(1)
                If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                    tbhbrwsname2 = tbhbrwsname2 + " " + cmd_typed_split(2)
                End If
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, tbhbrwsname2, cmd_typed_split(3)) = False Then
                        statementpathcheck = False
                        ambsqldreader_forangelbrac2.Close()
                        Exit Sub
                    Else

                    End If
                Else
                    config_modify(routvbles, tbhbrwsname2, cmd_typed_split(3))
                End If
                ' Children but no fourth token: the status is preset to 'Incomplete Command'
                ' because checkfor_endcommandin_fourthlevel never sets it and only clears or
                ' replaces it.
                If ambsqldreader_forangelbrac2("nextlevel") = True And UBound(cmd_typed_split, 1) <= 3 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(3) = ambsqldreader_forangelbrac2("cmd_index")
                    Dim leaf_stmtf4 As Boolean = ambsqldreader_forangelbrac2("leaf_stmt")
                    Dim nextcmd_same_hierarchyf4 As Boolean = ambsqldreader_forangelbrac2("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fourthlevel(leaf_stmtf4, nextcmd_same_hierarchyf4)
                    ambsqldreader_forangelbrac2.Close()
                    Exit Sub
                ElseIf ambsqldreader_forangelbrac2("nextlevel") = False And UBound(cmd_typed_split, 1) >= 4 Then
                    ambsqldreader_forangelbrac2.Close()
                    Exit Sub
                ElseIf ambsqldreader_forangelbrac2("nextlevel") = False And UBound(cmd_typed_split, 1) = 3 Then
                    cmd_status = ""
                    ambsqldreader_forangelbrac2.Close()
                    Exit Sub
                ElseIf ambsqldreader_forangelbrac2("nextlevel") = True And UBound(cmd_typed_split, 1) > 3 Then
                    cmd_status = ""
                End If
                If ambsqldreader_forangelbrac2("nextlevel") = True Then
                    cmdindex(3) = ambsqldreader_forangelbrac2("cmd_index")
                    Dim blnleafstmthold As Boolean = ambsqldreader_forangelbrac2("leaf_stmt")
                    check_commandinfourthlevel(blnleafstmthold) 'hasawel arg. to function
                End If
            End If
        End While
        ambsqldreader_forangelbrac2.Close()
    End Sub
    ''' <summary>
    ''' Checks whether a third-level command with children may stop at four tokens by looking for an
    ''' end_cmd row in commands4 beneath cmdindex(3), cmdindex(2) and cmdindex(1). It relies on the
    ''' caller having set 'Incomplete Command' and only clears that status or replaces it with the
    ''' edit-into-leaf error. leafstmt and nxtcmdher come from the third-level row.
    ''' </summary>
    Private Sub checkfor_endcommandin_fourthlevel(ByVal leafstmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim strendcmd As String = "end_cmd"
        'SAME PROBLEMS SQL COMMAND TOO LONG
        Dim strambiguscmdsqlcheck As String = "SELECT * From commands4 WHERE commands4.command like '" & strendcmd & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))) "
        Dim ambsqlcmdcommands4 As New OleDbCommand(strambiguscmdsqlcheck, con)
        Dim ambsqldreaderommands4 As OleDbDataReader = ambsqlcmdcommands4.ExecuteReader
        If ambsqldreaderommands4.HasRows = True Then
            cmd_status = ""
            Dim intntmvbles4 As Integer = UBound(routvbles, 1)
            For i As Integer = 0 To intntmvbles4
                routvbles(i) = ""
            Next
            find_rout_vbles(strambiguscmdsqlcheck)
            ' Same path-name rule as in check_commandinthirdlevel: the first-level word, plus the
            ' second-level word under the same conditions.
            Dim tbhwol As String = cmd_typed_split(1)
            If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                tbhwol = tbhwol + " " + cmd_typed_split(2)
            End If
            ' Rename and annotate are checked against the typed third-level token, while
            ' config_modify receives an empty string in its place.
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, tbhwol, cmd_typed_split(3)) = False Then
                    statementpathcheck = False
                    ambsqldreaderommands4.Close()
                    Exit Sub
                Else

                End If
            Else
                config_modify(routvbles, tbhwol, "")
            End If
        ElseIf cmd_typed_split(0) = "edit" And leafstmt = True Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
        ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
            cmd_status = ""
        End If
        ambsqldreaderommands4.Close()
    End Sub
End Class
