' Builds "Possible completions" help text for a multi-level command line by walking tables
' commands1 through commands13, where each row points with ref at its parent's cmd_index.
' Help_CmdMiddle escapes and splits the typed line into the shared cmd_typed_split array, then
' check_help_commandinfirstlevel_withoutspace matches the first word and records its index in
' cmdindex(1) before descending. Deeper routines rely on cmdindex(1) up to the level above them
' already holding the chosen path, because their nested IN subqueries rebuild that whole path. A
' deep word that matches no fixed command is tried against angle-bracket placeholder rows, and the
' nextlevel functions list a node's children with descriptions. All output is appended to the
' shared cmd_help string, which Help_CmdMiddle copies into cmd_status.
Imports System.Data.OleDb
Imports System.Management

Partial Public Class frmroutsim
    Inherits Form

    ''' <summary>
    ''' Tries token 12 against the placeholder rows of commands12 whose command begins with '&lt;',
    ''' under the path in cmdindex(1) to cmdindex(11). This is for a word that matched no fixed
    ''' command. cmd_typed_split must have at least 13 entries, and the cmd_typed parameter is not
    ''' read.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintwelvethlevel(ByVal cmd_typed As String)

        Dim cm As OleDbCommand
        Dim s As OleDbDataReader
        Dim testcmd As String = "<%"
        Dim strvarchartest As String
        Dim strvariablecmdtyped As String
        Dim helpvariablevalue As String = ""

        ' The nested IN chain keeps only commands12 rows whose ancestors at every level from 11
        ' down to 1 carry the recorded cmd_index values, so a same-named placeholder under another
        ' branch is not returned.
        cm = New OleDbCommand("SELECT * From commands12 " & _
                                   "WHERE commands12.command like '" & testcmd & "' and ref in(select commands11.cmd_index from commands11 where commands11.cmd_index like '" & _
                                   cmdindex(11) & "' and ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like '" & _
                                   cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & _
                                   cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & _
                                   cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & _
                                   cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & _
                                   cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & _
                                   cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & _
                                   cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & _
                                   cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & _
                                   cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                                   cmdindex(1) & "'))))))))))) ", con)
        s = cm.ExecuteReader()
        While s.Read
            strvarchartest = s("command")
            strvariablecmdtyped = cmd_typed_split(12)
            ' identfier_syntax_validate decides whether the typed word fits the placeholder. A
            ' rejected row is skipped and the next placeholder is tried.
            If identfier_syntax_validate(strvarchartest, strvariablecmdtyped) Then
                commands(11) = cmd_typed_split(12)
                ' Three of the four combinations of nextlevel and "more words follow" stop the
                ' scan. Only nextlevel True with further words lets the loop move on to the next
                ' placeholder.
                If s("nextlevel") = False And UBound(cmd_typed_split) >= 13 Then
                    Exit While
                End If
                If s("nextlevel") = True And UBound(cmd_typed_split) = 12 Then
                    Exit While
                End If
                ' A leaf placeholder that is also the last typed word completes the command, so
                ' carriage return is the only completion offered. Example: UBound 12 with
                ' nextlevel False.
                If s("nextlevel") = False And UBound(cmd_typed_split) = 12 Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & helpvariablevalue
                    Exit While
                End If
            End If
        End While
        s.Close()
    End Sub


    ''' <summary>
    ''' Looks up token 13 as a prefix of the fixed commands in commands13, under the path in
    ''' cmdindex(1) to cmdindex(12). Nothing is queried when leaf_stmt is True and the first word is
    ''' "edit".
    ''' </summary>
    Private Sub check_help_commandinthirteenthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)

        ' Appending % makes the typed fragment a LIKE prefix pattern, so "desc" matches
        ' "description".
        Dim strcmd_typed As String = cmd_typed_split(13) & "%"
        Dim strquery As String = ""
        Dim cm As OleDbCommand
        Dim dr As OleDbDataReader
        Dim helpvariablevalue As String = ""
        Dim rowcount As Integer
        Dim tempstrng As String = ""

        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            strquery = "SELECT * From commands13 WHERE commands13.command like '" & strcmd_typed & "' and ref in (Select commands12.cmd_index from commands12 where commands12.cmd_index like '" & _
                        cmdindex(12) & "' and ref in (Select commands11.cmd_index from commands11 where commands11.cmd_index like '" & _
                        cmdindex(11) & "' and ref in (Select commands10.cmd_index from commands10 where commands10.cmd_index like '" & _
                        cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & _
                        cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & _
                        cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & _
                        cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & _
                        cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & _
                        cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & _
                        cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & _
                        cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & _
                        cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                        cmdindex(1) & "')))))))))))) "

            ' This first pass only counts matches. OleDbDataReader reads forward once, so the
            ' single-match branch runs the same query again to fetch the row.
            cm = New OleDbCommand(strquery, con)
            dr = cm.ExecuteReader
            While dr.Read()
                rowcount = rowcount + 1
            End While
            dr.Close()
            ' When no fixed command starts with the word, the word is tried as a placeholder value
            ' instead. Two or more matches record nothing.
            If rowcount = 0 Then
                anglebrac_checkfor_helpcmdinthirteenthlevel(cmd_typed)

            ElseIf rowcount >= 2 Then

            ElseIf rowcount = 1 Then
                ' With exactly one match, the full command name replaces the typed prefix in
                ' commands(13).
                cm = New OleDbCommand(strquery, con)
                dr = cm.ExecuteReader
                dr.Read()
                commands(13) = dr("command")
                tempstrng = tempstrng & vbNewLine & "carriage return"
                tempstrng = tempstrng & helpvariablevalue
                dr.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs the same placeholder check one level deeper: token 13 against commands13 rows beginning
    ''' with '&lt;' under cmdindex(1) to cmdindex(12), storing the word in commands(12).
    ''' cmd_typed_split needs at least 14 entries.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirteenthlevel(ByVal cmd_typed As String)

        Dim cm As OleDbCommand
        Dim s As OleDbDataReader
        Dim testcmd As String = "<%"
        Dim strvarchartest As String
        Dim strvariablecmdtyped As String
        Dim helpvariablevalue As String = ""

        cm = New OleDbCommand("SELECT * From commands13 " & _
                                   "WHERE commands13.command like '" & testcmd & "' and ref in(select commands12.cmd_index from commands12 where commands12.cmd_index like '" & _
                                   cmdindex(12) & "' and ref in(select commands11.cmd_index from commands11 where commands11.cmd_index like '" & _
                                   cmdindex(11) & "' and ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like '" & _
                                   cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & _
                                   cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & _
                                   cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & _
                                   cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & _
                                   cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & _
                                   cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & _
                                   cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & _
                                   cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & _
                                   cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                                   cmdindex(1) & "')))))))))))) ", con)
        s = cm.ExecuteReader()
        While s.Read
            strvarchartest = s("command")
            strvariablecmdtyped = cmd_typed_split(13)
            If identfier_syntax_validate(strvarchartest, strvariablecmdtyped) Then
                commands(12) = cmd_typed_split(13)
                ' At this level, UBound 13 means token 13 is the last word, and UBound 14 or more
                ' means further words follow.
                If s("nextlevel") = False And UBound(cmd_typed_split) >= 14 Then
                    Exit While
                End If
                If s("nextlevel") = True And UBound(cmd_typed_split) = 13 Then
                    Exit While
                End If
                If s("nextlevel") = False And UBound(cmd_typed_split) = 13 Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & helpvariablevalue
                    Exit While
                End If
            End If
        End While
        s.Close()
    End Sub


    ''' <summary>
    ''' Appends the children of the node in cmdindex(10), read from commands11, to cmd_help and
    ''' returns the accumulated text. cmd_typed is only checked for whether it contains a space.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_fortenthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String

        Dim cm As OleDbCommand
        Dim s As OleDbDataReader
        Dim helpvariablevalue As String = ""
        ' The whole table is read and filtered row by row below, so sorting by command is what
        ' keeps the listed children alphabetical.
        cm = New OleDbCommand("SELECT * From commands11 order by commands11.command ", con)
        s = cm.ExecuteReader()
        ' In edit mode, when a non-leaf node is reached after a typed space, carriage return is
        ' offered first unless nxtcmdhrchy is True.
        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbNewLine & "carriage return"
            cmd_help = cmd_help & helpvariablevalue
        End If
        While s.Read
            ' Only children whose ref equals cmdindex(10) are listed, under the same edit and
            ' leaf_stmt rule as the other levels.
            If s("ref") = cmdindex(10) And (s("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                ' An end_cmd row stands for finishing the command, so it is shown as carriage
                ' return instead of by its own name.
                If s("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                Else
                    cmd_help = cmd_help & vbNewLine & s("command")
                End If
                ' Pads to column 40 so that descriptions line up; a 9-character name gets 31
                ' spaces. The length is taken from the stored command, so for end_cmd the padding
                ' is 33 even though "carriage return" is printed.
                cmd_help = cmd_help & Space(40 - Len(s("command"))) & s("command_desc")
            End If
        End While
        s.Close()
        Return cmd_help
    End Function


    ''' <summary>
    ''' Produces the same listing as the tenth-level function, but for the children of cmdindex(11),
    ''' read from commands12.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_foreleventhlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
        Dim cm As OleDbCommand
        Dim s As OleDbDataReader
        Dim helpvariablevalue As String = ""
        cm = New OleDbCommand("SELECT * From commands12 order by commands12.command ", con)
        s = cm.ExecuteReader()

        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help = cmd_help & vbNewLine & "carriage return"
            cmd_help = cmd_help & helpvariablevalue
        End If
        While s.Read
            ' ref is compared in code rather than in SQL, so every row of commands12 is read on
            ' each call.
            If s("ref") = cmdindex(11) And (s("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
                If s("command") = "end_cmd" Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                Else
                    cmd_help = cmd_help & vbNewLine & s("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(s("command"))) & s("command_desc")
            End If
        End While
        s.Close()
        Return cmd_help
    End Function

    ''' <summary>
    ''' Placeholder check at level 11: token 11 is matched against commands11 rows beginning with
    ''' '&lt;' whose parent chain matches cmdindex(1) to cmdindex(10).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineleventhlevel(ByVal cmd_typed As String)

        Dim cm As OleDbCommand
        Dim s As OleDbDataReader
        Dim testcmd As String = "<%"
        Dim strvarchartest As String
        Dim strvariablecmdtyped As String
        Dim helpvariablevalue As String = ""

        cm = New OleDbCommand("SELECT * From commands11 " & _
                                   "WHERE commands11.command like '" & testcmd & "' and ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like '" & _
                                   cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & _
                                   cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & _
                                   cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & _
                                   cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & _
                                   cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & _
                                   cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & _
                                   cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & _
                                   cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & _
                                   cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                                   cmdindex(1) & "')))))))))) ", con)
        s = cm.ExecuteReader()
        While s.Read
            strvarchartest = s("command")
            strvariablecmdtyped = cmd_typed_split(11)
            If identfier_syntax_validate(strvarchartest, strvariablecmdtyped) Then
                commands(10) = cmd_typed_split(10)
                ' At this level, UBound 11 means token 11 is the last word, and 12 or more means
                ' further words follow, as at the other levels.
                If s("nextlevel") = False And UBound(cmd_typed_split) >= 12 Then
                    Exit While
                End If
                If s("nextlevel") = True And UBound(cmd_typed_split) = 11 Then
                    Exit While
                End If
                If s("nextlevel") = False And UBound(cmd_typed_split) = 11 Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & helpvariablevalue
                    Exit While
                End If
            End If
        End While
        s.Close()
    End Sub

    ''' <summary>
    ''' Placeholder check at level 10: token 10 is matched against commands10 rows beginning with
    ''' '&lt;' under cmdindex(1) to cmdindex(9), and the word is stored in commands(9).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintenthlevel(ByVal cmd_typed As String)

        Dim cm As OleDbCommand
        Dim s As OleDbDataReader
        Dim testcmd As String = "<%"
        Dim strvarchartest As String
        Dim strvariablecmdtyped As String
        Dim helpvariablevalue As String = ""

        ' There are nine nested subqueries here, one per level from 9 down to 1. Each deeper level
        ' adds one IN clause and one closing parenthesis.
        cm = New OleDbCommand("SELECT * From commands10 " & _
                                   "WHERE commands10.command like '" & testcmd & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & _
                                   cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & _
                                   cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & _
                                   cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & _
                                   cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & _
                                   cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & _
                                   cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & _
                                   cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & _
                                   cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & _
                                   cmdindex(1) & "'))))))))) ", con)
        s = cm.ExecuteReader()
        While s.Read
            strvarchartest = s("command")
            strvariablecmdtyped = cmd_typed_split(10)
            If identfier_syntax_validate(strvarchartest, strvariablecmdtyped) Then
                commands(9) = cmd_typed_split(10)
                If s("nextlevel") = False And UBound(cmd_typed_split) >= 11 Then
                    Exit While
                End If
                If s("nextlevel") = True And UBound(cmd_typed_split) = 10 Then
                    Exit While
                End If
                If s("nextlevel") = False And UBound(cmd_typed_split) = 10 Then
                    cmd_help = cmd_help & vbNewLine & "carriage return"
                    cmd_help = cmd_help & helpvariablevalue
                    Exit While
                End If
            End If
        End While
        s.Close()
    End Sub


    ''' <summary>
    ''' Entry point for help on a partly typed line: it resets the help text, escapes and splits the
    ''' line, then starts lookup at the first level. cmd_typed_banner is the text that gets split;
    ''' cmd_typed is only used for the space test in cm mode.
    ''' </summary>
    Private Sub Help_CmdMiddle(ByVal cmd_typed_banner As String, ByVal cmd_typed As String)

        Dim cmd_typedc() As String
        Dim local_variable As Integer
        ' This header is later compared with cmd_help to tell whether any lookup appended
        ' something.
        cmd_help = vbNewLine & "Possible completions:"
        cmd_response = ""
        ' Only entries 0 to 9 are cleared, while the deeper routines here write commands(9) to
        ' commands(13).
        For local_variable = 0 To 9 Step 1
            commands(local_variable) = ""
        Next
        ' In om mode the word omcmd is prefixed, so token 0 is omcmd and lookup from token 1
        ' reaches the user's first word.
        If mode = "om" Then
            cmd_typed_banner = "omcmd " & cmd_typed_banner
        End If
        ' Doubling single quotes keeps the words valid inside the quoted SQL literals that every
        ' lookup builds. "[" is replaced as well, so "a[b" becomes "a''b".
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''")
        cmd_typed_banner = Replace(cmd_typed_banner, "[", "''")
        ' Every routine in this file shares cmd_typed_split and indexes it by level. cmd_typedc is
        ' a local copy used only for the first lookup.
        cmd_typed_split = Split(cmd_typed_banner, " ")
        cmd_typedc = Split(cmd_typed_banner, " ")
        ' In cm mode, a line without a space goes to Help_Conf_FirstLevel with Hlp_CmdMid set, and
        ' this routine stops there.
        If mode = "cm" Then
            If InStr(cmd_typed, " ") = 0 Then
                Hlp_CmdMid = True
                Help_Conf_FirstLevel(cmd_typed)
                Exit Sub
            End If
        End If
        ' Token 0 is skipped, since it is omcmd in om mode and is what later filters compare with
        ' "edit". The line therefore needs at least two words by this point.
        check_help_commandinfirstlevel_withoutspace(cmd_typedc(1))
        cmd_status = cmd_help
        ' If cmd_help still equals the bare header, nothing matched, for example when no command
        ' starts with the typed prefix.
        If cmd_status = vbNewLine & "Possible completions:" Then
            cmd_status = cmd_status & vbNewLine & "Commands Not Available"
        End If

    End Sub

    ''' <summary>
    ''' Matches cmdtyped as a prefix of the first-level commands for the current mode and
    ''' dev_used_ind. It then lists the candidates, descends to level two, or lists the single
    ''' match.
    ''' </summary>
    Private Sub check_help_commandinfirstlevel_withoutspace(ByVal cmdtyped As String)
        Dim rowcount As Integer
        cmdtyped = cmdtyped & "%"
        Dim cm As OleDbCommand
        Dim dr As OleDbDataReader
        Dim leaf_stmt As Boolean
        Dim strquery As String
        ' mode is inserted inside quotes, but dev_used_ind is concatenated without quotes, so its
        ' text must already be valid bare in SQL.
        strquery = "SELECT * From commands1 WHERE command like '" & cmdtyped & "' and commandmode = '" & mode & "' and ref=" & dev_used_ind

        cm = New OleDbCommand(strquery, con)
        dr = cm.ExecuteReader
        ' This is a counting pass; because the reader is forward-only, each branch below runs
        ' strquery again.
        While dr.Read()
            rowcount = rowcount + 1
        End While
        dr.Close()
        ' When nothing matches, nothing is added, so Help_CmdMiddle reports Commands Not
        ' Available.
        If rowcount = 0 Then

        ElseIf rowcount >= 2 Then
            ' An ambiguous prefix in the last word (UBound 1) lists every match, so "int" matching
            ' interface and interval lists both. When further words follow, nothing is added.
            If UBound(cmd_typed_split) = 1 Then
                cm = New OleDbCommand(strquery, con)
                dr = cm.ExecuteReader
                While dr.Read()
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & dr("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End While
                dr.Close()
            ElseIf UBound(cmd_typed_split) > 2 Then

            End If

        ElseIf rowcount = 1 Then
            cm = New OleDbCommand(strquery, con)

            dr = cm.ExecuteReader
            dr.Read()
            ' The full name and cmd_index are stored before any branch, because every deeper query
            ' builds its ref chain from cmdindex(1).
            commands(0) = dr("command")
            cmdindex(1) = dr("cmd_index")
            ' A node with children continues to level two when more words were typed, passing its
            ' leaf flag. A node without children but with more words typed adds nothing.
            If dr("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                cmdindex(1) = dr("cmd_index")
                leaf_stmt = dr("leaf_stmt")
                check_help_commandinseclevel_withoutspace(leaf_stmt)
            ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) > 1 Then

            ElseIf UBound(cmd_typed_split) = 1 Then
                ' When the unique prefix is also the last word, that one command is listed with
                ' its description, subject to the same edit filter as the other listings.
                If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                    If dr("command") = "end_cmd" Then
                        cmd_help = cmd_help & vbNewLine & "carriage return"
                    Else
                        cmd_help = cmd_help & vbNewLine & dr("command")
                    End If
                    cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                End If

            End If
            dr.Close()
        End If
    End Sub

End Class
