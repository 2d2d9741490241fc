Option Strict Off
Option Explicit On

Imports System.Drawing.Color
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "Method Definitions"
    ''' <summary>
    ''' Checks word 9 against the placeholder children of the entry matched at word 8. It then
    ''' updates the configuration file and moves on to word 10 when the statement goes deeper.
    ''' </summary>
    Private Sub checkfor_anglebracfor_ninethlevel()

        Dim cmd_pattern_new As String 'checks for the pattern which starts with a "<%" in the children table
        cmd_pattern_new = "<%"
        Dim cmd_command_pattern10 As String

        Dim Dtstringcommand9 As String

        Dim command_fromdb, word_from_stmt As String

        Dim dbcomm10 As OleDb.OleDbCommand
        Dim Dtrhdb10 As OleDb.OleDbDataReader

        Dim routpath_string As String

        Dim leaf_stmt_ref As Boolean

        '****************************************************************************
        'Code to query the children table for the parent command at the nineth level in the hierarchy
        ' it will give all the chhild references for the parent with those references of the parent
        ' it will then check if the command is a pattern, then it will validate the identifier in the input command
        ' for syntax
        cmd_command_pattern10 = "SELECT * From commands9 WHERE commands9.command like '" & cmd_pattern_new & "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))) "
        ' The nested IN clauses walk from commands1 down to commands8 through cmdindex(1) to
        ' cmdindex(8). Only placeholders that are children of the exact path matched so far come
        ' back, and LIKE '<%' keeps rows whose command starts with "<".
        dbcomm10 = New OleDb.OleDbCommand(cmd_command_pattern10, con)
        Dtrhdb10 = dbcomm10.ExecuteReader
        '*****************************************************************************
        'If after each time a row is available, the loop is entered
        Do While Dtrhdb10.Read
            ' Every placeholder child is tried in turn. The branches below stop at the first one
            ' that accepts the word, except when more words follow; then the loop goes on after
            ' the deeper check returns.
            command_fromdb = Dtrhdb10("command")
            'gets the command identifier string for the corresponding index
            word_from_stmt = cmd_typed_split(9)
            'it will check if the identifier contains only the allowed characters, 
            'if yes then command is accepted
            If identfier_syntax_validate(command_fromdb, word_from_stmt) = True Then
                commands(8) = cmd_typed_split(9)
                ' gets the boolean yes or no type attribute whether the next command is in the same parent as the current command
                cmd_smae_hier(8) = Dtrhdb10("nextcmd_same_hierarchy")
                'gets the boolean yse or noe to check if this command is a leaf statement or not
                blnLeafStmt(8) = Dtrhdb10("leaf_stmt")
                ' gets the value for the array called routvbles(map_index) which are the routing variables
                'for current command identifier
                ChkForHieriarchy(cmd_smae_hier(8), blnLeafStmt(8), 8)
                ' routvbles is a field shared by every level, so it is blanked before each lookup.
                ' Otherwise a slot that find_rout_vbles leaves unset would carry the previous
                ' match into the file update.
                For map_index = 0 To UBound(routvbles)
                    'it clears the routvbles array for the next loop
                    routvbles(map_index) = ""
                Next
                'it gets the mapped name from the mapping table agianst the routing variables in the array
                find_rout_vbles(cmd_command_pattern10)
                'it constructs the routing path required to insert the command into the output text file and from where it can be read for the picture
                routpath_string = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5) + " " + cmd_typed_split(6) + " " + cmd_typed_split(7)

                ' Words 1 to 7 always form the path, and word 9 is passed separately as the value.
                ' Word 8 joins the path only when the word-7 entry keeps the next command in the
                ' same hierarchy or the word-8 entry is not a leaf. For "set a b c d e f g h v"
                ' the path is "a b c d e f g" or "a b c d e f g h", and "v" is the value.
                If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                    routpath_string = routpath_string + " " + cmd_typed_split(8)
                End If

                ' it will check if the command is of rename or annotate. since in case of rename the old path should not be mentioned which annotate requires, therefoe there needs to be
                'sparate functions which will modify the file
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    ' A rejected rename or annotate marks the statement path invalid and stops
                    ' checking at once, leaving cmd_status as it was.
                    If config_rename_check(routvbles, routpath_string, cmd_typed_split(9)) = False Then
                        statementpathcheck = False
                        Dtrhdb10.Close()
                        Exit Sub
                    End If
                Else
                    'it will call a function to modify the output file named configoutput.txt which basically will act like the configuration file of the device 
                    config_modify(routvbles, routpath_string, cmd_typed_split(9))
                End If

                ' Word 9 was already read above, so UBound is at least 9 here and "<= 9" means the
                ' statement stops at word 9. The four branches are: stops here but the entry has
                ' children (incomplete), no children but more words follow (leave, status
                ' unchanged), no children and stops here (accepted), children and more words
                ' follow (keep going).
                If Dtrhdb10.Item("nextlevel") = True And UBound(cmd_typed_split) <= 9 Then
                    'this block will come into existance when a leaf statement is complete but it can still move on to the next level of command
                    Dim int_leaf_cmdcheck As Boolean

                    cmd_status = "Incomplete Command"
                    'command index at the nineth level in command in the hierachy at the children table
                    'this index will be used in turn by the child statements at the tenth level in the hierarchy
                    'to do the query as done above for identifier_syntax_validation
                    cmdindex(9) = Dtrhdb10("cmd_index")
                    'checks if the command is a leaf statement or not
                    'leaf statement refers to the commands which have an open some character
                    ' in front of them like [ or {. these chracters are taken by the application as 
                    ' completing the command and thus the enter key is pushed and skipped for such commands.
                    ' this object is required for the next level to check for the last or end statement which is
                    'only written if the command is a leaf statement
                    int_leaf_cmdcheck = Dtrhdb10("leaf_stmt")
                    'checks if the next command nth  level is in the same hierarchy or not. If the next nth level 
                    'command is in the same hierarchy, it means that the current n-1th level command is  single line command
                    'and the next command is to be placed in a new line and not in single command with a semicolon (;)
                    Dim int_cmd_same_hier_1 As Boolean
                    int_cmd_same_hier_1 = Dtrhdb10("nextcmd_same_hierarchy")
                    checkfor_endcommandin_tenthlevel(int_leaf_cmdcheck, int_cmd_same_hier_1)
                    Exit Do
                ElseIf Dtrhdb10("nextlevel") = False And UBound(cmd_typed_split) >= 10 Then
                    'if after the nineth level command, there should not be any command which should be children of the parent command
                    'at the nineth level, if not then exit the loop as further queries are pointless
                    Exit Do
                ElseIf Dtrhdb10("nextlevel") = False And UBound(cmd_typed_split) = 9 Then
                    'if the statement typed in the command line prompt ends at nineth level of hierarchy, then 
                    'the command status is clesred and the loop is exited as no errors are present
                    cmd_status = ""
                    Exit Do
                ElseIf Dtrhdb10("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    'it means that the statement typed into the command line prompt is to be continued for the next level of hierarchy
                    cmd_status = ""
                End If
                'when the next level=true means the command in the nineth level is not a complete statetment and a new command needs to be 
                'specified in the statement being written in the command line.
                If Dtrhdb10.Item("nextlevel") = True Then
                    'it gives the command index which will be used at teh tenth level to make the query to validate the command identifier in the 
                    ' children table
                    cmdindex(9) = Dtrhdb10("cmd_index")
                    'it checks if the command is a leaf statement or not
                    Dim int_leaf_cmdcheck_1 As Boolean
                    int_leaf_cmdcheck_1 = Dtrhdb10("leaf_stmt")
                    check_commandintenthlevel(int_leaf_cmdcheck_1)
                End If
            End If
        Loop
        Dtrhdb10.Close()
    End Sub
    ''' <summary>
    ''' Checks word 10 against the children of the entry matched at word 9. leaf_stmt is that
    ''' entry's leaf flag. The body is skipped only when the verb is edit and that entry is a leaf
    ''' statement, since edit cannot move below a leaf.
    ''' </summary>
    Private Sub check_commandintenthlevel(ByVal leaf_stmt As Boolean)

        ' this sub checks for the correct command identifiers for the command at the nineth level in the text representation of the device command
        Dim cmd_command_tenth_pattern As String
        ' Quotes are doubled so a quote in the typed word stays inside the SQL literal. The
        ' trailing % makes this a prefix match, so an abbreviation finds the full keyword; for
        ' example "ge'x" becomes "ge''x%".
        cmd_command_tenth_pattern = Replace(cmd_typed_split(10), "'", "''") & "%"
        Dim word_from_stmt As String
        Dim command_fromdb As String
        cmd_status = "Command Not Found"
        Dim Dtstringcommand10, routpath_string As String
        Dim DtQueryResComm10 As OleDb.OleDbCommand
        Dim DtrComm10 As OleDb.OleDbDataReader
        Dim DtQueryResComm11 As OleDb.OleDbCommand
        Dim dbcomm10, dbcomm11 As OleDb.OleDbCommand
        Dim Dtstringcommand11 As String
        Dim Dtrhdb10, Dtrhdb11 As OleDb.OleDbDataReader
        Dim int_command_no_10 As Integer
        Dim int_leaf_cmdcheck, int_cmd_same_hier_1 As Boolean

        ' two checks are there in the if statement below foe a reason
        ' the first check in the if statement checks if the current command is a leaf statement
        'if yes then if it is an edit statement or not, if not then this chack is folse => true or false => false.
        'This means it checks for the nineth level commands to check if the parenting command of the command 
        'to be validated is valid or not.
        'It is used only in the case of edit commands, since "edit" when written, replaces the number of ".."=".."
        'in the hierarchy. Thus, for the comands which have a edit command just before it as a leaf statement ,there is a single check for the keyword "end_cmd"
        'which can terminate or come at level greater than the current hierarchical level in a text based command set (for example, ".. top hardware chassis", there are 
        ' three levels in the command and thus the end command can only come at the level==3 or less.

        If Not leaf_stmt = True Or Not cmd_typed_split(0) = "edit" Then

            Dim command_pattern_cmd_queryrandom As String

            command_pattern_cmd_queryrandom = "SELECT * From commands10 WHERE commands10.command like '" & cmd_command_tenth_pattern & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "

            Dim int_cmd_check_tenth As Integer

            DtQueryResComm10 = New OleDb.OleDbCommand(command_pattern_cmd_queryrandom, con)
            DtrComm10 = DtQueryResComm10.ExecuteReader

            'the below code is basically like the code executed before hand for the other controls like syntax checems and syntax space indentation check
            ' to check for the identifier syntax and the possibilities of the command to be either
            'the command not found or ambigious command or a complete command (which is when there is no identifer and no further commands, or the childressn statement is complete) 

            Do While DtrComm10.Read
                ' Only the number of matching keywords decides the outcome. None means the word
                ' may be an identifier, so the placeholder rows are tried; two or more means the
                ' prefix fits several keywords; exactly one is accepted.
                int_cmd_check_tenth = int_cmd_check_tenth + 1
            Loop
            DtrComm10.Close()

            If int_cmd_check_tenth = 0 Then
                ' Set before the placeholder check, which replaces it when a placeholder accepts
                ' the word; it stands when none does.
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_tenthlevel()
            ElseIf int_cmd_check_tenth >= 2 Then
                ' Nothing is written to the file for an ambiguous word.
                cmd_status = "Ambigiuos Command"
            ElseIf int_cmd_check_tenth = 1 Then
                cmd_status = ""
                ' The counting pass consumed and closed the reader, so the same query runs again
                ' to read the one matching row.
                DtQueryResComm10 = New OleDb.OleDbCommand(command_pattern_cmd_queryrandom, con)
                DtrComm10 = DtQueryResComm10.ExecuteReader
                DtrComm10.Read()
                ' A keyword match stores the full stored command, not the typed abbreviation; a
                ' placeholder match stores the typed word instead.
                commands(9) = DtrComm10("command")
                cmd_smae_hier(9) = DtrComm10("nextcmd_same_hierarchy")
                blnLeafStmt(9) = DtrComm10("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)
                For map_index = 0 To UBound(routvbles)
                    routvbles(map_index) = ""
                Next
                find_rout_vbles(command_pattern_cmd_queryrandom)
                routpath_string = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5) + " " + cmd_typed_split(6) + " " + cmd_typed_split(7) + " " + cmd_typed_split(8)

                If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                    routpath_string = routpath_string + " " + cmd_typed_split(9)
                End If
                ' it will check if the command is of rename or annotate. since in case of rename the old path should not be mentioned which annotate requires, therefoe there needs to be
                'sparate functions which will modify the file
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, routpath_string, cmd_typed_split(10)) = False Then
                        statementpathcheck = False
                        DtrComm10.Close()
                        Exit Sub
                    End If
                Else
                    'it will call a function to modify the output file named configoutput.txt which basically will act like the configuration file of the device 
                    config_modify(routvbles, routpath_string, cmd_typed_split(10))

                End If

                ' cmdindex(10) is set first because the eleventh-level query filters commands10 on
                ' it. leaf_stmt is ByVal, so reassigning it only changes the value handed to that
                ' check.
                If DtrComm10("nextlevel") = True And UBound(cmd_typed_split) > 10 Then
                    cmdindex(10) = DtrComm10("cmd_index")
                    'checks if the command is a leaf statement or not
                    'leaf statement refers to the commands which have an open some character
                    ' in front of them like [ or {. these chracters are taken by the application as 
                    ' completing the command and thus the enter key is pushed and skipped for such commands.
                    ' this object is required for the next level to check for the last or end statement which is
                    'only written if the command is a leaf statement
                    leaf_stmt = DtrComm10("leaf_stmt")
                    check_commandineleventhlevel(leaf_stmt)
                ElseIf DtrComm10("nextlevel") = False And UBound(cmd_typed_split) >= 11 Then
                    cmd_status = "Command Not Found"
                ElseIf DtrComm10("nextlevel") = False And UBound(cmd_typed_split) = 10 Then
                    If cmd_typed_split(0) = "edit" And DtrComm10.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                        ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)
                        For map_index = 0 To UBound(routvbles)
                            routvbles(map_index) = ""
                        Next
                        find_rout_vbles(command_pattern_cmd_queryrandom)
                        routpath_string = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5) + " " + cmd_typed_split(6) + " " + cmd_typed_split(7) + " " + cmd_typed_split(8)

                        If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                            routpath_string = routpath_string + " " + cmd_typed_split(9)
                        End If
                        If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                            If config_rename_check(routvbles, routpath_string, cmd_typed_split(10)) = False Then
                                statementpathcheck = False
                            Else


                            End If
                        Else
                            config_modify(routvbles, routpath_string, cmd_typed_split(10))
                        End If
                    End If
                ElseIf DtrComm10("nextlevel") = True And UBound(cmd_typed_split) = 10 Then
                    ' when the command ends at the nineth level but is not a complete command, since
                    'it needs to be setup further in the hierrarchy
                    cmd_status = "Incomplete Command"
                    cmdindex(10) = DtrComm10("cmd_index")
                    leaf_stmt = DtrComm10("leaf_stmt")
                    checkfor_endcommandin_eleventhlevel(leaf_stmt, DtrComm10("nextcmd_same_hierarchy"))
                End If
                DtrComm10.Close()
            End If
        Else
            ' Reached only when the verb is edit and the word-9 entry is a leaf statement.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If
    End Sub
    ''' <summary>
    ''' Checks word 11 against the children of the entry matched at word 10, which cmdindex(10) must
    ''' already hold. This is the deepest keyword check: nextlevel is not read here, so words after
    ''' word 11 are not examined.
    ''' </summary>
    Private Sub check_commandineleventhlevel(ByVal leaf_stmt As Boolean)

        ' this sub checks for the correct command identifiers for the command at the tenth level in the text representation of the device command
        Dim commandineleven As String
        Dim cmd_command_eleventh_pattern As String
        ' Same quote doubling and prefix match as the tenth level, applied to word 11.
        cmd_command_eleventh_pattern = Replace(cmd_typed_split(11), "'", "''") & "%"
        Dim command_fromdb As String
        Dim word_from_stmt As String
        Dim cmd_command_pattern_new As String
        Dim dbcomm10, dbcomm11 As OleDb.OleDbCommand
        Dim Dtstringcommand10, Dtstringcommand11, routpath_string As String
        Dim DtQueryResComm10 As OleDb.OleDbCommand
        Dim DtrComm10 As OleDb.OleDbDataReader
        Dim DtQueryResComm11 As OleDb.OleDbCommand
        Dim DtrComm11 As OleDb.OleDbDataReader
        cmd_status = "Command Not Found"
        Dim int_command_no_10 As Integer
        Dim int_leaf_cmdcheck, int_cmd_same_hier_1 As Boolean


        ' two checks are there in the if statement below foe a reason
        ' the first check in the if statement checks if the current command is a leaf statement
        'if yes then if it is an edit statement or not, if not then this chack is folse => true or false => false.
        'This means it checks for the nineth level commands to check if the parenting command of the command 
        'to be validated is valid or not.
        'It is used only in the case of edit commands, since "edit" when written, replaces the number of ".."=".."
        'in the hierarchy. Thus, for the comands which have a edit command just before it as a leaf statement ,there is a single check for the keyword "end_cmd"
        'which can terminate or come at level greater than the current hierarchical level in a text based command set (for example, ".. top hardware chassis", there are 
        ' three levels in the command and thus the end command can only come at the level==3 or less.


        If Not leaf_stmt = True Or Not cmd_typed_split(0) = "edit" Then
            Dim commandin11 As String
            commandin11 = "SELECT * From commands11 WHERE commands11.command like '" & cmd_command_eleventh_pattern & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) "
            Dim int_cmd_check_eleventh As Integer

            DtQueryResComm11 = New OleDb.OleDbCommand(commandin11, con)
            DtrComm11 = DtQueryResComm11.ExecuteReader

            'the below code is basically like the code executed before hand for the other controls like syntax checems and syntax space indentation check
            ' to check for the identifier syntax and the possibilities of the command to be either
            'the command not found or ambigious command or a complete command (which is when there is no identifer and no further commands, or the childressn statement is complete) 

            Do While DtrComm11.Read
                int_cmd_check_eleventh = int_cmd_check_eleventh + 1
            Loop
            DtrComm11.Close()
            ' Same rule as the tenth level: no keyword match falls back to placeholders, several
            ' matches are ambiguous, and exactly one is accepted.
            If int_cmd_check_eleventh = 0 Then
                cmd_status = "syntax error, expecting <identifier>."
                checkfor_anglebracfor_eleventhlevel()
            ElseIf int_cmd_check_eleventh >= 2 Then
                cmd_status = "Ambigiuos Command"
            ElseIf int_cmd_check_eleventh = 1 Then
                cmd_status = ""
                ' The counting loop closed the reader, so the query runs again to read the single
                ' row.
                DtQueryResComm11 = New OleDb.OleDbCommand(commandin11, con)
                DtrComm11 = DtQueryResComm11.ExecuteReader
                DtrComm11.Read()
                commands(10) = DtrComm11("command")
                cmd_smae_hier(10) = DtrComm11("nextcmd_same_hierarchy")
                blnLeafStmt(10) = DtrComm11("leaf_stmt")
                DtrComm11.Close()
                ChkForHieriarchy(cmd_smae_hier(10), blnLeafStmt(10), 10)
                For map_index = 0 To UBound(routvbles)
                    routvbles(map_index) = ""
                Next
                find_rout_vbles(commandin11)
                routpath_string = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5) + " " + cmd_typed_split(6) + " " + cmd_typed_split(7) + " " + cmd_typed_split(8) + " " + cmd_typed_split(9)

                If cmd_smae_hier(8) = True Or blnLeafStmt(9) = False Then
                    routpath_string = routpath_string + " " + cmd_typed_split(10)
                End If
                ' it will check if the command is of rename or annotate. since in case of rename the old path should not be mentioned which annotate requires, therefoe there needs to be
                'sparate functions which will modify the file
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, routpath_string, cmd_typed_split(11)) = False Then
                        statementpathcheck = False
                    Else

                    End If
                Else
                    'it will call a function to modify the output file named configoutput.txt which basically will act like the configuration file of the device 
                    config_modify(routvbles, routpath_string, cmd_typed_split(11))

                End If

            End If

        Else
            ' Reached only when the verb is edit and the word-10 entry is a leaf statement.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        End If


    End Sub

    ' this sub checks for command at the eleventh level in the device text command based command set
    ' to check if the command at the eleventh level is not a leaf statement and has a command complete at the
    'eleventh level in the command set
    Private Sub checkfor_endcommandin_eleventhlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim end_command_pattern As String
        Dim command_check_end As String
        Dim cmd_typed_compare As String
        Dim command_fromdb As String
        Dim word_from_stmt As String
        Dim cmd_command_pattern_new As String
        Dim DtQueryResComm11 As OleDb.OleDbCommand
        Dim DtrComm11 As OleDb.OleDbDataReader
        Dim dbcomm11 As OleDb.OleDbCommand
        Dim Dtstringcommand11 As String
        Dim Dtrhdb11 As OleDb.OleDbDataReader
        Dim routpath_string As String
        ' The pattern has no wildcard, so only a child whose command is exactly end_cmd counts as
        ' closing the statement.
        end_command_pattern = "end_cmd"
        Dim commandineleven As String
        '*******************************************************************************
        commandineleven = "SELECT * From commands11 WHERE commands11.command like '" & end_command_pattern & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) "
        DtQueryResComm11 = New OleDb.OleDbCommand(commandineleven, con)
        DtrComm11 = DtQueryResComm11.ExecuteReader
        ' Only whether such a row exists matters; the row itself is not read. When it exists the
        ' statement is complete and the file is updated with no value word.
        If DtrComm11.HasRows Then
            cmd_status = ""
            For map_index = 0 To UBound(routvbles)
                routvbles(map_index) = ""
            Next
            find_rout_vbles(commandineleven)
            routpath_string = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5) + " " + cmd_typed_split(6) + " " + cmd_typed_split(7) + " " + cmd_typed_split(8)

            If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                routpath_string = routpath_string + " " + cmd_typed_split(9)
            End If
            ' it will check if the command is of rename or annotate. since in case of rename the old path should not be mentioned which annotate requires, therefoe there needs to be
            'sparate functions which will modify the file
            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If config_rename_check(routvbles, routpath_string, "") = False Then
                    statementpathcheck = False
                Else

                End If
            Else
                'it will call a function to modify the output file named configoutput.txt which basically will act like the configuration file of the device 
                config_modify(routvbles, routpath_string, "")

            End If
        ElseIf (cmd_typed_split(0) = "edit" And leaf_stmt = True) Then
            ' With no end_cmd child, edit on a leaf entry is rejected.
            cmd_status = "Synatx error,cannot move to that hiererchy"
        ElseIf (nxtcmdher = False And Not cmd_typed_split(0) = "set") Then
            ' Without an end_cmd child, the statement is accepted only when the next command
            ' leaves the hierarchy and the verb is not set. In every other case the caller's
            ' "Incomplete Command" stays.
            cmd_status = ""
        End If
        DtrComm11.Close()
        '*******************************************************************************
    End Sub
    ''' <summary>
    ''' Runs when word 10 matched no keyword. It checks the word against the placeholder children of
    ''' the entry matched at word 9, under the same path filter as the keyword query.
    ''' </summary>
    Private Sub checkfor_anglebracfor_tenthlevel()
        Dim cmd_pattern_new As String
        cmd_pattern_new = "<%"
        Dim cmd_command_pattern_new As String
        Dim dbcomm As OleDb.OleDbCommand
        Dim cmd_command_pattern10 As String
        Dim Dtstringcommand9 As String
        Dim routpath_string As String
        Dim command_fromdb, word_from_stmt As String
        Dim dbcomm10 As OleDb.OleDbCommand
        Dim Dtstringcommand10 As String
        Dim leaf_stmt_ref As Boolean
        Dim Dtrhdb10 As OleDb.OleDbDataReader

        '****************************************************************************
        'Code to query the children table for the parent command at the nineth level in the hierarchy
        ' it will give all the chhild references for the parent with those references of the parent
        ' it will then check if the command is a pattern, then it will validate the identifier in the input command
        ' for syntax
        cmd_command_pattern10 = "SELECT * From commands10 WHERE commands10.command like '" & cmd_pattern_new & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) "
        dbcomm10 = New OleDb.OleDbCommand(cmd_command_pattern10, con)
        Dtrhdb10 = dbcomm10.ExecuteReader
        '*****************************************************************************

        Do While Dtrhdb10.Read
            ' loop entered for each occurence of a record against the conditions pf the query written above
            command_fromdb = Dtrhdb10("command")

            word_from_stmt = cmd_typed_split(10)
            If identfier_syntax_validate(command_fromdb, word_from_stmt) = True Then
                ' The typed word is stored rather than the placeholder text, because the word
                ' itself is the value.
                commands(9) = cmd_typed_split(10)
                cmd_smae_hier(9) = Dtrhdb10("nextcmd_same_hierarchy")
                blnLeafStmt(9) = Dtrhdb10("leaf_stmt")
                ChkForHieriarchy(cmd_smae_hier(9), blnLeafStmt(9), 9)
                For map_index = 0 To UBound(routvbles)
                    routvbles(map_index) = ""
                Next
                find_rout_vbles(cmd_command_pattern10)
                routpath_string = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5) + " " + cmd_typed_split(6) + " " + cmd_typed_split(7) + " " + cmd_typed_split(8)

                If cmd_smae_hier(7) = True Or blnLeafStmt(8) = False Then
                    routpath_string = routpath_string + " " + cmd_typed_split(9)
                End If
                ' it will check if the command is of rename or annotate. since in case of rename the old path should not be mentioned which annotate requires, therefoe there needs to be
                'sparate functions which will modify the file
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If config_rename_check(routvbles, routpath_string, cmd_typed_split(10)) = False Then
                        statementpathcheck = False
                        Dtrhdb10.Close()
                        Exit Sub
                    End If
                Else
                    'it will call a function to modify the output file named configoutput.txt which basically will act like the configuration file of the device 
                    config_modify(routvbles, routpath_string, cmd_typed_split(10))
                End If

                ' Word 10 was already read, so this means the statement stops at word 10. An entry
                ' with children is incomplete, except that edit on a leaf is rejected, and a next
                ' command outside the hierarchy with a verb other than set is accepted at once.
                If Dtrhdb10.Item("nextlevel") = True And UBound(cmd_typed_split) <= 10 Then
                    cmd_status = "Incomplete Command"
                    If cmd_typed_split(0) = "edit" And Dtrhdb10.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        If Dtrhdb10.Item("nextcmd_same_hierarchy") = False And Not cmd_typed_split(0) = "set" Then
                            cmd_status = ""
                            Exit Do
                        End If
                    End If
                    Exit Do

                ElseIf Dtrhdb10.Item("nextlevel") = False And UBound(cmd_typed_split) >= 11 Then
                    cmd_status = "Command Not Found"
                    Exit Do
                ElseIf Dtrhdb10.Item("nextlevel") = False And UBound(cmd_typed_split) = 10 Then
                    If cmd_typed_split(0) = "edit" And Dtrhdb10.Item("leaf_stmt") = True Then
                        cmd_status = "Synatx error,cannot move to that hiererchy"
                    Else
                        cmd_status = ""
                    End If
                    Exit Do
                ElseIf Dtrhdb10.Item("nextlevel") = True And UBound(cmd_typed_split) > 10 Then
                    cmd_status = ""
                End If
                If Dtrhdb10.Item("nextlevel") = True Then
                    ' cmdindex(10) must be set before descending, since the eleventh-level query
                    ' filters commands10 on it.
                    cmdindex(10) = Dtrhdb10("cmd_index")
                    'stores the leaf statment value in the corresponding index array which checks if the command is a leaf statement or not
                    Dim int_leaf_cmdcheck As Boolean
                    int_leaf_cmdcheck = Dtrhdb10("leaf_stmt")
                    check_commandineleventhlevel(int_leaf_cmdcheck)
                End If
            End If
        Loop
        Dtrhdb10.Close()

    End Sub
#End Region
End Class
