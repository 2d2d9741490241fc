' Gives the console command help and completion for two keys: "?" lists the possible completions
' under the typed line, and Tab or space completes the last typed word where it stands. Both
' handlers take the last line from console_rtf() and drop everything up to and including
' cli_prompt. They then tidy the spacing and rebuild the command for lookup: Cmd_Fill_Level1
' expands the first word, configuration mode puts the cmd_banner path after it, and the two words
' before a "to" keyword are removed. Help_CmdLinePrompt, help_CmdComplete, Help_CmdMiddle and
' command_complete return a match or leave text in the shared cmd_status, which is printed and
' then cleared, and "run" switches the shared mode to "om" for the lookup. Output replaces the
' whole of txtconsole's text, and the handlers set not_bkspace and drop_keychar after doing so.
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles "?" by printing the possible completions for the typed line, then printing the
    ''' prompt and the tidied line again, so typing carries on below the listing. A pending delete
    ''' confirmation is answered first with a fixed yes/no list and the line is not printed again.
    ''' </summary>
    Private Sub procfor_keyascii63()

        Dim question_split() As String
        Dim partial_cmd As String
        Dim partial_cmdfull As String
        Dim partial_cmd_split() As String
        Dim detectspace() As String
        Dim detectfirstspace As Integer
        Dim detectendspace As Integer
        Dim cmd_deleted As String 'command removed when delete key pressed
        Dim cmd_choice As String

        Dim cmd_save As String 'removed command within top edit
        Dim cmd_edit1 As String 'few command lines replaced for initial splitting
        Dim cmd_split() As String
        Dim cmd_edit_split() As String
        Dim cmd_before_to As String
        Dim detect_newtolast As Boolean

        Dim not_first2to_last As Boolean
        cmd_save = ""
        detect_newtolast = False
        not_first2to_last = False
        ' While del_response is set, only the two answers to the delete question are listed and
        ' the typed text is not parsed at all.
        If del_response = True Then
            cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10)
            cmd_status = cmd_status & "no       Don't delete everything under this level" & Chr(13) & Chr(10)
            cmd_status = cmd_status & "yes      Delete everything under this level" & Chr(13) & Chr(10)
            cmd_status = cmd_status & "Delete everything under this level? [yes, no] (no)"


            ' The whole text is selected and replaced by itself plus the listing, which appends
            ' the listing and leaves the caret after the inserted text.
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & cmd_status
            Else
                txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & cmd_status
            End If
        Else
            ' The RTF text is split on paragraph marks, and the element before the last one is
            ' taken as the line holding the prompt and the typed command.
            question_split = Split(console_rtf(), "\par")
            partial_cmd = question_split(UBound(question_split) - 1)

            ' If the line has no prompt, nothing counts as typed. For example, if cli_prompt is
            ' "r1# " and the line is "r1# set sys", partial_cmdfull becomes "set sys".
            If InStr(partial_cmd, cli_prompt) <> 0 Then
                detectfirstspace = InStr(partial_cmd, cli_prompt)
                partial_cmd = Mid(partial_cmd, detectfirstspace)
                partial_cmdfull = Strings.Right(partial_cmd, Len(partial_cmd) - Len(cli_prompt))
            Else
                partial_cmdfull = ""
            End If

            ' Both positions are taken before trimming, so they are equal when the raw line ends
            ' with a space, and an empty line gives 0 = 0. Later this equality chooses between
            ' listing next words with help_CmdComplete and listing matches for an unfinished word
            ' with Help_CmdMiddle.
            detectfirstspace = InStrRev(partial_cmdfull, " ")
            detectendspace = Len(partial_cmdfull)
            '------ make sure there aren't multiple spaces
            partial_cmdfull = Trim_spaces(partial_cmdfull)
            ' partial_cmd keeps this tidied text, and it is printed again after the listing in
            ' place of the raw line.
            partial_cmdfull = LTrim(partial_cmdfull)
            partial_cmd = partial_cmdfull
            '----- split the string typed -----
            cmd_typed_split = Split(partial_cmdfull, " ")
            ' Here cmd_typed_split is the class-level array; the Tab handler uses a local one of
            ' the same name.
            cmd_choice = ""
            If UBound(cmd_typed_split) >= 0 Then cmd_choice = cmd_typed_split(0)
            ' And binds tighter than Or, so a single word always enters this branch, even when
            ' Cmd_Fill_Level1 finds no match or several. Longer lines enter it only when their
            ' first word resolves.
            If Cmd_Fill_Level1(cmd_choice) <> "Command Not Found" And Cmd_Fill_Level1(cmd_choice) <> "Ambigiuos Command" Or UBound(cmd_typed_split) = 0 Then
                ' The first word is replaced by its expansion, so later tests compare full names
                ' such as "show" or "run" and not abbreviations. A single word that does not
                ' resolve becomes the returned marker text.
                cmd_typed_split(0) = Cmd_Fill_Level1(cmd_choice)
                ' The banner path is only added in configuration mode, below the top level (banner
                ' not just "[edit]"), and when something was typed.
                If UBound(cmd_typed_split) >= 0 And cmd_banner <> "[edit]" And partial_cmdfull <> "" Then
                    If prompt = "#" Then
                        ' The banner loses its first and last characters and then its first word,
                        ' and what remains in cmd_save is the current path. For example, "[edit
                        ' interfaces]" gives "edit interfaces" and cmd_save becomes "interfaces".
                        cmd_edit1 = Strings.Left(cmd_banner, Len(cmd_banner) - 1)    'remove the # symbol included in banner
                        cmd_edit1 = Strings.Right(cmd_edit1, Len(cmd_edit1) - 1)    'remove the [ from banner
                        cmd_split = Split(cmd_edit1, " ")    'pick up last command to stop program from removing it first - used for set or edit
                        If UBound(cmd_split) > 0 Then    'always be 0 or position before the last element in this array
                            cmd_save = cmd_split(1)
                            For q = 2 To UBound(cmd_split)
                                cmd_save = cmd_save & " " & cmd_split(q)
                            Next q
                        End If
                        '------ Split show remove the hidden edit command above
                        If UBound(cmd_typed_split) >= 0 Then
                            ' With a saved path, the typed words after the first follow the path,
                            ' and the first word is put back in front at the end. At "[edit
                            ' interfaces]", typing "set eth0" is looked up as "set interfaces
                            ' eth0".
                            If cmd_save <> "" Then    'if last command detected in edit show remove last command from detection
                                partial_cmdfull = cmd_save
                                For q = 1 To UBound(cmd_typed_split)
                                    partial_cmdfull = partial_cmdfull & " " & cmd_typed_split(q)
                                Next q
                            Else
                                partial_cmdfull = cmd_typed_split(1)
                                For q = 2 To UBound(cmd_typed_split)
                                    partial_cmdfull = partial_cmdfull & " " & cmd_typed_split(q)
                                Next q
                            End If
                        End If
                        partial_cmdfull = cmd_typed_split(0) & " " & partial_cmdfull
                        cmd_deleted = cmd_typed_split(UBound(cmd_typed_split))
                    End If
                End If
                ' Index 1 is in range because " to " contains a space. The split below is on the
                ' whole word "to", so its parts 0 and 1 surround the first "to" keyword in the text.
                If InStr(partial_cmdfull & " ", " to ") <> 0 Then
                    cmd_edit_split = Split(partial_cmdfull, " ")
                    ' When the second word is "security", the "to" rewrite is skipped, so its "to"
                    ' is looked up as an ordinary word.
                    If cmd_edit_split(1) = "security" Then 'do not process this block of code
                        GoTo no_to_processing
                    End If
                    ' Because a space is appended before splitting on " to ", a trailing "to"
                    ' matches too. Part 0 holds the words before the first "to" and part 1 the
                    ' rest.
                    cmd_typed_split = Split(partial_cmdfull & " ", " to ")
                    cmd_before_to = cmd_typed_split(0)
                    cmd_before_to = Trim(cmd_before_to)
                    partial_cmd_split = Split(cmd_before_to, " ")
                    partial_cmdfull = cmd_typed_split(1)
                    partial_cmdfull = Trim(partial_cmdfull)
                    detectspace = Split(partial_cmdfull, " ")
                    If partial_cmdfull <> "" Then
                        ' The loop starts two below the last index, so the last two words before
                        ' "to" are dropped and the rest go in front of the text after "to". For
                        ' example, "rename a b c to x" becomes "rename a x".
                        For q = UBound(partial_cmd_split) - 2 To 0 Step -1
                            partial_cmdfull = partial_cmd_split(q) & " " & partial_cmdfull
                        Next q
                        partial_cmdfull = partial_cmdfull
                    Else
                        ' An empty remainder means "to" was the last word. The command is cut back
                        ' to the words before it, less the last two, and the flag marks the case
                        ' for the "to" listing further down.
                        detect_newtolast = True
                        partial_cmdfull = partial_cmd_split(0)
                        For q = 1 To UBound(partial_cmd_split) - 2
                            partial_cmdfull = partial_cmdfull & " " & partial_cmd_split(q)
                        Next q
                        partial_cmdfull = partial_cmdfull
                    End If
                End If
no_to_processing:
                ' An empty rebuilt command, such as a bare prompt, is handed to Help_CmdLinePrompt
                ' with no arguments.
                If partial_cmdfull = "" Then 'processes ? from login prompt
                    Help_CmdLinePrompt()
                ElseIf detectfirstspace = detectendspace Then
                    '-------- if the edit command is being used for multi-level editing, find the next available command
                    If cmd_typed_split(0) = "edit" Or cmd_typed_split(0) = "set" Or cmd_typed_split(0) = "top" Or cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Or prompt <> "#" Then
                        ' After a trailing space, the rebuilt command and the tidied line go to
                        ' help_CmdComplete. This covers every command in operational mode and
                        ' these hierarchy commands in configuration mode.
                        help_CmdComplete(partial_cmdfull, partial_cmd)
                    ElseIf cmd_typed_split(0) = "run" And UBound(cmd_typed_split) = 0 Then
                        ' "run" reaches operational commands from configuration mode, so mode is
                        ' "om" only for the lookup and is set back to "cm" right after.
                        mode = "om"
                        Help_CmdLinePrompt()
                        mode = "cm"
                    ElseIf cmd_typed_split(0) = "run" Then
                        mode = "om"
                        ' The leading "run" word is removed before the rest is completed in
                        ' operational mode.
                        partial_cmdfull = Mid(partial_cmdfull, InStr(partial_cmdfull, " ") + 1)
                        partial_cmdfull = LTrim(partial_cmdfull)
                        help_CmdComplete(partial_cmdfull, partial_cmd)
                        mode = "cm"
                    End If
                    ' partial_cmdfull is reset to the tidied line, and the space that trimming
                    ' removed is put back on partial_cmd, so the printed line ends where the user
                    ' left off.
                    partial_cmdfull = partial_cmd
                    partial_cmd = partial_cmd & " "
                Else
                    '-------- if the edit command is being used for multi-level editing, find the next available command [edit] banner 
                    not_first2to_last = True
                    ' Without a trailing space the last word is still unfinished, so
                    ' Help_CmdMiddle lists what it may become; a single word always takes this
                    ' branch.
                    If cmd_typed_split(0) = "edit" Or cmd_typed_split(0) = "set" Or cmd_typed_split(0) = "top" Or cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Or prompt <> "#" Or UBound(cmd_typed_split) = 0 Then
                        Help_CmdMiddle(partial_cmdfull, partial_cmd)
                    ElseIf cmd_typed_split(0) = "run" And UBound(cmd_typed_split) = 0 Then
                        mode = "om"
                        Help_CmdLinePrompt()
                        mode = "cm"
                    ElseIf cmd_typed_split(0) = "run" Then
                        mode = "om"
                        partial_cmdfull = Mid(partial_cmdfull, InStr(partial_cmdfull, " ") + 1)
                        partial_cmdfull = LTrim(partial_cmdfull)
                        help_CmdComplete(partial_cmdfull, partial_cmd)
                        mode = "cm"
                    End If
                End If
                ' An empty cmd_status means the helpers found nothing, so a fixed fallback is
                ' chosen from the first word and the word count. "exit" or "quit" alone offer
                ' "configuration-mode", "load" alone offers "override", and commands that take
                ' nothing more offer "<Carriage Return>". A prefix of "save" standing alone asks
                ' for "<File Name>".
                If cmd_status = "" Then
                    cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "Commands Not Available"
                    If (cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit") And UBound(cmd_typed_split) = 0 Then
                        cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "configuration-mode"
                    ElseIf cmd_typed_split(0) = "load" And UBound(cmd_typed_split) = 0 Then 'added for load override command
                        cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & vbCrLf & "override"
                    ElseIf UBound(cmd_typed_split) >= 0 Then
                        If cmd_typed_split(0) = "commit" Or cmd_typed_split(0) = "delete" Or cmd_typed_split(0) = "rollback" Or cmd_typed_split(0) = "show" Or cmd_typed_split(0) = "up" Or cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit" Then
                            cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
                        ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 0 Then
                            cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<File Name>"
                        ElseIf UBound(cmd_typed_split) > 0 Then
                            ' InStr(whole, word) = 1 checks that the typed word is a prefix, so
                            ' "conf" matches "configuration-mode". Because And binds first, the
                            ' three-word count applies only to "override": "load override" asks
                            ' for a file name, and "load override f" offers a carriage return.
                            If InStr("configuration-mode", cmd_typed_split(1)) = 1 Or InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 2 Then
                                cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
                            ElseIf InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 1 Then
                                cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<File Name>"
                            ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 1 Then
                                cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
                            End If
                        End If
                    End If
                End If
            ElseIf partial_cmdfull = "" Then 'processes ? from login prompt
                Help_CmdLinePrompt()
            Else
                ' If the first word does not resolve and more words follow, no helper is called
                ' and only the same fallback text is shown. The trailing space is still restored
                ' on the printed line.
                If cmd_status = "" Then
                    If detectfirstspace = detectendspace Then
                        partial_cmd = partial_cmd & " "
                    End If
                    cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "Commands Not Available"
                    If (cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit") And UBound(cmd_typed_split) = 0 Then
                        cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "configuration-mode"
                    ElseIf UBound(cmd_typed_split) >= 0 Then
                        If cmd_typed_split(0) = "commit" Or cmd_typed_split(0) = "delete" Or cmd_typed_split(0) = "rollback" Or cmd_typed_split(0) = "show" Or cmd_typed_split(0) = "up" Or cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit" Then
                            cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
                        ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 0 Then
                            cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<File Name>"
                        ElseIf UBound(cmd_typed_split) > 0 Then
                            If InStr("configuration-mode", cmd_typed_split(1)) = 1 Or InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 2 Then
                                cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
                            ElseIf InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 1 Then
                                cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<File Name>"
                            ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 1 Then
                                cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "<Carriage Return>"
                            End If
                        End If
                    End If
                End If
            End If
            ' Only a line ending in "to", typed without a trailing space, reaches this point with
            ' both flags set, and its whole listing becomes just "to".
            If detect_newtolast = True And not_first2to_last = True Then
                cmd_status = "" & Chr(13) & Chr(10) & "Possible completions:" & Chr(13) & Chr(10) & "to"
                detect_newtolast = False
                not_first2to_last = False
            End If

            ' The printed result is the listing, then the banner line if one is set, then the
            ' prompt with the tidied line.
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & cmd_status & Chr(13) & Chr(10) & cli_prompt & partial_cmd
            Else
                txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & cmd_status & Chr(13) & Chr(10) & cmd_banner & Chr(13) & Chr(10) & cli_prompt & partial_cmd
            End If

        End If    'end of IF del_response processing

        ' cmd_status is shared and is read as "nothing found" when empty, so it is cleared before
        ' the next key arrives.
        cmd_status = ""

        not_bkspace = True
        ' The "?" is not put into the box.
        drop_keychar = True

    End Sub
    ''' <summary>
    ''' Handles Tab (9) and space (32): it finds the completion of the last typed word and appends
    ''' only its missing characters, with space also adding a space. An ambiguous word beeps and
    ''' prints the candidates. It returns at once on an empty line, and it rewrites around "to" only
    ''' when at most one word follows it.
    ''' </summary>
    Private Sub procfor_keyascii9and32(ByVal intkey As Integer)

        Dim question_split() As String
        Dim partial_cmd As String
        Dim partial_cmdfull As String
        Dim partial_cmd_split() As String
        Dim detectspace() As String
        Dim cmd_choice As String

        Dim cmd_save As String 'removed command within top edit
        Dim cmd_edit1 As String 'few command lines replaced for initial splitting
        Dim cmd_split() As String
        Dim cmd_edit_split() As String
        Dim cmd_before_to As String
        Dim cmd_after_to As String
        Dim cmd_to_split() As String
        Dim tab_cmd_added As String = ""
        Dim cmd_typed_split() As String
        Dim tab_detection2 As String
        Dim tab_output_cmd_split() As String
        Dim q As Integer
        cmd_save = ""
        ' Extraction works as in the "?" handler, except that the line is trimmed before the
        ' prompt is searched and no trailing-space positions are recorded.
        question_split = Split(console_rtf(), "\par")
        partial_cmd = question_split(UBound(question_split) - 1)
        partial_cmd = partial_cmd.Trim()


        ' The line is first cut from where the prompt starts; Right then drops Len(cli_prompt)
        ' characters from the start.
        If InStr(partial_cmd, cli_prompt) <> 0 Then
            partial_cmd = Mid(partial_cmd, InStr(partial_cmd, cli_prompt))
            partial_cmdfull = Strings.Right(partial_cmd, Len(partial_cmd) - Len(cli_prompt))
        Else
            partial_cmdfull = ""
        End If

        partial_cmdfull = Trim(partial_cmdfull)
        partial_cmdfull = Trim_spaces(partial_cmdfull)
        partial_cmd = partial_cmdfull

        ' On an empty line the method returns without touching the console or setting not_bkspace
        ' and drop_keychar.
        If partial_cmdfull = "" Then
            Exit Sub
        End If
        cmd_typed_split = Split(partial_cmdfull, " ")
        tab_detection2 = ""
        cmd_typed_split = Split(partial_cmdfull, " ")
        cmd_choice = ""
        If UBound(cmd_typed_split) >= 0 Then cmd_choice = cmd_typed_split(0)
        ' Unlike the "?" handler, a single word that does not resolve skips this branch and only
        ' gets Cmd_Fill_Level1's marker below. Here cmd_typed_split(0) also keeps the word as
        ' typed, not its expansion.
        If Cmd_Fill_Level1(cmd_choice) <> "Command Not Found" And Cmd_Fill_Level1(cmd_choice) <> "Ambigiuos Command" Then
            If UBound(cmd_typed_split) >= 0 And cmd_banner <> "[edit]" Then
                If prompt = "#" Then
                    ' As in the "?" handler, the banner path after its first word is put after the
                    ' typed first word, so the lookup sees the full path.
                    cmd_edit1 = Strings.Left(cmd_banner, Len(cmd_banner) - 1)    'remove the # symbol included in banner
                    cmd_edit1 = Strings.Right(cmd_edit1, Len(cmd_edit1) - 1)    'remove the [ from banner
                    cmd_split = Split(cmd_edit1, " ")    'pick up last command to stop program from removing it first - used for set or edit
                    If UBound(cmd_split) > 0 Then    'always be 0 or position before the last element in this array
                        cmd_save = cmd_split(1)
                        For q = 2 To UBound(cmd_split)
                            cmd_save = cmd_save & " " & cmd_split(q)
                        Next q
                    End If
                    '------ Split show removes the hidden edit command above
                    If UBound(cmd_typed_split) >= 0 Then
                        If cmd_save <> "" Then    'if last command detected in edit show remove last command from detection
                            partial_cmdfull = cmd_save
                            For q = 1 To UBound(cmd_typed_split)
                                partial_cmdfull = partial_cmdfull & " " & cmd_typed_split(q)
                            Next q
                            partial_cmdfull = partial_cmdfull
                        Else
                            partial_cmdfull = cmd_typed_split(1)
                            For q = 2 To UBound(cmd_typed_split)
                                partial_cmdfull = partial_cmdfull & " " & cmd_typed_split(q)
                            Next q
                            partial_cmdfull = partial_cmdfull
                        End If
                    End If
                    partial_cmdfull = cmd_typed_split(0) & " " & partial_cmdfull
                End If
            End If
            If InStr(partial_cmdfull & " ", " to ") <> 0 Then
                cmd_edit_split = Split(partial_cmdfull, " ")
                If cmd_edit_split(1) = "security" Then 'do not process this block of code
                    GoTo no_to_processing_tabkey
                End If
                cmd_to_split = Split(partial_cmdfull & " ", " to ")
                cmd_before_to = cmd_to_split(0)
                cmd_before_to = Trim(cmd_before_to)
                partial_cmd_split = Split(cmd_before_to, " ")
                cmd_after_to = cmd_to_split(1)
                cmd_after_to = Trim(cmd_after_to)
                detectspace = Split(cmd_after_to, " ")
                ' The rewrite applies only when at most one word follows "to"; an empty remainder
                ' also gives index 0. The last two words before "to" are then dropped, so "rename
                ' a b c to x" becomes "rename a x".
                If UBound(detectspace) = 0 Then
                    For q = UBound(partial_cmd_split) - 2 To 0 Step -1
                        cmd_after_to = partial_cmd_split(q) & " " & cmd_after_to
                    Next q
                    partial_cmdfull = cmd_after_to
                End If
            End If
no_to_processing_tabkey:
            ' This is the last typed word. It stops completion only when it already equals the
            ' match.
            tab_cmd_added = cmd_typed_split(UBound(cmd_typed_split))
            ' mode follows the prompt: "#" gives configuration mode "cm" and anything else gives
            ' "om", and command_complete runs in that mode.
            If prompt = "#" Then
                mode = "cm"
            Else
                mode = "om"
            End If
            Dim level1_found As Boolean = False
            ' The first word must match an entry in top_levelcmds exactly, ignoring case, so an
            ' abbreviation such as "sh" does not count here.
            For q = 0 To UBound(top_levelcmds)
                If StrComp(cmd_typed_split(0), top_levelcmds(q), CompareMethod.Text) = 0 Then
                    level1_found = True
                    Exit For
                End If
            Next
            ' tab_detection2 is always empty at this point, so only the bracketed condition
            ' decides. command_complete's result is used below as the finished last word, unless
            ' it is a marker such as "Command Not Found".
            If tab_detection2 = "" And (level1_found = True Or prompt <> "#" Or UBound(cmd_typed_split) = 0) Then
                tab_detection2 = command_complete(partial_cmdfull, partial_cmd)
            ElseIf (cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit" Or cmd_typed_split(0) = "load") And UBound(cmd_typed_split) = 1 Then
                ' For "exit", "quit" or "load" followed by exactly one word, that word is
                ' completed here if it is a prefix of "configuration-mode" or "override".
                If InStr("configuration-mode", cmd_typed_split(1)) = 1 Then
                    tab_detection2 = "configuration-mode"
                ElseIf InStr("override", cmd_typed_split(1)) = 1 Then
                    tab_detection2 = "override"
                Else
                    tab_detection2 = "Command Not Found"
                End If
            Else
                tab_detection2 = "Command Not Found"
            End If
        Else
            ' The first word did not resolve, so tab_detection2 gets Cmd_Fill_Level1's marker. Of
            ' the markers, only the ambiguous one produces output below.
            If cmd_status = "" Then
                If tab_detection2 = "" Then
                    tab_detection2 = Cmd_Fill_Level1(cmd_choice)
                End If
            End If
        End If
        Dim temp_length As Integer
        If intkey = 9 Then  'tab
            ' Text is written only when a real word came back that differs from the last typed
            ' word; an exact match, an empty result or any marker leaves the console unchanged.
            If tab_detection2 <> "Command Not Found" And tab_detection2 <> "Ambigiuos Command" And tab_detection2 <> "Identifier" And tab_cmd_added <> tab_detection2 And tab_detection2 <> "" Then
                tab_output_cmd_split = Split(partial_cmd, " ")
                tab_cmd_added = tab_output_cmd_split(UBound(tab_output_cmd_split))
                ' Only the untyped tail of the match is appended, which assumes the typed word is
                ' a prefix of it. For example, typing "sh" with the match "show" appends "ow".
                tab_detection2 = Strings.Right(tab_detection2, Len(tab_detection2) - Len(tab_cmd_added))
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                ' The tail is appended to the raw text, so the user's own spacing is kept even
                ' though the lookup used the tidied line.
                txtconsole.SelectedText = txtconsole.Text & tab_detection2
                not_bkspace = True
                ' The Tab is not put into the box; the queued End runs after this handler.
                drop_keychar = True
                SendKeys.Send("{END}")
            End If
        ElseIf intkey = 32 Then 'space
            If tab_detection2 <> "Command Not Found" And tab_detection2 <> "Ambigiuos Command" And tab_detection2 <> "Identifier" And tab_cmd_added <> tab_detection2 And tab_detection2 <> "" Then
                tab_output_cmd_split = Split(partial_cmd, " ")
                tab_cmd_added = tab_output_cmd_split(UBound(tab_output_cmd_split))
                temp_length = Len(tab_cmd_added)
                ' A typed word longer than the match would give Right a negative length, so in
                ' that case the whole match is appended and not cut.
                If temp_length > Len(tab_detection2) Then
                Else
                    tab_detection2 = Strings.Right(tab_detection2, Len(tab_detection2) - Len(tab_cmd_added))
                End If
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                ' A space follows the completed word, so the next word can be typed straight away.
                txtconsole.SelectedText = txtconsole.Text & tab_detection2 & " "
            End If
        End If

        ' For an ambiguous word, Beep is called 500 times. Help_CmdMiddle then fills cmd_status
        ' with the candidates, which are printed under an "Ambigiuos Command" line, followed by
        ' the banner if set and the prompt with the tidied line.
        If tab_detection2 = "Ambigiuos Command" Then
            For q = 1 To 500
                Beep()
            Next q
            ' cmd_status is cleared first, so nothing left over is printed with the candidates.
            cmd_status = ""
            Help_CmdMiddle(partial_cmdfull, partial_cmd)
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Ambigiuos Command" & cmd_status & Chr(13) & Chr(10) & cli_prompt & partial_cmd
            Else
                txtconsole.SelectedText = txtconsole.Text & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Ambigiuos Command" & cmd_status & Chr(13) & Chr(10) & cmd_banner & Chr(13) & Chr(10) & cli_prompt & partial_cmd
            End If
            not_bkspace = True
            drop_keychar = True
            ' End is queued so the caret lands after the printed line. cmd_status is then cleared
            ' so the next key starts with an empty listing.
            SendKeys.Send("{END}")
            cmd_status = ""
        End If
    End Sub

End Class
