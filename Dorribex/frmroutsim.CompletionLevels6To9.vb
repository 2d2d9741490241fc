Imports System.Data.OleDb

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "Function anglebrac_checkfor_sixthlevel "

    ''' <summary>
    ''' Looks for a level-six placeholder that accepts the sixth typed word and, on success, records
    ''' its index and continues at level seven. Needs cmdindex(0) to cmdindex(4) set. Returns
    ''' Nothing when no placeholder accepts the word.
    ''' </summary>
    Private Function anglebrac_checkfor_sixthlevel() As String
        'Name of the Function is anglebrac_checkfor_sixthlevel 
        'Purpose of the Function is that the typed command is checked in the Commands6 table for Angled Bracket text, if it is found, then the values are Matching with the current typed commands,Identifier syntax are checked 
        Dim cSixth As OleDbCommand
        Dim sixthlevel As OleDbDataReader
        Dim CurrentCommand As String
        Dim cmd_typed_last As String

        Dim angbrac_typed = "<%"

        '--> Fired Query to check existence of command with angualar bracket(<%) in the Commands6 table

        cSixth = New OleDbCommand("SELECT * From commands6 WHERE commands6.command like '" & angbrac_typed & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))", con)

        sixthlevel = cSixth.ExecuteReader

        While sixthlevel.Read

            CurrentCommand = sixthlevel.Item("command")

            cmd_typed_last = cmd_typed_split(5)

            If identfier_syntax_validate(CurrentCommand, cmd_typed_last) Then

                ' The two checks are exclusive: this one needs 6 or more words, and the ElseIf
                ' below needs exactly 5 with nextlevel True, so at most one deeper call runs.
                If sixthlevel.Item("nextlevel") = True And cmd_typed_words >= 6 Then       '--> there is a match in the next level leading to the implict next keyword

                    ' The first column of the placeholder row becomes cmdindex(5) before
                    ' descending, because the seventh-level queries filter on that slot.
                    cmdindex(5) = sixthlevel.Item(0)
                    cmd_status = "Command Not Found"

                    anglebrac_checkfor_sixthlevel = check_commandin_seventhlevel()

                End If

                ' When nextlevel is False nothing is assigned, so the function returns Nothing
                ' rather than a status text.
                If sixthlevel.Item("nextlevel") = False And cmd_typed_words >= 5 Then           '--> there is no match in the next level, so the current command fully matches 

                ElseIf sixthlevel.Item("nextlevel") = True And cmd_typed_words = 5 Then        '--> there is a match in the next level and the current command typed is the last command to be typed

                    cmdindex(5) = sixthlevel.Item(0)
                    ' With cmd_typed_words of 5, the completion check still reads
                    ' cmd_typed_split(6), so the split array needs at least seven entries here.
                    anglebrac_checkfor_sixthlevel = check_nextcommandin_seventhlevel()

                End If

                ' The first placeholder whose syntax check passes decides the result even if no
                ' branch ran. The row order of the query therefore decides which placeholder wins
                ' when several accept the word.
                Exit While

            End If


        End While

        sixthlevel.Close()

    End Function

#End Region

#Region "Function check_nextcommandin_seventhlevel "

    'Name of the Function is check_nextcommandin_seventhlevel 
    'Purpose of the Function is to check the commands/Paramters in the Command List(commands 7 table) if the last command is being typed and the current levels nextlevel is true
    Private Function check_nextcommandin_seventhlevel() As String

        Dim angbrac_typed = "<%"
        ' The "%" suffix turns the typed word into a prefix pattern, so an abbreviation matches
        ' every keyword it starts. For example "int%" matches both "interface" and "interval",
        ' giving a count of 2 and the ambiguous result. An empty word becomes "%" and matches
        ' every child of the current entry.
        Dim cmd_typed_last = cmd_typed_split(6) & "%"

        Dim c4seventh As OleDbCommand                '--> To Fetch recordset from Database
        Dim seventhlevel As OleDbDataReader
        Dim CurrentCommand As String
        Dim cmd_typed_lastchar As String
        Dim seventhlevelcount As Integer

        '--> Fired Query to check if any matches of commands/paramters for the currentlevels nextlevel is true
        Dim seventh_n_str As String = "SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))"

        seventhlevelcount = 0

        c4seventh = New OleDbCommand(seventh_n_str, con)
        ' OleDb binds "?" markers by position, not by name, so the name "command" is ignored and
        ' this must stay the only parameter added before the call.
        c4seventh.Parameters.AddWithValue("command", cmd_typed_last)
        seventhlevel = c4seventh.ExecuteReader

        While seventhlevel.Read

            seventhlevelcount = seventhlevelcount + 1

        End While

        seventhlevel.Close()


        ' Placeholder entries are tried only when no literal keyword starts with the typed word,
        ' so a keyword always wins over an angle-bracket value.
        If seventhlevelcount = 0 Then
            check_nextcommandin_seventhlevel = "Command Not Found"   '--> no match found for the commands/paramters in the Commands7 table

            ' This fixed pattern picks the rows whose command text starts with "<", the
            ' placeholder entries of this level.
            c4seventh = New OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & angbrac_typed & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))", con)

            seventhlevel = c4seventh.ExecuteReader

            While seventhlevel.Read

                CurrentCommand = seventhlevel.Item("command")

                cmd_typed_lastchar = cmd_typed_split(6)

                ' The check gets the word without the added "%", because it tests the typed value
                ' itself against the placeholder's syntax.
                If identfier_syntax_validate(CurrentCommand, cmd_typed_lastchar) Then

                    check_nextcommandin_seventhlevel = "Identifier"

                    Exit While

                End If

            End While

            seventhlevel.Close()

        ElseIf seventhlevelcount >= 2 Then       '--> Ambigious Command

            ' The same spelling is used at every level and in cmd_status, so any change has to be
            ' made everywhere at once.
            check_nextcommandin_seventhlevel = "Ambigiuos Command"

        ElseIf seventhlevelcount = 1 Then        '--> single match found for the typed command in commands7 table

            ' A data reader only moves forward and was closed after counting, so the one matching
            ' row is fetched by running the same query again.
            c4seventh = New OleDbCommand(seventh_n_str, con)
            c4seventh.Parameters.AddWithValue("command", cmd_typed_last)

            seventhlevel = c4seventh.ExecuteReader()

            ' The count pass saw exactly one row, so this Read is expected to land on it.
            seventhlevel.Read()

            check_nextcommandin_seventhlevel = "Command Not Found" '--> setting the default result

            ' The match is withheld only when the entry is a leaf statement and cmd_edit is
            ' exactly "edit". For example, leaf_stmt True with cmd_edit "set" still returns the
            ' command text.
            If seventhlevel.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then           '--> setting the command when the leaf statement is false while valid parameters are not typed or considering edit command as a leaf statement

                check_nextcommandin_seventhlevel = seventhlevel.Item("command")      '--> command formed including last parameter typed

            End If

            seventhlevel.Close()

        End If


    End Function

#End Region

#Region "Function check_commandin_seventhlevel "

    'Name of the Function is check_commandin_seventhlevel 
    'Purpose of the Function is to check the commands/Paramters in the Command List(commands 7 table) once all the commands are typed.
    'Result of the Function is provided in the Cmd_Status String variable
    Private Function check_commandin_seventhlevel() As String

        ' Needs at least seven entries in cmd_typed_split and cmdindex(0) to cmdindex(5) already
        ' set.
        Dim cmd_typed_last As String = cmd_typed_split(6) & "%"
        ' This default is also the result for an ambiguous match and for an entry without
        ' children.
        check_commandin_seventhlevel = "Command Not Found"

        Dim c4seventh As New OleDbCommand("SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))", con)
        c4seventh.Parameters.AddWithValue("command", cmd_typed_last)
        '--> Fired Query to check the existence of the typed command in Commands7 Table
        Dim seventhlevel As OleDbDataReader = c4seventh.ExecuteReader

        Dim seventhlevelcount As Integer = 0

        While seventhlevel.Read

            seventhlevelcount = seventhlevelcount + 1

        End While

        seventhlevel.Close()

        If seventhlevelcount = 0 Then
            cmd_status = "Command Not Found"   '--> command not found so no matches in the Commands7 Table, Calling Anglebrac_checkfor_seventhlevel function

            ' A zero count hands over to the placeholder search, and its result becomes this
            ' function's return value.
            check_commandin_seventhlevel = anglebrac_checkfor_seventhlevel()

        ElseIf seventhlevelcount >= 2 Then    '--> Ambiguos command

            ' Ambiguity is reported only through cmd_status; the return value stays "Command Not
            ' Found".
            cmd_status = "Ambigiuos Command"

        ElseIf seventhlevelcount = 1 Then     '--> match found for the command in Commands7 Table

            c4seventh = New OleDbCommand("SELECT * From commands7 WHERE commands7.command like ? and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))", con)
            c4seventh.Parameters.AddWithValue("command", cmd_typed_last)
            seventhlevel = c4seventh.ExecuteReader

            seventhlevel.Read()

            ' The text and index are stored before descending, because every eighth-level query
            ' filters on cmdindex(6).
            commands(6) = seventhlevel.Item("command")
            cmdindex(6) = seventhlevel.Item("cmd_index")

            ' With cmd_typed_words of 7 or more, a later word exists, so matching continues at
            ' level eight. At exactly 6 the next word is still being typed and goes to the
            ' completion check, which reads cmd_typed_split(7).
            If seventhlevel.Item("nextlevel") = True And cmd_typed_words >= 7 Then          '--> nextlevel is true, which states there is a match for the next level

                check_commandin_seventhlevel = "Command Not Found"

                check_commandin_seventhlevel = check_commandin_eighthlevel()                '--> Calling check_commandin_eigthlevel function

            ElseIf seventhlevel.Item("nextlevel") = False And cmd_typed_words >= 6 Then    '--> nextlevel is false, so no match found for the next level

            ElseIf seventhlevel.Item("nextlevel") = True And cmd_typed_words = 6 Then      '--> nextlevel is true, so there is a match in the next level and the current command typed is the last command to be typed

                check_commandin_seventhlevel = check_nextcommandin_eigthlevel()   'Calling check_nextcommandin_eigthlevel Function

            End If

            seventhlevel.Close()

        End If


    End Function

#End Region

#Region "Function anglebrac_checkfor_seventhlevel "

    ''' <summary>
    ''' Level-seven counterpart of anglebrac_checkfor_sixthlevel. Needs cmdindex(0) to cmdindex(5)
    ''' set, and returns Nothing when no placeholder accepts the seventh word or when the accepting
    ''' placeholder ends the command.
    ''' </summary>
    Private Function anglebrac_checkfor_seventhlevel() As String
        'Name of the Function is anglebrac_checkfor_seventhlevel 
        'Purpose of the Function is that the typed command is checked in the Commands7/Commands_help table for Angled Bracket text, if it is found, then the values are Matching with the current typed commands,Identifier syntax are checked 
        'Result of the Function is provided in the Cmd_Status String variable
        Dim cSeventh As OleDbCommand
        Dim seventhlevel As OleDbDataReader
        Dim CurrentCommand As String
        Dim cmd_typed_last As String

        Dim angbrac_typed = "<%"

        '--> Fired Query to check existence of command with angualar bracket(<%) in the Commands7 table

        cSeventh = New OleDbCommand("SELECT * From commands7 WHERE commands7.command like '" & angbrac_typed & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))", con)

        seventhlevel = cSeventh.ExecuteReader

        While seventhlevel.Read

            CurrentCommand = seventhlevel.Item("command")

            cmd_typed_last = cmd_typed_split(6)

            If identfier_syntax_validate(CurrentCommand, cmd_typed_last) Then

                If seventhlevel.Item("nextlevel") = True And cmd_typed_words >= 7 Then       '--> there is a match in the next level leading to the implict next keyword

                    ' cmdindex(6) must be set before descending, because the eighth-level queries
                    ' filter on it.
                    cmdindex(6) = seventhlevel.Item(0)
                    cmd_status = "Command Not Found"

                    anglebrac_checkfor_seventhlevel = check_commandin_eighthlevel()

                End If

                If seventhlevel.Item("nextlevel") = False And cmd_typed_words >= 6 Then           '--> there is no match in the next level, so the current command fully matches 

                ElseIf seventhlevel.Item("nextlevel") = True And cmd_typed_words = 6 Then        '--> there is a match in the next level and the current command typed is the last command to be typed

                    ' The completion check for level eight also filters on cmdindex(6), so it is
                    ' set first here too.
                    cmdindex(6) = seventhlevel.Item(0)
                    anglebrac_checkfor_seventhlevel = check_nextcommandin_eigthlevel()

                End If

                Exit While

            End If


        End While

        seventhlevel.Close()

    End Function

#End Region

#Region "Function check_nextcommandin_eigthlevel "

    'Name of the Function is check_nextcommandin_eigthlevel 
    'Purpose of the Function is to check the commands/Paramters in the Command List(commands 8 table) if the last command is being typed and the current levels nextlevel is true
    Private Function check_nextcommandin_eigthlevel() As String

        Dim angbrac_typed = "<%"
        ' The eighth word becomes a prefix pattern, so abbreviations match and an empty word
        ' matches every child.
        Dim cmd_typed_last = cmd_typed_split(7) & "%"

        Dim c4eigth As OleDbCommand                '--> To Fetch recordset from Database
        Dim eigthlevel As OleDbDataReader
        Dim CurrentCommand As String
        Dim cmd_typed_lastchar As String
        Dim eigthlevelcount As Integer

        '--> Fired Query to check if any matches of commands/paramters for the currentlevels nextlevel is true
        Dim eigth_n_str As String = "SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))"

        eigthlevelcount = 0

        c4eigth = New OleDbCommand(eigth_n_str, con)
        ' Positional binding again: this value fills the single "?" marker.
        c4eigth.Parameters.AddWithValue("command", cmd_typed_last)
        eigthlevel = c4eigth.ExecuteReader

        While eigthlevel.Read

            eigthlevelcount = eigthlevelcount + 1

        End While

        eigthlevel.Close()


        ' A zero count falls back to placeholder entries, so literal keywords take precedence.
        If eigthlevelcount = 0 Then
            check_nextcommandin_eigthlevel = "Command Not Found"   '--> no match found for the commands/paramters in the Commands8 table

            c4eigth = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & angbrac_typed & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))", con)

            eigthlevel = c4eigth.ExecuteReader

            While eigthlevel.Read

                CurrentCommand = eigthlevel.Item("command")

                cmd_typed_lastchar = cmd_typed_split(7)

                If identfier_syntax_validate(CurrentCommand, cmd_typed_lastchar) Then

                    check_nextcommandin_eigthlevel = "Identifier"

                    Exit While

                End If

            End While

            eigthlevel.Close()

        ElseIf eigthlevelcount >= 2 Then       '--> Ambigious Command

            check_nextcommandin_eigthlevel = "Ambigiuos Command"

        ElseIf eigthlevelcount = 1 Then        '--> single match found for the typed command in commands8 table

            ' The reader from the count pass is closed and cannot rewind, so the query runs again
            ' to fetch the single row.
            c4eigth = New OleDbCommand(eigth_n_str, con)
            c4eigth.Parameters.AddWithValue("command", cmd_typed_last)

            eigthlevel = c4eigth.ExecuteReader()

            eigthlevel.Read()

            check_nextcommandin_eigthlevel = "Command Not Found" '--> setting the default result

            ' The text is withheld only for a leaf statement while cmd_edit is "edit".
            If eigthlevel.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then           '--> setting the command when the leaf statement is false while valid parameters are not typed or considering edit command as a leaf statement

                check_nextcommandin_eigthlevel = eigthlevel.Item("command")      '--> command formed including last parameter typed

            End If

            eigthlevel.Close()

        End If


    End Function

#End Region

#Region "Function check_commandin_eighthlevel "

    'Name of the Function is check_commandin_eighthlevel 
    'Purpose of the Function is to check the commands/Paramters in the Command List(commands 8 table)  once all the commands are typed.
    'Result of the Function is provided in the Cmd_Status String variable
    Private Function check_commandin_eighthlevel() As String

        ' Needs at least eight entries in cmd_typed_split and cmdindex(0) to cmdindex(6) set.
        Dim cmd_typed_last As String = cmd_typed_split(7) & "%"
        check_commandin_eighthlevel = "Command Not Found"

        Dim c4eighth As New OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))", con)
        c4eighth.Parameters.AddWithValue("command", cmd_typed_last)

        '--> Fired Query to check the existence of the typed command in Commands8 Table
        Dim eighthlevel As OleDbDataReader = c4eighth.ExecuteReader

        Dim eighthlevelcount As Integer = 0

        While eighthlevel.Read

            eighthlevelcount = eighthlevelcount + 1

        End While

        eighthlevel.Close()

        If eighthlevelcount = 0 Then

            ' A zero count switches to placeholder matching, whose result is returned as is.
            cmd_status = "Command Not Found"  '--> No match found for the typed command in Commands8 table, so calling Anglebrac_checkfor_eighthlevel

            check_commandin_eighthlevel = anglebrac_checkfor_eighthlevel()

        ElseIf eighthlevelcount >= 2 Then    '--> Ambiguos command

            ' Ambiguity is reported only through cmd_status; the return value stays at its
            ' default.
            cmd_status = "Ambigiuos Command"

        ElseIf eighthlevelcount = 1 Then     '--> single match found for the typed command in Commands8 table

            c4eighth = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like ? and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))", con)
            c4eighth.Parameters.AddWithValue("command", cmd_typed_last)

            eighthlevel = c4eighth.ExecuteReader

            eighthlevel.Read()

            ' The text and index are stored before descending, because every ninth-level query
            ' filters on cmdindex(7).
            commands(7) = eighthlevel.Item("command")

            cmdindex(7) = eighthlevel.Item("cmd_index")

            ' With 8 or more words, matching continues at level nine. At exactly 7 the ninth word
            ' is still being typed and goes to the completion check, which reads
            ' cmd_typed_split(8).
            If eighthlevel.Item("nextlevel") = True And cmd_typed_words >= 8 Then          '--> nextlevel to match still further

                check_commandin_eighthlevel = "Command Not Found"

                check_commandin_eighthlevel = check_commandin_ninethlevel()  'Calling check_commandin_ninethlevel Function

            ElseIf eighthlevel.Item("nextlevel") = False And cmd_typed_words >= 7 Then    '--> no further match found 

            ElseIf eighthlevel.Item("nextlevel") = True And cmd_typed_words = 7 Then

                check_commandin_eighthlevel = check_nextcommandin_ninethlevel()   'Calling check_nextcommandin_ninethlevel Function

            End If

            eighthlevel.Close()

        End If

    End Function

#End Region

#Region "Function anglebrac_checkfor_eighthlevel "

    ''' <summary>
    ''' Looks for a level-eight placeholder that accepts the eighth typed word. Returns Nothing when
    ''' none accepts it or when the accepting placeholder ends the command.
    ''' </summary>
    Private Function anglebrac_checkfor_eighthlevel() As String

        Dim cEighth As OleDbCommand
        Dim eighthlevel As OleDbDataReader
        Dim CurrentCommand As String
        Dim cmd_typed_last As String

        Dim angbrac_typed = "<%"

        cEighth = New OleDbCommand("SELECT * From commands8 WHERE commands8.command like '" & angbrac_typed & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))", con)

        eighthlevel = cEighth.ExecuteReader

        While eighthlevel.Read

            CurrentCommand = eighthlevel.Item("command")

            cmd_typed_last = cmd_typed_split(7)

            If identfier_syntax_validate(CurrentCommand, cmd_typed_last) Then

                If eighthlevel.Item("nextlevel") = True And cmd_typed_words >= 8 Then

                    ' cmdindex(7) is set from the first column before the ninth-level queries use
                    ' it.
                    cmdindex(7) = eighthlevel.Item(0)
                    cmd_status = "Command Not Found"

                    anglebrac_checkfor_eighthlevel = check_commandin_ninethlevel()

                End If


                If eighthlevel.Item("nextlevel") = False And cmd_typed_words >= 7 Then

                ElseIf eighthlevel.Item("nextlevel") = True And cmd_typed_words = 7 Then

                    cmdindex(7) = eighthlevel.Item(0)

                    anglebrac_checkfor_eighthlevel = check_nextcommandin_ninethlevel()

                End If

                ' The first accepting placeholder ends the search, so row order decides between
                ' placeholders that accept the same word.
                Exit While

            End If


        End While

        eighthlevel.Close()

    End Function

#End Region

#Region "Function check_nextcommandin_ninethlevel "

    'Name of the Function is check_nextcommandin_ninethlevel 
    'Purpose of the Function is to check the commands/Paramters in the Command List(commands 9 table) if the last command is being typed and the current levels nextlevel is true
    Private Function check_nextcommandin_ninethlevel() As String

        Dim angbrac_typed = "<%"
        ' The ninth word becomes a prefix pattern, so "ab" is sent as "ab%" and matches every
        ' ninth-level keyword starting with it.
        Dim cmd_typed_last = cmd_typed_split(8) & "%"

        Dim cninth As OleDbCommand                '--> To Fetch recordset from Database
        Dim ninthlevel As OleDbDataReader
        Dim CurrentCommand As String
        Dim cmd_typed_lastchar As String
        Dim ninthlevelcount As Integer

        ' The chain of eight nested IN clauses needs cmdindex(0) to cmdindex(7) all set for the
        ' earlier words.
        Dim ninth_n_str As String = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))))"

        ninthlevelcount = 0

        '--> Fired Query to check if any matches of commands/paramters for the currentlevels nextlevel is true

        cninth = New OleDbCommand(ninth_n_str, con)
        cninth.Parameters.AddWithValue("command", cmd_typed_last)
        ninthlevel = cninth.ExecuteReader

        While ninthlevel.Read

            ninthlevelcount = ninthlevelcount + 1

        End While

        ninthlevel.Close()

        ' Placeholders are checked only after no literal keyword matched the prefix.
        If ninthlevelcount = 0 Then

            check_nextcommandin_ninethlevel = "Command Not Found"  '--> No match found for the commands/paramters in the Commands9 table


            cninth = New OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & angbrac_typed & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))))", con)
            ninthlevel = cninth.ExecuteReader

            While ninthlevel.Read

                CurrentCommand = ninthlevel.Item("command")

                cmd_typed_lastchar = cmd_typed_split(8)

                If identfier_syntax_validate(CurrentCommand, cmd_typed_lastchar) Then

                    check_nextcommandin_ninethlevel = "Identifier"

                    Exit While

                End If

            End While

            ninthlevel.Close()

        ElseIf ninthlevelcount >= 2 Then       '--> Ambigious Command

            check_nextcommandin_ninethlevel = "Ambigiuos Command"

        ElseIf ninthlevelcount = 1 Then        '--> single match found for the typed command in commands9 table

            ' The single matching row is fetched with the same query and parameter as the count,
            ' so both passes see the same row.
            cninth = New OleDbCommand(ninth_n_str, con)
            cninth.Parameters.AddWithValue("command", cmd_typed_last)

            ninthlevel = cninth.ExecuteReader()
            ninthlevel.Read()

            check_nextcommandin_ninethlevel = "Command Not Found" '--> setting the default result

            ' Only a leaf statement under the "edit" command keeps the default "Command Not
            ' Found".
            If ninthlevel.Item("leaf_stmt") = False Or cmd_edit <> "edit" Then       '--> setting the command when the leaf statement is false while valid parameters are not typed or considering edit command as a leaf statement

                check_nextcommandin_ninethlevel = ninthlevel.Item("command")     '--> command formed including last parameter typed

            End If

            ninthlevel.Close()

        End If

    End Function

#End Region

End Class
