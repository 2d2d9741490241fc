' Checks the deeper words of a typed router command against the command tables commands1 to
' commands11. When a level matches, it applies or verifies the router variables tied to that
' level. Each check builds one nested SQL query that walks the chosen cmd_index of every earlier
' level through the ref columns, so only rows under the path already held in cmdindex come back. A
' matching row's routvar1 to routvar4 columns fill the shared routvbles array, and words from
' cmd_typed_split are joined into a path string. For rename and annotate, config_rename_check
' looks that path and variable up in the saved configuration file; other verbs hand them to
' config_modify, and results are reported through cmd_status and statementpathcheck.
Imports System.Data.OleDb

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the eleventh typed word when the level-eleven entry is a placeholder pattern;
    ''' cmdindex(1) to cmdindex(10) must already hold the indices chosen for earlier levels. If no
    ''' row validates against the typed word, cmd_status keeps whatever value it had.
    ''' </summary>
    Private Sub checkfor_anglebracfor_eleventhlevel()

        Dim rule_command As String
        Dim checkforcommand As String
        Dim config_command As String
        Dim strsql1 As String
        Dim cmd1 As OleDbCommand
        Dim router_command_read1 As OleDbDataReader

        ' Used with LIKE, so it selects every level-eleven command beginning with '<' rather than
        ' one exact word.
        rule_command = "<%"
        ' Each subquery keeps only the row of one earlier level whose cmd_index matches
        ' cmdindex(n) and whose ref lies in the level above, so rows come only from the exact path
        ' typed so far.
        strsql1 = "SELECT * From commands11 WHERE commands11.command like '" & rule_command & "' and ref in" & "(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in" & "(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in" & "(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in" & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in" & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in" & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & " and ref in" & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) "
        cmd1 = New OleDbCommand(strsql1, con)

        router_command_read1 = cmd1.ExecuteReader

        While router_command_read1.Read

            checkforcommand = router_command_read1.Item("command")
            config_command = cmd_typed_split(11)

            ' Several placeholder rows can come back; the loop keeps reading until one accepts the
            ' typed word or the status logic below stops it.
            If identfier_syntax_validate(checkforcommand, config_command) = True Then
                commands(10) = cmd_typed_split(11)
                cmd_smae_hier(10) = router_command_read1.Item("nextcmd_same_hierarchy")
                blnLeafStmt(10) = router_command_read1.Item("leaf_stmt")
                ' This level's hierarchy flags are stored at index 10 before the variables are
                ' applied.
                ChkForHieriarchy(cmd_smae_hier(10), blnLeafStmt(10), 10)
                ' Cleared first so no variable from an earlier level survives, since
                ' only indices 0 to 3 are filled.
                Dim intman As Integer = UBound(routvbles)
                Dim intcn As Integer

                For intcn = 0 To intman
                    routvbles(intcn) = ""
                Next

                ' The variables come from the row that matched above.
                Call read_rout_vbles(router_command_read1)

                Dim command As String

                ' Word 0 is the verb and word 11 the value, so only words 1 to 9 form the base of
                ' the path that is looked up or modified.
                command = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7) & " " & cmd_typed_split(8) & " " & cmd_typed_split(9)

                ' Word 10 joins the path when level nine chains to a same-hierarchy command or
                ' level ten is not a leaf; otherwise the path stops at word 9.
                If cmd_smae_hier(9) = True Or blnLeafStmt(10) = False Then
                    command = command & " " & cmd_typed_split(10)
                End If


                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    ' The typed value in word 10 is compared with what the configuration file
                    ' holds; a mismatch ends the whole check with statementpathcheck set to False.
                    If config_rename_check(routvbles, command, cmd_typed_split(10)) = False Then
                        statementpathcheck = False
                        router_command_read1.Close()
                        Exit Sub
                    End If
                Else
                    config_modify(routvbles, command, cmd_typed_split(10))
                End If


                ' UBound counts from zero, so 11 means the input ended exactly at this level and
                ' more than 11 means further words follow it.
                If (router_command_read1.Item("nextlevel") = True And UBound(cmd_typed_split) <= 11) Then
                    cmd_status = "Incomplete Command"
                    ' Edit on a leaf statement is refused because there is no hierarchy below it
                    ' to move into.
                    If cmd_typed_split(0) = "edit" And router_command_read1.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"

                    ElseIf router_command_read1.Item("nextcmd_same_hierarchy") = False And cmd_typed_split(0) <> "set" Then
                        cmd_status = ""
                        Exit While
                    End If
                ElseIf (router_command_read1.Item("nextlevel") = False) And UBound(cmd_typed_split) >= 12 Then
                    cmd_status = "Command Not Found"
                    Exit While
                ElseIf router_command_read1.Item("nextlevel") = False And UBound(cmd_typed_split) = 11 Then
                    If cmd_typed_split(0) = "edit" And router_command_read1.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""

                    End If
                    Exit While
                ElseIf router_command_read1.Item("nextlevel") = True And UBound(cmd_typed_split) > 10 Then
                    cmd_status = ""

                End If


            End If
        End While

        ' Covers the normal exit; the early rename exit closes the reader itself.
        router_command_read1.Close()
    End Sub

    ''' <summary>
    ''' Looks for an end_cmd marker row directly under the nine-level path in cmdindex, meaning a
    ''' command may end at level ten. leaf_stmt and nxtcmdher describe the previous level and decide
    ''' the status when no marker exists.
    ''' </summary>
    Private Sub checkfor_endcommandin_tenthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)

        Dim str4 As String
        Dim command As String
        Dim strsql5 As String
        Dim cmd5 As OleDbCommand
        Dim router_command_read5 As OleDbDataReader

        str4 = "end_cmd"
        ' Same nested path filter as the level-eleven query, one level shorter, selecting the
        ' end_cmd row in commands10.
        strsql5 = "SELECT * From commands10 WHERE commands10.command like '" & str4 & "' and ref in" & "(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in" & "(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in" & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in" & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in" & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & " and ref in" & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "
        cmd5 = New OleDbCommand(strsql5, con)

        router_command_read5 = cmd5.ExecuteReader


        ' When no marker exists, only the two branches below change cmd_status; otherwise it keeps
        ' its earlier value.
        If router_command_read5.HasRows Then
            cmd_status = ""

            Dim intman As Integer = UBound(routvbles)
            Dim intcn As Integer

            For intcn = 0 To intman
                routvbles(intcn) = ""
            Next

            ' Runs the same query again on a second reader to read the marker row's variable
            ' columns.
            Call find_rout_vbles(strsql5)
            ' The path here takes words 1 to 7, plus word 8 under the flags at indices 6 and 7,
            ' which are the indices this method reads.
            command = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6) & " " & cmd_typed_split(7)

            If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                command = command & " " & cmd_typed_split(8)
            End If


            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                ' No value is passed, so the stored value is compared against an empty string.
                If config_rename_check(routvbles, command) = False Then
                    statementpathcheck = False
                    router_command_read5.Close()
                    Exit Sub
                Else

                End If
            Else

                config_modify(routvbles, command)

            End If


        ElseIf cmd_typed_split(0) = "edit" And leaf_stmt = True Then

            cmd_status = "Synatx error,cannot move to that hiererchy"

        ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
            cmd_status = ""
        End If

        router_command_read5.Close()
    End Sub
    ''' <summary>
    ''' Same steps as the level-ten check one level up: the end_cmd row is sought in commands9 under
    ''' cmdindex(1) to cmdindex(8).
    ''' </summary>
    Private Sub checkfor_endcommandin_ninethlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)

        Dim str4 As String
        Dim command As String
        Dim strsql5 As String
        Dim cmd5 As OleDbCommand
        Dim router_command_read5 As OleDbDataReader


        str4 = "end_cmd"
        strsql5 = "SELECT * From commands9 WHERE commands9.command like '" & str4 & "' and ref in " & "(SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in " & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in" & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in" & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "' " & " and ref in" & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in" & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in" & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in" & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "' ))))))))"

        cmd5 = New OleDbCommand(strsql5, con)

        router_command_read5 = cmd5.ExecuteReader

        If router_command_read5.HasRows Then
            cmd_status = ""

            Dim intman As Integer = UBound(routvbles)
            Dim intcn As Integer

            For intcn = 0 To intman
                routvbles(intcn) = ""
            Next

            Call find_rout_vbles(strsql5)
            ' Words 1 to 6 form the path, with word 7 added under the flags at indices 5 and 6.
            command = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)

            If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                command = command & " " & cmd_typed_split(7)
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, command) = False Then
                    statementpathcheck = False
                    router_command_read5.Close()
                    Exit Sub
                Else

                End If
            Else

                config_modify(routvbles, command)

            End If


        ElseIf cmd_typed_split(0) = "edit" And leaf_stmt = True Then
            cmd_status = "Synatx error,cannot move to that hiererchy"
        ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
            cmd_status = ""
        End If

        router_command_read5.Close()
    End Sub

    ''' <summary>
    ''' Opens a new reader for the given query and loads the first row's router variables. Both
    ''' callers run it only after HasRows confirmed a row, so the single Read finds one.
    ''' </summary>
    Sub find_rout_vbles(ByVal strsql As String)
        Dim cmd7 As OleDbCommand
        Dim router_command_read7 As OleDbDataReader

        cmd7 = New OleDbCommand(strsql, con)
        router_command_read7 = cmd7.ExecuteReader
        router_command_read7.Read()
        read_rout_vbles(router_command_read7)

        router_command_read7.Close()
    End Sub

    ''' <summary>
    ''' Copies columns routvar1 to routvar4 into routvbles(0) to routvbles(3), turning database
    ''' nulls into empty strings; for example, i = 0 reads routvar1.
    ''' </summary>
    Private Sub read_rout_vbles(ByVal rdr As OleDbDataReader)
        Dim i As Integer

        For i = 0 To 3
            If IsDBNull(rdr.Item("routvar" & (i + 1))) Then
                routvbles(i) = ""
            Else
                routvbles(i) = rdr.Item("routvar" & (i + 1))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reports whether jconfig_tmp.jcf holds, in the block named by search_string, a router
    ''' variable with the value router_vble_value. Returns True when every name in router_vbles is
    ''' empty, since nothing is checked. Otherwise the first name whose block is found decides the
    ''' result, and it is False if no block is found.
    ''' </summary>
    Public Function config_rename_check(ByVal router_vbles() As String, ByVal search_string As String, Optional ByVal router_vble_value As String = "") As Boolean

        Dim j, cnt As Integer
        Dim RecLine, sdv As String
        Dim str_split() As String
        Dim intFileIO, arg As Integer
        Dim chk_line, str1 As String
        Dim checkx As Boolean
        Dim str_split1() As String
        Dim splitcount As Integer


        chk_line = ""
        intFileIO = FreeFile()

        checkx = True
        str_split = Split(search_string, " ")

        sdv = system_device

        ' The device section starts with a line reading "Begin " followed by system_device, and
        ' every line before it is skipped.
        sdv = "Begin " & sdv


        For arg = 0 To UBound(router_vbles)

            ' Each non-empty name reopens the file and starts at False, so a name whose block is
            ' never reached leaves the result False.
            If router_vbles(arg) <> "" Then
                checkx = False
                FileOpen(intFileIO, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)

                Do Until EOF(intFileIO) = True

                    RecLine = LineInput(intFileIO)

                    If RecLine = sdv Then

                        Do Until EOF(intFileIO) = True


                            RecLine = LineInput(intFileIO)

                            If InStr(RecLine, "Begin") <> 0 Then

                                ' Nested block names are built up word by word: with search_string
                                ' "a b c", the lines "Begin a", "Begin b" and "Begin c" give "a",
                                ' then "a b", then "a b c", which equals it.
                                str_split1 = Split(Trim(RecLine), " ")

                                If chk_line = "" Then
                                    str1 = str_split1(1)


                                    For splitcount = 2 To UBound(str_split1)

                                        str1 = str1 & " " & str_split1(splitcount)
                                    Next

                                Else

                                    str1 = chk_line

                                    For splitcount = 1 To UBound(str_split1)

                                        str1 = str1 & " " & str_split1(splitcount)
                                    Next


                                End If

                                ' j counts how deep the reader is inside blocks that are off the
                                ' searched path; a block extends the path only while j is zero.
                                If InStr(search_string, str1) <> 0 And j = 0 Then

                                    chk_line = str1


                                    ' The comparison ignores case, so the block name may differ in
                                    ' letter case from the typed path.
                                    If StrComp(search_string, str1, CompareMethod.Text) = 0 Then

                                        Do
                                            RecLine = LineInput(intFileIO)

                                            ' Inside the matched block only name = value lines are
                                            ' read; reaching a nested Begin or an End first means
                                            ' the variable is absent, and the result is False.
                                            If InStr(RecLine, "Begin") = 0 And InStr(RecLine, "End") = 0 Then

                                                str_split = Split(RecLine, "=")
                                                str_split(0) = Trim(str_split(0))

                                                cnt = InStr(RecLine, str_split(0))


                                                ' Both sides of the "=" are trimmed, so a line such
                                                ' as "name = x" yields the name "name" and the value
                                                ' "x".
                                                If (str_split(0) = router_vbles(arg)) Then
                                                    str_split(1) = Trim(str_split(1))

                                                    If (str_split(1) = router_vble_value) Then
                                                        checkx = True
                                                    End If

                                                    FileClose(intFileIO)
                                                    ' Leaves both loops at once, so later names in
                                                    ' router_vbles are never checked.
                                                    GoTo line1
                                                End If


                                            Else
                                                checkx = False
                                                FileClose(intFileIO)

                                                GoTo line1


                                            End If
                                        Loop
                                    End If
                                Else
                                    ' A block off the searched path raises the depth, so its
                                    ' nested Begin lines are ignored until End lines lower it
                                    ' again.
                                    j = j + 1
                                End If
                            ElseIf InStr(RecLine, "End") <> 0 Then
                                j = j - 1
                            End If

                        Loop
                    End If
                Loop

                ' Reached when the file ends without the block being found; checkx stays False and
                ' the next name is tried.
                FileClose(intFileIO)

            End If
        Next
line1:

        Return checkx

    End Function
End Class
