' Builds the "?" help text for words 11 to 13 of a typed command line by walking a tree of tables,
' commands1 to commands13, where each row's ref points at the cmd_index of its parent row one
' table up. Each level method matches the typed word as a prefix and then acts on how many rows
' match. With no match it falls back to placeholder rows beginning with "<", which
' identfier_syntax_validate checks against the word. With several matches it lists them in
' cmd_help, but only when the word is the last one typed. With a single match it stores the row in
' commands and cmdindex and goes down to the next level. The methods share form state:
' cmd_typed_split must already hold the split words, cmdindex(1) up to the previous level must be
' filled by earlier levels, and con must be open. Help lines are only appended to cmd_help, never
' cleared here.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmroutsim
	Inherits System.Windows.Forms.Form
    'for storing commands
    'for storing commands index

    'used to store the splitted commands typed by the end user , this is done in the action of ENTER keypress

    'this is used to store the help information
    'CODE FOR PROCESSING THE ? SYMBOL:END
    Private Sub check_help_commandineleventhlevel_withoutspace(ByVal leaf_stmt As Boolean)
        ' Resolves word 11 of cmd_typed_split among the children of the path already held in
        ' cmdindex(1) to cmdindex(10). leaf_stmt is the flag of the level-10 row: when it is true
        ' and the line starts with "edit", nothing is searched or added. recordcount decides which
        ' of the three branches below runs.
        Dim recordcount As Integer
        'if the command typed is of intermediate level then   
        'scan the database and get all the possible commands of the 11th level and display them
        Dim cmd_typed As String = cmd_typed_split(11) + "%"
        If Not leaf_stmt Or cmd_typed_split(0) <> "edit" Then
            ' The nested IN chain keeps only rows whose ref is the level-10 cmd_index, whose own
            ' ref leads back through the stored cmdindex values down to level 1. Only the typed
            ' word is bound to the ? parameter; the stored indexes are placed into the SQL text.
            Dim selectstr As String = "SELECT * From commands11 WHERE commands11.command like ? and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) "
            Dim cmd As New OleDb.OleDbCommand(selectstr, con)
            ' OleDb binds parameters by position, so this one value fills the single ? in the
            ' query.
            cmd.Parameters.AddWithValue("?", cmd_typed)
            Dim dr As OleDb.OleDbDataReader
            ' This first pass only counts rows. The reader is forward-only, so it is closed and
            ' the same query is executed again whenever the rows themselves are needed.
            dr = cmd.ExecuteReader()
            While dr.Read()
                recordcount = recordcount + 1
            End While
            dr.Close()
            ' No prefix match goes to the placeholder check for level 11, whether the word was
            ' meant as a keyword or as a value.
            If recordcount = 0 Then
                'can be irrespective of intermediate level or leaf level
                anglebrac_checkfor_helpcmdineleventhlevel_withoutspace()
            ElseIf recordcount >= 2 Then
                'the recordcount is either eqal to 2 or greate than 2 then

                'display the possible commands for the typed command at the 11th level
                If UBound(cmd_typed_split) = 11 Then


                    ' Candidates are listed only when word 11 is the last word typed (UBound 11,
                    ' i.e. twelve words). When more words follow, an ambiguous prefix adds no
                    ' help.
                    cmd = New OleDb.OleDbCommand(selectstr, con)
                    cmd.Parameters.AddWithValue("?", cmd_typed)
                    dr = cmd.ExecuteReader()

                    While dr.Read
                        ' Rows flagged leaf_stmt are hidden on "edit" lines and every other row is
                        ' shown. The "end_cmd" row marks where the command may be ended, and it is
                        ' displayed as "carriage return".
                        If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If dr("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & dr("command")

                            End If
                            ' Padding is 40 minus the length of the stored command, so for a
                            ' 6-character command Space(34) puts the description at column 41. For
                            ' "end_cmd", Len is 7 but the shown text "carriage return" is 15
                            ' characters, so 33 spaces push that description to column 49.
                            cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                        End If
                    End While
                    dr.Close()

                ElseIf UBound(cmd_typed_split) > 11 Then
                End If
            ElseIf recordcount = 1 Then

                ' With exactly one match, the query is run again and its single row is read.
                cmd = New OleDb.OleDbCommand(selectstr, con)
                cmd.Parameters.AddWithValue("?", cmd_typed)
                dr = cmd.ExecuteReader
                dr.Read()
                ' commands is offset by one from the level number, so level 11's word goes into
                ' commands(10), while cmdindex uses the level number itself. The level-12 queries
                ' read cmdindex(11) as the parent of their rows.
                commands(10) = dr("command")
                cmdindex(11) = dr("cmd_index")
                ' The method goes down a level only when the row has a next level and more words
                ' were typed. The leaf_stmt passed on is this row's own flag, so the next level
                ' can stop on a leaf for "edit" lines.
                If dr("nextlevel") = True And UBound(cmd_typed_split) > 11 Then
                    cmdindex(11) = dr("cmd_index")
                    leaf_stmt = dr("leaf_stmt")
                    'check for the command at the 12th level
                    check_help_commandintwelvethlevel_withoutspace(leaf_stmt)

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) > 11 Then
                ElseIf UBound(cmd_typed_split) = 11 Then


                    ' When word 11 is the last word, the single match is shown as one help line in
                    ' the same format as the list above.
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & dr("command")

                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If
                ' This reader is closed only after the deeper level returns, so it stays open
                ' while the level-12 queries run on the same connection.
                dr.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does the same job as the level-11 method one table deeper. It matches word 12 under
    ''' cmdindex(1) to cmdindex(11), stores a single match in commands(11) and cmdindex(12), and
    ''' then continues to level 13 when more words follow.
    ''' </summary>
    Private Sub check_help_commandintwelvethlevel_withoutspace(ByVal leaf_stmt As Boolean)
        Dim recordcount As Integer
        'if the command typed is of intermediate level then   
        'scan the database and get all the possible commands of the 12th level and display them
        Dim cmd_typed As String = cmd_typed_split(12) + "%"
        If Not leaf_stmt Or cmd_typed_split(0) <> "edit" Then
            ' One more IN level than the level-11 query: commands12 rows must hang under the
            ' commands11 row held in cmdindex(11).
            Dim selectstr As String = "SELECT * From commands12 WHERE commands12.command like ? and ref in(SELECT commands11.cmd_index From commands11 WHERE commands11.cmd_index like '" & cmdindex(11) & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))))) "
            Dim cmd As New OleDb.OleDbCommand(selectstr, con)
            cmd.Parameters.AddWithValue("?", cmd_typed)
            Dim dr As OleDb.OleDbDataReader
            ' Counting pass, closed before the rows are read again below.
            dr = cmd.ExecuteReader()
            While dr.Read()
                recordcount = recordcount + 1
            End While
            dr.Close()
            ' No prefix match: the level-12 placeholder rows are tried against word 12.
            If recordcount = 0 Then
                'can be irrespective of intermediate level or leaf level
                anglebrac_checkfor_helpcmdintwelvethlevel_withoutspace()
            ElseIf recordcount >= 2 Then
                'the recordcount is either eqal to 2 or greate than 2 then

                'display the possible commands for the typed command at the 12th level
                If UBound(cmd_typed_split) = 12 Then


                    ' Listing happens only when word 12 is the last word typed. The filter and
                    ' padding are the same as at level 11.
                    cmd = New OleDb.OleDbCommand(selectstr, con)
                    cmd.Parameters.AddWithValue("?", cmd_typed)
                    dr = cmd.ExecuteReader()

                    While dr.Read
                        If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If dr("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & dr("command")

                            End If
                            cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                        End If
                    End While
                    dr.Close()

                ElseIf UBound(cmd_typed_split) > 12 Then
                End If
            ElseIf recordcount = 1 Then

                cmd = New OleDb.OleDbCommand(selectstr, con)
                cmd.Parameters.AddWithValue("?", cmd_typed)
                dr = cmd.ExecuteReader
                dr.Read()
                ' The level-12 word goes into commands(11) and its index into cmdindex(12); level
                ' 13's queries rely on cmdindex(12).
                commands(11) = dr("command")
                cmdindex(12) = dr("cmd_index")
                ' Goes to level 13 only for a row with a next level and more words typed, and
                ' passes that row's leaf_stmt along.
                If dr("nextlevel") = True And UBound(cmd_typed_split) > 12 Then
                    cmdindex(12) = dr("cmd_index")
                    leaf_stmt = dr("leaf_stmt")
                    'check for the command at the 13th level
                    check_help_commandinthirteenthlevel_withoutspace(leaf_stmt)

                ElseIf dr("nextlevel") = False And UBound(cmd_typed_split) > 12 Then
                ElseIf UBound(cmd_typed_split) = 12 Then


                    ' Word 12 is the last one, so the single resolved command becomes the help
                    ' line.
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & dr("command")

                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If
                dr.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Placeholder fallback for level 13. It reads the commands13 rows under the resolved path
    ''' whose command starts with "&lt;", and accepts the first one for which
    ''' identfier_syntax_validate approves word 13 as typed.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinthirteenthlevel_withoutspace()

        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader


        ' With LIKE, "<%" selects every row whose command begins with "<", that is, rows that
        ' stand for a value rather than a fixed keyword.
        Dim searchstr_for_anglebracform = "<%"
        'this sql statement is used to get all the commands at the 13 level
        cmd = New OleDb.OleDbCommand("SELECT * From commands13 WHERE commands13.command like '" & searchstr_for_anglebracform & "' and ref in(SELECT commands12.cmd_index From commands12 WHERE commands12.cmd_index like '" & cmdindex(12) & "' and ref in(SELECT commands11.cmd_index From commands11 WHERE commands11.cmd_index like '" & cmdindex(11) & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))))) ", con)

        dr = cmd.ExecuteReader
        While dr.Read
            Dim cmd_string As String
            cmd_string = dr("command")

            Dim typed_Str As String
            typed_Str = cmd_typed_split(13)

            ' Rows are tried in the order the reader returns them. The first row that validates
            ' ends the loop, so only one placeholder gives help even if the word would fit
            ' several.
            If identfier_syntax_validate(cmd_string, typed_Str) Then
                ' Stores the text the user typed, not the placeholder, so commands(12) holds the
                ' actual value entered at level 13.
                commands(12) = cmd_typed_split(13)

                ' When word 13 is last, the help line shows the placeholder row's own "<...>"
                ' command and its description.
                If UBound(cmd_typed_split) = 13 Then
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & dr("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If

                If dr("nextlevel") = False And UBound(cmd_typed_split) > 13 Then
                End If

                ' Stops after the first accepted placeholder. When no row validates, the loop runs
                ' out and no help is added.
                Exit While
            End If

        End While
        dr.Close()


    End Sub
    ''' <summary>
    ''' Level 13 is the deepest level here. A single match is never followed further, cmdindex(13)
    ''' is never set, and commands(12) is filled only when word 13 is the last word typed.
    ''' </summary>
    Private Sub check_help_commandinthirteenthlevel_withoutspace(ByVal leaf_stmt As Boolean)
        'if the command typed is of intermediate level then   
        'scan the database and get all the possible commands of the 13th level and display them
        Dim cmd_typed As String = cmd_typed_split(13) + "%"
        ' Counts the rows matching the word-13 prefix under cmdindex(1) to cmdindex(12).
        Dim recordcount As Integer
        If Not leaf_stmt Or cmd_typed_split(0) <> "edit" Then
            ' The chain now runs from commands13 through all twelve stored indexes back to
            ' commands1.
            Dim selectstr As String = "SELECT * From commands13 WHERE commands13.command like ? and ref in(SELECT commands12.cmd_index From commands12 WHERE commands12.cmd_index like '" & cmdindex(12) & "' and ref in(SELECT commands11.cmd_index From commands11 WHERE commands11.cmd_index like '" & cmdindex(11) & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))))) "
            Dim cmd As New OleDb.OleDbCommand(selectstr, con)
            cmd.Parameters.AddWithValue("?", cmd_typed)
            Dim dr As OleDb.OleDbDataReader
            dr = cmd.ExecuteReader()
            While dr.Read()
                recordcount = recordcount + 1
            End While
            dr.Close()
            ' No prefix match: word 13 is checked against the level-13 placeholder rows.
            If recordcount = 0 Then
                'can be irrespective of intermediate level or leaf level
                anglebrac_checkfor_helpcmdinthirteenthlevel_withoutspace()
            ElseIf recordcount >= 2 Then
                'the recordcount is either eqal to 2 or greate than 2 then

                'display the possible commands for the typed command at the 13th level
                If UBound(cmd_typed_split) = 13 Then


                    ' Lists every matching level-13 command when word 13 is the last word, hiding
                    ' leaf rows on "edit" lines.
                    cmd = New OleDb.OleDbCommand(selectstr, con)
                    cmd.Parameters.AddWithValue("?", cmd_typed)
                    dr = cmd.ExecuteReader()

                    While dr.Read
                        If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                            If dr("command") = "end_cmd" Then
                                cmd_help = cmd_help & vbCrLf & "carriage return"
                            Else
                                cmd_help = cmd_help & vbCrLf & dr("command")

                            End If
                            cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                        End If
                    End While
                    dr.Close()

                ElseIf UBound(cmd_typed_split) > 12 Then
                End If
            ElseIf recordcount = 1 Then

                ' Exactly one match: the row is read again so it can be shown.
                cmd = New OleDb.OleDbCommand(selectstr, con)
                cmd.Parameters.AddWithValue("?", cmd_typed)
                dr = cmd.ExecuteReader
                dr.Read()

                ' Without a deeper level, the single match is used only when word 13 ends the
                ' line. It is then stored in commands(12) and shown as one help line.
                If UBound(cmd_typed_split) = 13 Then
                    commands(12) = dr("command")
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & dr("command")

                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If
                dr.Close()

                If UBound(cmd_typed_split) > 13 Then

                End If
                dr.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Placeholder fallback for level 12, the same as the level-13 version one table up. On the
    ''' first "&lt;" row that identfier_syntax_validate accepts for word 12, it stores the typed
    ''' text in commands(11). It adds a help line only when word 12 is the last one typed.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintwelvethlevel_withoutspace()

        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader


        ' The pattern picks the commands12 rows under cmdindex(11) whose command starts with "<".
        Dim searchstr_for_anglebracform = "<%"
        'this sql statement is used to get all the commands at the 12 level
        cmd = New OleDb.OleDbCommand("SELECT * From commands12 WHERE commands12.command like '" & searchstr_for_anglebracform & "' and ref in(SELECT commands11.cmd_index From commands11 WHERE commands11.cmd_index like '" & cmdindex(11) & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))))) ", con)

        dr = cmd.ExecuteReader
        While dr.Read
            Dim cmd_string As String
            cmd_string = dr("command")

            Dim typed_Str As String
            typed_Str = cmd_typed_split(12)

            ' Tries each placeholder in reader order against word 12, and uses only the first that
            ' passes.
            If identfier_syntax_validate(cmd_string, typed_Str) Then
                ' Keeps the user's own value for level 12, not the placeholder text. cmdindex(12)
                ' is not set here.
                commands(11) = cmd_typed_split(12)

                ' Help appears only when word 12 ends the line. It shows the "<...>" form and its
                ' description, padded to column 41.
                If UBound(cmd_typed_split) = 12 Then
                    If dr("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If dr("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & dr("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(dr("command"))) & dr("command_desc")
                    End If
                End If

                If dr("nextlevel") = False And UBound(cmd_typed_split) > 12 Then
                End If

                ' Leaves after the first accepted placeholder, then closes the reader below.
                Exit While
            End If

        End While
        dr.Close()


    End Sub

End Class
