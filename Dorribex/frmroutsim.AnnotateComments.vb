' Handles the annotate command, which attaches a double-quoted comment to a configuration
' statement, and also holds two help lookups for entries beginning with "<" at the tenth and
' eleventh command levels. annotate_check splits the typed text into a statement and a quoted
' comment and joins the statement with the current hierarchy taken from cmd_banner. Once
' statementpath_check accepts that path, it calls comment_insert. comment_insert picks the
' top-level or the nested writer, and either one copies jconfig_tmp.jcf into jconfig_tmp1.jcf with
' the comment placed above the matched line. comment_insert then drops the older of two stacked
' comment lines into jconfig_tmp.jcf and copies that back, so both files end with the same text.
' The help lookups read the shared cmdindex, cmd_typed_split and con, and append to cmd_help.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Looks up the eleventh-level entries whose command text begins with "&lt;", limited by the
    ''' ref chain to the path chosen in cmdindex(1) through cmdindex(10), and takes the first entry
    ''' that identfier_syntax_validate accepts for the twelfth typed word, cmd_typed_split(11).
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdineleventhlevel_withoutspace()
        Dim cmd As OleDb.OleDbCommand
        Dim RST As OleDb.OleDbDataReader
        Dim cmdneedtoCheck As String
        cmdneedtoCheck = "<%"
        ' Each nested IN subquery keeps only rows whose ref points at the row chosen one level up,
        ' so a commands11 row qualifies only when its whole parent chain matches cmdindex; those
        ' values go into the SQL text as LIKE patterns.
        cmd = New OleDbCommand("SELECT * From commands11 WHERE commands11.command like '" & cmdneedtoCheck & "' and ref in(SELECT commands10.cmd_index From commands10 WHERE commands10.cmd_index like '" & cmdindex(10) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')))))))))) ", con)
        RST = cmd.ExecuteReader
        While RST.Read
            Dim cmdstring As String = RST("command")
            Dim nottypedcmd As String = cmd_typed_split(11)
            ' The first row whose pattern accepts the typed word wins, and Exit While below ends
            ' the scan there, so later matching rows are ignored.
            If identfier_syntax_validate(cmdstring, nottypedcmd) Then

                ' The typed word is kept in commands(10) as soon as it matches, whether or not
                ' more words follow it.
                commands(10) = cmd_typed_split(11)
                ' Help text is built only when this typed word is the last one, that is when
                ' cmd_typed_split has exactly 12 elements.
                If UBound(cmd_typed_split) = 11 Then
                    ' Leaf statements are left out of the help only under the edit command; with
                    ' any other first word they are listed too.
                    If RST("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        ' end_cmd marks the point where the command may end, so it is shown as
                        ' carriage return.
                        If RST("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & RST("command")
                        End If
                        ' Pads to column 40 using the length of the stored command value: a
                        ' 10-character command gets 30 spaces before its command_desc, and the
                        ' stored value is measured even when carriage return was printed in its
                        ' place.
                        cmd_help = cmd_help & Space(40 - Len(RST("command"))) & RST("command_desc")
                    End If
                End If
                If RST("nextlevel") = False And UBound(cmd_typed_split) > 11 Then
                End If

                Exit While
            End If
        End While
        ' The reader is closed here because the shared connection con can have only one open
        ' reader at a time.
        RST.Close()
    End Sub
    ''' <summary>
    ''' Runs the same lookup one level up: tenth-level "&lt;" entries under the path in cmdindex(1)
    ''' to cmdindex(9) are tested against cmd_typed_split(10), the match goes into commands(9), and
    ''' help is added only when that word is the last of 11.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdintenthlevel_withoutspace()
        Dim cmd As OleDb.OleDbCommand
        Dim RST As OleDb.OleDbDataReader
        Dim cmdneedtoCheck As String
        cmdneedtoCheck = "<%"
        cmd = New OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & cmdneedtoCheck & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "'))))))))) ", con)
        RST = cmd.ExecuteReader
        While RST.Read
            Dim cmdstring As String = RST("command")
            Dim nottypedcmd As String = cmd_typed_split(10)
            If identfier_syntax_validate(cmdstring, nottypedcmd) Then
                commands(9) = cmd_typed_split(10)
                If UBound(cmd_typed_split) = 10 Then
                    If RST("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                        If RST("command") = "end_cmd" Then
                            cmd_help = cmd_help & vbCrLf & "carriage return"
                        Else
                            cmd_help = cmd_help & vbCrLf & RST("command")
                        End If
                        cmd_help = cmd_help & Space(40 - Len(RST("command"))) & RST("command_desc")
                    End If
                End If
                If RST("nextlevel") = False And UBound(cmd_typed_split) > 10 Then
                End If
                Exit While
            End If
        End While
        RST.Close()
    End Sub
    ''' <summary>
    ''' Parses a typed annotate line made of a statement and a double-quoted comment, such as
    ''' annotate host-name r1 "lab", builds the full statement path for checking, and passes the
    ''' bare statement and the quoted text to comment_insert. Failures are reported only through
    ''' cmd_status.
    ''' </summary>
    Public Sub annotate_check(ByVal cmd_comment As String)
        Dim string_temp() As String
        Dim temp_statement, statement_comment, annotation_str As String
        Dim temp_path2() As String
        Dim temp_path3 As String
        Dim close_path() As String
        Dim hirarchy_display_name As String
        Dim hirarchy_temp As String
        Dim i As Integer
        Dim temp_hirarchy() As String
        Dim temp_hirarchy3 As String
        Dim string_temp2() As String
        Dim temp_hirarchy1, hirarchy_path As String
        Dim command_name As String
        annotation_str = ""

        ' The last quote must be the final character. A line with no quote also fails here,
        ' because InStrRev gives 0 against a nonzero length; only an empty line gets past this
        ' test to the check below.
        If InStrRev(cmd_comment, Chr(34)) <> Len(cmd_comment) Then
            cmd_status = "Comment should be with in double quotes"
            Exit Sub
        End If
        If (InStr(cmd_comment, Chr(34)) = 0) Then
            cmd_status = "Please type the comment after the statement in Double quotes"
            Exit Sub
        Else
            ' Keeps everything from the first quote onward, quotes included: with annotate
            ' host-name r1 "lab" this is "lab", which is the text later written into the file.
            temp_path3 = Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, Chr(34)) - 1))
            temp_path3 = Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, Chr(34)) - 1))
            ' Takes the text before the first quote, trimmed, which gives annotate host-name r1.
            temp_statement = Microsoft.VisualBasic.Left(cmd_comment, Len(cmd_comment) - Len(Microsoft.VisualBasic.Right(cmd_comment, Len(cmd_comment) - (InStr(cmd_comment, Chr(34)) - 1))))
            temp_statement = Trim(temp_statement)
            ' hirarchy_temp drops the first word, the command itself, and gives host-name r1; a
            ' one-word statement is kept whole.
            hirarchy_temp = temp_statement
            temp_hirarchy = Split(hirarchy_temp, " ")
            If UBound(temp_hirarchy) > 0 Then
                hirarchy_temp = temp_hirarchy(1)
            End If
            For i = 2 To UBound(temp_hirarchy)
                hirarchy_temp = hirarchy_temp & " " & temp_hirarchy(i)
            Next
            ' cmd_banner loses its first and last character, and the words after its first word
            ' form the current hierarchy, so [edit system] gives system; at the top level
            ' annotation_str stays empty.
            hirarchy_display_name = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
            hirarchy_display_name = Microsoft.VisualBasic.Right(hirarchy_display_name, Len(hirarchy_display_name) - 1)
            temp_hirarchy = Split(hirarchy_display_name, " ")
            If UBound(temp_hirarchy) > 0 Then
                annotation_str = temp_hirarchy(1)
                For i = 2 To UBound(temp_hirarchy)
                    annotation_str = annotation_str & " " & temp_hirarchy(i)
                Next
            End If
            ' Puts that hierarchy in front of the statement words after the command word: under
            ' [edit system], annotate host-name r1 becomes system host-name r1, and annotate is
            ' added back at the front for statementpath_check.
            temp_hirarchy = Split(temp_statement, " ")
            If UBound(temp_hirarchy) > 0 Then
                If annotation_str <> "" Then
                    temp_statement = annotation_str
                    For i = 1 To UBound(temp_hirarchy)
                        temp_statement = temp_statement & " " & temp_hirarchy(i)
                    Next
                Else
                    temp_statement = temp_hirarchy(1)
                    For i = 2 To UBound(temp_hirarchy)
                        temp_statement = temp_statement & " " & temp_hirarchy(i)
                    Next
                End If
            End If
            temp_statement = "annotate " & temp_statement
            ' Nothing is written unless statementpath_check accepts the full path; the insert
            ' itself receives the banner and the bare statement, not the joined path.
            If statementpath_check(temp_statement) Then
                temp_path2 = Split(temp_statement, " ")
                temp_statement = temp_path2(1)
                For i = 2 To UBound(temp_path2)
                    temp_statement = temp_statement & " " & temp_path2(i)
                Next
                comment_insert(cmd_banner, hirarchy_temp, temp_path3)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Strips the banner's first and last character, chooses the writer by whether what remains is
    ''' exactly edit, and then tidies the output. Each writer reads jconfig_tmp.jcf and writes
    ''' jconfig_tmp1.jcf, and this method moves tmp1 back into tmp, so the two passes below must run
    ''' in this order.
    ''' </summary>
    Public Sub comment_insert(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        Dim temp_hirarchy As String
        cmd_hirarchy = Microsoft.VisualBasic.Left(cmd_hirarchy, Len(cmd_hirarchy) - 1)
        cmd_hirarchy = Microsoft.VisualBasic.Right(cmd_hirarchy, Len(cmd_hirarchy) - 1)
        temp_hirarchy = system_device
        temp_hirarchy = "Begin" & " " & temp_hirarchy
        ' At the top level the search starts from the device block; any deeper banner goes through
        ' the walk of nested blocks.
        If cmd_hirarchy = "edit" Then
            procto_insert_commentatthetop(cmd_hirarchy, search_string, comment)
            GoTo T
        End If
        procto_insert_comment(cmd_hirarchy, search_string, comment)
T:
        Dim fhnd_t, fhnd_t1 As Integer
        Dim check_line, temp_line As String
        fhnd_t = FreeFile()
        FileOpen(fhnd_t, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)
        fhnd_t1 = FreeFile()
        FileOpen(fhnd_t1, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        ' A comment line (one starting with a double quote) directly followed by another comment
        ' line is dropped, so a new comment inserted above a statement that already had one
        ' replaces the old comment. The second line of such a pair is printed without being
        ' checked against the line after it.
        While Not EOF(fhnd_t)
            check_line = LineInput(fhnd_t)
            If Microsoft.VisualBasic.Left(Trim(check_line), 1) = Chr(34) Then
                temp_line = check_line
                check_line = LineInput(fhnd_t)
                If Microsoft.VisualBasic.Left(Trim(check_line), 1) = Chr(34) Then
                    PrintLine(fhnd_t1, check_line)
                Else
                    PrintLine(fhnd_t1, temp_line)
                    PrintLine(fhnd_t1, check_line)
                End If
            Else
                PrintLine(fhnd_t1, check_line)
            End If
        End While
        FileClose(fhnd_t)
        FileClose(fhnd_t1)
        ' Copies the cleaned jconfig_tmp.jcf back over jconfig_tmp1.jcf, leaving both files with
        ' the same contents.
        fhnd_t = FreeFile()
        FileOpen(fhnd_t, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        fhnd_t1 = FreeFile()
        FileOpen(fhnd_t1, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        While Not EOF(fhnd_t)
            check_line = LineInput(fhnd_t)
            PrintLine(fhnd_t1, check_line)
        End While
        FileClose(fhnd_t)
        FileClose(fhnd_t1)
    End Sub
    ''' <summary>
    ''' Writes jconfig_tmp1.jcf as a copy of jconfig_tmp.jcf, with the comment inserted above the
    ''' first matching statement after the Begin line for system_device. Blocks met along the way
    ''' are copied whole, so statements inside nested blocks are never compared.
    ''' </summary>
    Private Sub procto_insert_commentatthetop(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        Dim fhnd, fhnd_tmp, begin_end_count As Integer
        Dim search_word, check_line_begin, temp_line, search_begin_line As String
        Dim line_spc_count As Integer
        Dim string_search_begin_line As String
        Dim string_search_line As String
        Dim search_end_line_i As Integer
        search_begin_line = ""
        Dim temp_path2() As String
        ' A two-word statement is matched in the file's name = value form, so host-name r1 becomes
        ' host-name = r1; only the first two words are used.
        temp_path2 = Split(search_string, " ")
        If UBound(temp_path2) > 0 Then
            search_begin_line = temp_path2(0) & " = " & temp_path2(1)
        Else
            search_begin_line = temp_path2(0)
        End If
        Dim temp_hirarchy As String
        temp_hirarchy = system_device
        temp_hirarchy = "Begin" & " " & temp_hirarchy
        fhnd = FreeFile()
        FileOpen(fhnd, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        fhnd_tmp = FreeFile()
        FileOpen(fhnd_tmp, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        While Not EOF(fhnd)
            check_line_begin = LineInput(fhnd)
            ' The device header must equal the whole line exactly, with no trimming.
            If check_line_begin = temp_hirarchy Then
                PrintLine(fhnd_tmp, check_line_begin)
                ' This message is set before the search and cleared only when the statement is
                ' found, so a missing statement leaves it in cmd_status.
                cmd_status = "Not able to insert the comment,Please move to the correct hirarchy"
                While Not EOF(fhnd)
                    check_line_begin = LineInput(fhnd)
                    search_word = Trim(check_line_begin)
                    ' search_begin_line holds the statement as "name = value", matched besides
                    ' the block header "Begin <search_string>".
                    If search_word = "Begin" & " " & search_string Or search_word = search_begin_line Then
                        cmd_status = ""
                        ' The comment takes the statement's indent: for four spaces followed by
                        ' host-name = r1, InStr gives 5, so both output lines start with 4 spaces.
                        search_end_line_i = InStr(check_line_begin, search_word)
                        check_line_begin = Space(search_end_line_i - 1)
                        string_search_line = Space((search_end_line_i - 1)) & comment & vbCrLf & Space((search_end_line_i - 1)) & search_word
                        config_modified = True
                        PrintLine(fhnd_tmp, string_search_line)
                        ' After the insert the rest of the file is copied unchanged, so only the
                        ' first match gets a comment.
                        While Not EOF(fhnd)
                            check_line_begin = LineInput(fhnd)
                            PrintLine(fhnd_tmp, check_line_begin)
                        End While
                        Exit While
                    ElseIf (InStr(search_word, "Begin") <> 0) Then
                        begin_end_count = begin_end_count + 1
                        PrintLine(fhnd_tmp, check_line_begin)
                        While True
                            check_line_begin = LineInput(fhnd)
                            ' End is tested before Begin, so a line containing both counts as a
                            ' close.
                            If InStr(check_line_begin, "End") <> 0 Then
                                begin_end_count = begin_end_count - 1
                                PrintLine(fhnd_tmp, check_line_begin)
                                If begin_end_count = 0 Then Exit While
                            ElseIf InStr(check_line_begin, "Begin") <> 0 Then
                                begin_end_count = begin_end_count + 1
                                PrintLine(fhnd_tmp, check_line_begin)
                                If begin_end_count = 0 Then Exit While
                            Else
                                PrintLine(fhnd_tmp, check_line_begin)
                            End If
                        End While
                    Else
                        PrintLine(fhnd_tmp, check_line_begin)
                    End If
                End While
            Else
                ' Lines before the device header are copied unchanged; if the header never
                ' appears, the output equals the input and cmd_status is left as it was.
                PrintLine(fhnd_tmp, check_line_begin)
            End If
        End While
        FileClose(fhnd)
        FileClose(fhnd_tmp)
    End Sub
    ''' <summary>
    ''' Writes jconfig_tmp1.jcf as a copy of jconfig_tmp.jcf. It walks the nested Begin/End blocks
    ''' to find the one whose path equals the banner hierarchy, then inserts the comment above the
    ''' matching statement inside it, using the same matching and indent rules as the top-level
    ''' writer.
    ''' </summary>
    Private Sub procto_insert_comment(ByVal cmd_hirarchy As String, ByVal search_string As String, ByVal comment As String)
        Dim string_temp() As String
        Dim command_name As String, temp_statement As String = ""
        Dim free_fhnd, fhnd_tmp As Integer
        Dim check_line, check_line1, search_word, search_str1 As String
        Dim temp_path2() As String
        Dim temp_cmd_hirarchy As String
        Dim tempath_paranthesis_close_count As Integer
        Dim end_count_succ As Integer
        Dim open_end As Integer
        Dim close_end As Integer
        Dim hirarchy_display_name As String = ""
        Dim hirarchy_temp As String = ""
        Dim temp_hirarchy() As String
        Dim str_temp As Integer
        Dim i As Integer
        ' Drops the first banner word, so edit interfaces ge-0 leaves interfaces ge-0 as the path
        ' to find; the banner must therefore have at least two words.
        string_temp = Split(cmd_hirarchy, " ")
        cmd_hirarchy = string_temp(1)
        For i = 2 To UBound(string_temp)
            cmd_hirarchy = cmd_hirarchy & " " & string_temp(i)
        Next
        Dim temp_search_str As String
        temp_path2 = Split(search_string, " ")
        If UBound(temp_path2) > 0 Then
            temp_search_str = temp_path2(0) & " = " & temp_path2(1)
        Else
            temp_search_str = temp_path2(0)
        End If
        free_fhnd = FreeFile()
        FileOpen(free_fhnd, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        fhnd_tmp = FreeFile()
        FileOpen(fhnd_tmp, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        While Not EOF(free_fhnd)
            check_line = LineInput(free_fhnd)
            ' Lines are copied unchanged until one equals temp_statement, which is never
            ' reassigned; block tracking applies only to the lines after it.
            If check_line = temp_statement Then
                PrintLine(fhnd_tmp, check_line)
                While Not EOF(free_fhnd)
                    check_line = LineInput(free_fhnd)
                    If InStr(check_line, "Begin") <> 0 Then
                        ' The block path is built by adding the header's words after Begin to the
                        ' last accepted path, so with hirarchy_temp set to interfaces, Begin ge-0
                        ' gives interfaces ge-0.
                        temp_hirarchy = Split(Trim(check_line), " ")
                        If hirarchy_temp = "" Then
                            hirarchy_display_name = temp_hirarchy(1)
                            For str_temp = 2 To UBound(temp_hirarchy)
                                hirarchy_display_name = hirarchy_display_name & " " & temp_hirarchy(str_temp)
                            Next
                        Else
                            hirarchy_display_name = hirarchy_temp
                            For str_temp = 1 To UBound(temp_hirarchy)
                                hirarchy_display_name = hirarchy_display_name & " " & temp_hirarchy(str_temp)
                            Next

                        End If
                        ' A block is followed only when its path is a substring of the target and
                        ' no unfollowed block is open; tempath_paranthesis_close_count is the
                        ' depth inside unfollowed blocks. For the target interfaces ge-0, Begin
                        ' system gives system, which is not contained, so the count rises to 1
                        ' until its End.
                        If InStr(cmd_hirarchy, hirarchy_display_name) <> 0 And tempath_paranthesis_close_count = 0 Then
                            hirarchy_temp = hirarchy_display_name
                            ' Equality, compared without regard to case, means the target block
                            ' has been reached; a shorter path that is contained only updates
                            ' hirarchy_temp, and the walk goes on.
                            If StrComp(cmd_hirarchy, hirarchy_display_name, CompareMethod.Text) = 0 Then
                                cmd_status = "Not able to insert the comment,Please move to the correct hirarchy"
                                PrintLine(fhnd_tmp, check_line)
                                While Not EOF(free_fhnd)
                                    check_line = LineInput(free_fhnd)
                                    search_word = Trim(check_line)
                                    If search_word = "Begin" & " " & search_string Or search_word = temp_search_str Then
                                        cmd_status = ""
                                        ' Uses the same indent rule as the top-level writer, so
                                        ' the comment lines up with the statement's first
                                        ' non-space character.
                                        end_count_succ = InStr(check_line, search_word)
                                        check_line = Space(end_count_succ - 1)
                                        search_str1 = Space((end_count_succ - 1)) & comment & vbCrLf & Space((end_count_succ - 1)) & search_word
                                        PrintLine(fhnd_tmp, search_str1)
                                        While Not EOF(free_fhnd)
                                            check_line = LineInput(free_fhnd)
                                            PrintLine(fhnd_tmp, check_line)
                                        End While
                                        Exit While
                                    ElseIf (InStr(search_word, "Begin") <> 0) Then
                                        ' Nested blocks inside the target are skipped whole, so
                                        ' only the target's direct statements are matched.
                                        open_end = open_end + 1
                                        PrintLine(fhnd_tmp, check_line)
                                        While True
                                            check_line = LineInput(free_fhnd)
                                            If InStr(check_line, "End") <> 0 Then
                                                open_end = open_end - 1
                                                PrintLine(fhnd_tmp, check_line)
                                                If open_end = 0 Then Exit While
                                            ElseIf InStr(check_line, "Begin") <> 0 Then
                                                open_end = open_end + 1
                                                PrintLine(fhnd_tmp, check_line)
                                                If open_end = 0 Then Exit While

                                            Else
                                                PrintLine(fhnd_tmp, check_line)
                                            End If
                                        End While
                                    Else
                                        PrintLine(fhnd_tmp, check_line)
                                    End If
                                End While
                            Else
                                PrintLine(fhnd_tmp, check_line)
                            End If
                        Else
                            PrintLine(fhnd_tmp, check_line)
                            ' This enters an unfollowed block; every Begin inside it also lands
                            ' here, because the count is then above zero.
                            tempath_paranthesis_close_count = tempath_paranthesis_close_count + 1
                        End If
                    ElseIf InStr(check_line, "End") <> 0 Then
                        ' Any line containing End lowers the count, closing the innermost
                        ' unfollowed block.
                        tempath_paranthesis_close_count = tempath_paranthesis_close_count - 1
                        PrintLine(fhnd_tmp, check_line)
                    Else
                        PrintLine(fhnd_tmp, check_line)
                    End If
                End While
            Else
                ' Lines up to and including the starting line are copied unchanged.
                PrintLine(fhnd_tmp, check_line)
            End If
        End While
        FileClose(free_fhnd)
        FileClose(fhnd_tmp)
    End Sub

End Class
