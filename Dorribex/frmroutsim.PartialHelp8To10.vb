Imports System
Imports System.Data.OleDb
Imports VelvizaGNCDemo
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "variables"

    'The commands() array holds all the commands of each level typed by the user
    'The cmd_index() array holds the PK of each command of each level
    'The cmd_typed_split() array splits the command typed by the user
    'Holds the help information

#End Region

#Region "Help command without space belog"

    ''' <summary>
    ''' Matches the ninth word (index 8) as a prefix among commands8 rows. A row counts only if its
    ''' ref chain leads back through cmdindex(7) down to cmdindex(1), so those must already be set.
    ''' Results are appended to cmd_help, which is never cleared here. If leaf_stmt is True and the
    ''' first word is "edit", nothing is done at all.
    ''' </summary>
    Private Sub check_help_commandineighthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim n As Integer
        ' The trailing % makes this a prefix search. For example, "ro" matches both "route" and
        ' "router". Any % or _ the user types also acts as a LIKE wildcard. Fewer than nine typed
        ' words makes index 8 out of range.
        Dim s As String = cmd_typed_split(8) & "%"
        'Initializes the variable that will get the increment count of search result
        'condition will check whether the first word before the command is typed is edit or not
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            'Query to check whether the cmd_typed_split matches the sub matches of the commands table or not
            Dim cmd As String = "SELECT * From commands8 WHERE commands8.command like ?" & " and ref in(SELECT commands7.cmd_index" & " From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "'" & " and ref in(SELECT commands6.cmd_index" & " From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index" & " From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'" & " and ref in(SELECT commands4.cmd_index" & " From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index" & " From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'" & "))))))) "

            ' OleDb binds parameters by position, so the name "@command" is ignored and the value
            ' fills the single "?". Only the typed word is bound. The cmdindex keys are pasted
            ' into the text and have no wildcard, so each LIKE behaves as an exact match.
            Dim cmd1 As OleDbCommand = New OleDbCommand(cmd, con)
            cmd1.Parameters.AddWithValue("@command", s)
            'Executes the above query
            Dim dr As OleDbDataReader = cmd1.ExecuteReader()

            ' The reader only moves forward, so counting the matches uses it up. Every branch
            ' below that needs the rows has to run the query again.
            While dr.Read              'Loops while the search returns matched result
                n = n + 1              'Increments the count
            End While
            dr.Close()                 'Closes the datareader

            ' No prefix match means the word may be a value such as an address. Such values are
            ' checked against the <...> placeholder rows instead.
            If n = 0 Then
                'if the count is zero, the command didn't match. So it goes to the anglebrac... function
                Call anglebrac_checkfor_helpcmdineigthlevel_withoutspace()
            Else
                ' Two or more matches means the prefix is ambiguous. They are listed only when
                ' this word is the last one typed, and with further words nothing is added.
                If n >= 2 Then
                    'if the count is greater than one, it means that the command partly matched the commands and it needs parameters to complete the command
                    'Condition checks the upperbound of the cmd_typed_split() array to check if the help command is in the 9th word position
                    If UBound(cmd_typed_split) = 8 Then
                        'Runs only when the help command is in the 9th position
                        cmd1 = New OleDbCommand(cmd, con)
                        cmd1.Parameters.AddWithValue("@command", s)
                        dr = cmd1.ExecuteReader()

                        While dr.Read
                            'Condition compares if the leaf_stmt column of the commands table is false or not.
                            'If it is  false, the leaf statement exists under the matched command and hence it ll not accept executable commands
                            'Thats why this condition is written. 2nd Condtion checks if the user has typed edit before the command or not.
                            'If yes, this condition is ignored
                            If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                                If dr("command") = "end_cmd" Then
                                    cmd_help = cmd_help & vbNewLine & "carriage return"
                                Else
                                    cmd_help = cmd_help & vbNewLine & dr("command")
                                End If
                                ' This pads each name to 40 characters so descriptions line up.
                                ' For example, "route" (5 characters) gets 35 spaces. The pad is
                                ' worked out from the text actually printed, so "carriage return"
                                ' is measured in place of the stored name. A stored command longer
                                ' than 40 characters gives Space a negative count, which raises
                                ' ArgumentException.
                                cmd_help = cmd_help & Space(40 - Len(If(dr("command") = "end_cmd", "carriage return", CStr(dr("command"))))) & dr("command_desc")
                            End If
                        End While
                        dr.Close()

                    ElseIf UBound(cmd_typed_split) > 8 Then
                        'This condition executes when the user is in the matched leaf
                        'and he is trying to get help from the leaf matched level
                    End If
                ElseIf n = 1 Then
                    cmd1 = New OleDbCommand(cmd, con)
                    cmd1.Parameters.AddWithValue("@command", s)
                    dr = cmd1.ExecuteReader()
                    ' The count was exactly one, so this single Read lands on the only row of the
                    ' re-run query.
                    dr.Read()
                    'Transfers the command to the commands() array
                    commands(7) = dr("command")
                    'Transfers the PK to the cmdindex() array
                    cmdindex(8) = dr("cmd_index")
                    'Condition checks if the nextlevel column is true or not. If true the associate command is the sub match of the help command
                    'Hence it enters the next level
                    If dr("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                        cmdindex(8) = dr("cmd_index")
                        leaf_stmt = dr("leaf_stmt")
                        ' The next level runs while dr is still open. It is closed only after this
                        ' call returns, at the label below.
                        Call check_help_commandinninethlevel_withoutspace(leaf_stmt)
                    ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) > 8 Then
                        ' More words were typed but this command has no deeper level, so nothing
                        ' is added to the help. The jump only skips to closing the reader.
                        GoTo line
                    ElseIf UBound(cmd_typed_split) = 8 Then
                        'If the above condition fails, code comes to this place when the help keywords is on the 9th word
                        If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If dr("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & dr("command")
                            End If
                            cmd_help = cmd_help & Space(40 - Len(If(dr("command") = "end_cmd", "carriage return", CStr(dr("command"))))) & dr("command_desc")
                        End If
                    End If
line:
                    dr.Close()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks for commands8 rows whose text starts with "&lt;" under the same parent chain. Each one
    ''' is tested against the ninth word with identfier_syntax_validate. There is no Exit While
    ''' here, so every placeholder the word satisfies is processed, and each one overwrites
    ''' commands(7).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineigthlevel_withoutspace()
        'This function checks if some commands in the lower level has <a.b.c.d> kind commands
        Dim s As String = "<%"
        ' The pattern is the fixed text "<%", so it is pasted in rather than bound.
        Dim cmd1 As New OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & s & "'" & " and ref in(SELECT commands7.cmd_index" & " From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "'" & " and ref in(SELECT commands6.cmd_index" & " From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index" & " From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index" & " From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index" & " From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'" & "))))))) ", con)
        Dim dr As OleDbDataReader = cmd1.ExecuteReader()
        'Executes the above query, if this fond any query where the <> commands are there

        While dr.Read
            ' The value from the database becomes the template for the validator, and the typed
            ' word is checked against it.
            Dim i1 As String = dr("command")
            'Gets the sub match command of <> kind of command
            Dim i2 As String = cmd_typed_split(8)
            'Gets the cmd_typed_split(8) data
            Dim asb As Boolean = identfier_syntax_validate(i1, i2)
            'Passes the i1 and i2 data to the identfier_syntax_validate function
            If asb = True Then
                'if return value is true this is ok
                commands(7) = cmd_typed_split(8)
                'Command :  So pushes in the commands() array at 8th postion
                If dr("nextlevel") = True And UBound(cmd_typed_split) > 8 Then
                    'If this condition is true, the sub command command cmd_typed_split(8) has the next level
                    cmdindex(8) = dr("cmd_index")
                    ' The database value is converted to Boolean on the way in, so a null
                    ' leaf_stmt would raise InvalidCastException. Note that cmdindex(8) is set
                    ' only on this path.
                    Call check_help_commandinninethlevel_withoutspace(dr("leaf_stmt"))
                    'Goes to the next level
                End If

                ' This block and the recursive call above cannot both run, because one needs
                ' exactly nine words and the other needs more than nine.
                If UBound(cmd_typed_split) = 8 Then
                    'if this part of code is reached, this means the help command is in the 9th position (both)
                    'Check leaf_stmt to true or false. False means leaf statement is there so it will not accept any commands where leaf statement is there
                    'Condition 2 checks if the command is edit ir not. If it is edit this will be ignored.
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & dr("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If
                If dr("nextlevel") = False And UBound(cmd_typed_split) > 8 Then
                    'The below code checks if the user wants  to get help from the command level when he is in the command level matched
                    'This condition works like cmd> 'route ?'
                End If
            Else
                ' The jump goes to the end of the loop body, so it moves on to the next
                ' placeholder row.
                GoTo line
            End If
line:
        End While
        dr.Close()

    End Sub

    ''' <summary>
    ''' Same steps as the ninth-level search, one level deeper. It matches the tenth word (index 9)
    ''' in commands9 and needs cmdindex(1) to cmdindex(8) to be set. Matches go to commands(8) and
    ''' cmdindex(9).
    ''' </summary>
    Private Sub check_help_commandinninethlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim s As String = cmd_typed_split(9) & "%"
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim cmd As String
        Dim n As Integer = 0

        'condition will check whether the first word before the command is typed is edit or not
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            'Query to check whether the cmd_typed_split matches the sub matches of the commands table or not
            cmd = "SELECT * From commands9 WHERE commands9.command like ?" & " and ref in(SELECT commands8.cmd_index" & " From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "'" & " and ref in(SELECT commands7.cmd_index" & " From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "'" & " and ref in(SELECT commands6.cmd_index" & " From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index" & " From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index" & " From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index" & " From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'" & ")))))))) "
            'Passes the query to the OleDbCommand object which executes the above query
            cmd1 = New OleDbCommand(cmd, con)
            cmd1.Parameters.AddWithValue("@command", s)
            dr = cmd1.ExecuteReader()

            While dr.Read
                n = n + 1
            End While
            'Closes the datareader
            dr.Close()

            ' No prefix match, so the tenth word is tried against the <...> placeholders under
            ' cmdindex(8).
            If n = 0 Then
                'if the returned result is 0 this part of code is reached where that function is executed
                'It checks if the user has typed like <....>
                Call anglebrac_checkfor_helpcmdinninethlevel_withoutspace()
            ElseIf n >= 2 Then
                'If n>=2, this part of code is executed
                'This if condition is satisfied when the help command is in the 10th postion in the typedcommand array
                If UBound(cmd_typed_split) = 9 Then
                    ' The counting loop used up the earlier reader, so the same text and parameter
                    ' are run again to list the rows.
                    cmd1 = New OleDbCommand(cmd, con)
                    cmd1.Parameters.AddWithValue("@command", s)
                    dr = cmd1.ExecuteReader()

                    While dr.Read
                        'Condition compares if the leaf_stmt column of the commands table is false or not.
                        'If it is  false, the leaf statement exists under the matched command and hence it ll not accept executable commands
                        'Thats why this condition is written. 2nd Condtion checks if the user has typed edit before the command or not.
                        'If yes, this condition is ignored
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
                    'If the help command is not in the 10th postion, the below condition works
                ElseIf UBound(cmd_typed_split) > 9 Then
                    'If this condition is true only one condition works that is when the user has executable command
                End If
                'if n = 1 then this if part is executed
            ElseIf n = 1 Then
                cmd1 = New OleDbCommand(cmd, con)
                cmd1.Parameters.AddWithValue("@command", s)
                dr = cmd1.ExecuteReader()
                ' There is exactly one match, so this Read lands on it.
                dr.Read()
                'Transfers the command to the commands() array
                commands(8) = dr("command")
                'Transfers the PK to the cmdindex() array
                cmdindex(9) = dr("cmd_index")
                'Condition checks if the nextlevel column is true or not. If true the associate command is the sub match of the help command
                'Hence it enters the next level
                If dr("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    cmdindex(9) = dr("cmd_index")
                    leaf_stmt = dr("leaf_stmt")
                    ' The deeper call runs while this reader is still open. It is closed at the
                    ' label below.
                    Call check_help_commandintenthlevel_withoutspace(leaf_stmt)
                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) > 9 Then
                    ' The command has no deeper level but more words follow, so only the reader is
                    ' closed.
                    GoTo line
                ElseIf UBound(cmd_typed_split) = 9 Then
                    'If the above condition fails, code comes to this place when the help keywords is on the 10th word
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & dr("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If
line:
                dr.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' The tenth-word version of the placeholder search against commands9.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinninethlevel_withoutspace()
        Dim s As String = "<%"
        'Update the query string with the new like condition
        Dim cmd1 As New OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & s & "'" & " and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "'" & " and ref in (SELECT commands7.cmd_index" & " From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "'" & " and ref in(SELECT commands6.cmd_index" & " From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index" & " From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index" & " From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index" & " From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'" & ")))))))) ", con)
        'SELECT * from <table name> + search all columns from table
        Dim dr As OleDbDataReader = cmd1.ExecuteReader()
        'A reader object gets the desired query output

        While dr.Read
            Dim i1 As String = dr("command")
            'Returns only the command from the tbles
            Dim i2 As String = cmd_typed_split(9)
            ' The stored placeholder is the template and the typed word is the value being tested.
            Dim asb As Boolean = identfier_syntax_validate(i1, i2)
            'Passes the i1 and i2; this returns true or false.. true value means it is ok
            If asb = True Then
                ' What is stored is the typed value, not the placeholder text.
                commands(8) = cmd_typed_split(9)
                'Command :  So pushes in the commands() array at 9th postion

                If dr("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
                    'If this condition is true, the sub command command cmd_typed_split(9) has the next level
                    cmdindex(9) = dr("cmd_index")
                    ' A null leaf_stmt would fail the Boolean conversion here.
                    Call check_help_commandintenthlevel_withoutspace(dr("leaf_stmt"))
                    'it goes to the next level
                End If

                'if this part of code is reached, this means the help command is in the 10th position (both)
                'check leaf_stmt to true or false. False means leaf statement is there so it wont accept any commands where leaf statement is present
                'Condition 2 checks if the command is edit ir not. If it is edit this will be ignored.
                If UBound(cmd_typed_split) = 9 Then
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & dr("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If
                If dr("nextlevel") = False And UBound(cmd_typed_split) > 9 Then
                    'The fowlling part of code checks if uses only the command and the ? 
                    'For instance the command obtained is   'bgp'
                    'Then it will detect if the user typed bgp ?'  or bgp group ? and so on
                End If

                ' Only the first placeholder the validator accepts is used. The query has no ORDER
                ' BY, so if two placeholders accept the same word, the one that wins depends on
                ' the order the database returns them.
                Exit While
            Else
                ' The jump goes to the end of the loop body, so it tries the next placeholder.
                GoTo line
            End If
line:
        End While
        dr.Close()
        'Closes the reader object

    End Sub

    ''' <summary>
    ''' Same steps one level deeper again. It matches the eleventh word (index 10) in commands10,
    ''' needs cmdindex(1) to cmdindex(9) to be set, and fills commands(9) and cmdindex(10).
    ''' </summary>
    Private Sub check_help_commandintenthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim n As Integer
        ' Prefix pattern for the eleventh word. This needs at least eleven typed words.
        Dim s As String = cmd_typed_split(10) & "%"
        'n is used to hold the count of the search result obtained by the below query
        'condition will check whether the first word before the command is typed is edit or not
        If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
            'Query to check whether the cmd_typed_split matches the sub matches of the commands table or not
            Dim cmd As String = "SELECT * From commands10 WHERE commands10.command like ?" & " and ref in(SELECT commands9.cmd_index" & " From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "'" & " and ref in(SELECT commands8.cmd_index" & " From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "'" & " and ref in(SELECT commands7.cmd_index" & " From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "'" & " and ref in(SELECT commands6.cmd_index" & " From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "'" & " and ref in(SELECT commands5.cmd_index" & " From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'" & "  and ref in(SELECT commands4.cmd_index" & " From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" & " and ref in(SELECT commands3.cmd_index" & " From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" & " and ref in(SELECT commands2.cmd_index " & " From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'" & "))))))))) "

            Dim cmd1 As OleDbCommand = New OleDbCommand(cmd, con)
            ' This value is bound positionally to the single "?".
            cmd1.Parameters.AddWithValue("@command", s)
            'Executes the above query
            Dim dr As OleDbDataReader = cmd1.ExecuteReader()
            ' Counting consumes the reader, so the branches below run the query again.
            While dr.Read
                n = n + 1
            End While
            'Closes the datareader
            dr.Close()

            ' No prefix match, so the word is checked as a value against the <...> rows.
            If n = 0 Then
                'if the returned result is 0 this part of code is reached where that function is executed
                'It checks if the user has typed like <....>
                Call anglebrac_checkfor_helpcmdintenthlevel_withoutspace()
            ElseIf n >= 2 Then
                'If n>=2, this part of code is executed

                'This if condition is satisfied when the help command is in the 11th postion in the typedcommand array
                If UBound(cmd_typed_split) = 10 Then
                    ' The rows are fetched again so the ambiguous matches can be listed.
                    cmd1 = New OleDbCommand(cmd, con)
                    cmd1.Parameters.AddWithValue("@command", s)
                    dr = cmd1.ExecuteReader()

                    While dr.Read
                        'Condition compares if the leaf_stmt column of the commands table is false or not.
                        'If it is  false, the leaf statement exists under the matched command and hence it ll not accept executable commands
                        'Thats why this condition is written. 2nd Condtion checks if the user has typed edit before the command or not.
                        'If yes, this condition is ignored
                        If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If dr("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbNewLine & "carriage return"
                            Else
                                cmd_help = cmd_help & vbNewLine & dr("command")
                            End If
                            ' The 40-column layout is the same as at the other levels, so names
                            ' must not exceed 40 characters.
                            cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                        End If
                    End While
                    'Closes the dataReader
                    dr.Close()
                    'If the help command is not in the 11th postion, the below condition works
                ElseIf UBound(cmd_typed_split) > 10 Then
                End If
            ElseIf n = 1 Then
                'In this part, at first the code executes the query and gets the result to store in the commands() and cmdindex()  strings arrays
                'with the command and the cmd_index
                cmd1 = New OleDbCommand(cmd, con)
                cmd1.Parameters.AddWithValue("@command", s)
                dr = cmd1.ExecuteReader()
                ' This lands on the single matching row.
                dr.Read()
                ' The text goes to commands(9) and the key to cmdindex(10), keeping the offset of
                ' one.
                commands(9) = dr("command")
                cmdindex(10) = dr("cmd_index")
                'Checks the nextlevel data. nextlevel field always return false or true, meaning the command has sub match or not
                If dr("nextlevel") = True And UBound(cmd_typed_split) > 10 Then
                    cmdindex(10) = dr("cmd_index")
                    leaf_stmt = dr("leaf_stmt")
                    'The function is called so that it can search result from the next table
                    Call check_help_commandineleventhlevel_withoutspace(leaf_stmt)

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) > 10 Then
                    'If the nextlevel data is false, this part is run when the command is in the last postion and it cant match typed command
                    GoTo line
                    'GoTo line is GOTO statement
                    'It goes to the "line" to continue the next statement of the code execution
                ElseIf UBound(cmd_typed_split) = 10 Then
                    'if the help command is in the last postion, this works
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbNewLine & "carriage return"
                        Else
                            cmd_help = cmd_help & vbNewLine & dr("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If
line:
                ' Every n = 1 path, including the jump, ends here, so the reader is always closed.
                dr.Close()
            End If
        End If

    End Sub

#End Region


End Class
