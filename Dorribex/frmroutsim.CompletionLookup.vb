Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ' Set by a key handler that has dealt with the typed character, so the box does not put it in.
    Private drop_keychar As Boolean

    ''' <summary>
    ''' The console text laid out as the key handlers read txtconsole.Rtf: each line closed by
    ''' \par, then the closing brace. Mono's RichTextBox leaves the last \par out of its Rtf once
    ''' a selection has been replaced.
    ''' </summary>
    Private Function console_rtf() As String
        Return Replace(txtconsole.Text, vbLf, "\par") & "\par}"
    End Function

    ''' <summary>
    ''' Completes the first typed word: a configuration verb at the "#" prompt, an operational
    ''' command of the device otherwise. Returns it, "Command Not Found" or "Ambigiuos Command".
    ''' </summary>
    Private Function Cmd_Fill_Level1(ByVal cmd_typed As String) As String
        Dim rows As OleDbDataReader = firstlevel_rows(cmd_typed)
        Dim count As Integer = 0
        Cmd_Fill_Level1 = "Command Not Found"
        While rows.Read()
            count = count + 1
            Cmd_Fill_Level1 = rows("command")
        End While
        rows.Close()
        If count >= 2 Then Cmd_Fill_Level1 = "Ambigiuos Command"
    End Function

    ''' <summary>True when some first-level command of the prompt's mode starts with the word.</summary>
    Private Function procto_fillfirstlevelcommand(ByVal cmd_typed As String) As Boolean
        Dim rows As OleDbDataReader = firstlevel_rows(cmd_typed)
        procto_fillfirstlevelcommand = rows.Read()
        rows.Close()
    End Function

    Private Function firstlevel_rows(ByVal cmd_typed As String) As OleDbDataReader
        If prompt = "#" Then Return build_command("SELECT * From configmode_cmds1 WHERE command like ?", cmd_typed & "%").ExecuteReader()
        Return build_command("SELECT * From commands1 WHERE command like ? and commandmode = 'om' and ref = ?", cmd_typed & "%", dev_used_ind).ExecuteReader()
    End Function

    ''' <summary>
    ''' The commandsN rows under the row matched at level N-1, cmdindex(N-2), whose command is like
    ''' pattern. cmd_index is unique in each table, so the parent's index alone fixes the path.
    ''' </summary>
    Private Function level_rows(ByVal n As Integer, ByVal pattern As String) As OleDbDataReader
        Return build_command("SELECT * From commands" & n & " WHERE command like ? and ref = ?", pattern, cmdindex(n - 2)).ExecuteReader()
    End Function

    ''' <summary>
    ''' Tab completion of the last typed word, word n (as check_nextcommandin_tenthlevel): the one
    ''' keyword it starts (none for a leaf statement under edit), "Ambigiuos Command", "Identifier"
    ''' when a placeholder accepts it, else "Command Not Found".
    ''' </summary>
    Private Function nextcommandin_level(ByVal n As Integer) As String
        Dim rows As OleDbDataReader = level_rows(n, cmd_typed_split(n - 1) & "%")
        Dim count As Integer = 0
        nextcommandin_level = "Command Not Found"
        While rows.Read()
            count = count + 1
            If rows("leaf_stmt") = False Or cmd_edit <> "edit" Then nextcommandin_level = rows("command")
        End While
        rows.Close()
        If count >= 2 Then Return "Ambigiuos Command"
        If count = 1 Then Return nextcommandin_level
        rows = level_rows(n, "<%")
        While rows.Read()
            If identfier_syntax_validate(rows("command"), cmd_typed_split(n - 1)) Then
                nextcommandin_level = "Identifier"
                Exit While
            End If
        End While
        rows.Close()
    End Function

    ''' <summary>
    ''' Word n typed in full with more after it (as check_commandin_seventhlevel): a unique keyword
    ''' is kept in commands/cmdindex(n-1) and the next word is looked at; none goes to the
    ''' placeholders; several leave "Ambigiuos Command" in cmd_status.
    ''' </summary>
    Private Function commandin_level(ByVal n As Integer) As String
        Dim rows As OleDbDataReader = level_rows(n, cmd_typed_split(n - 1) & "%")
        Dim count As Integer = 0
        Dim command As String = ""
        Dim index As Integer
        Dim nextlevel As Boolean
        While rows.Read()
            count = count + 1
            command = rows("command")
            index = rows("cmd_index")
            nextlevel = rows("nextlevel")
        End While
        rows.Close()
        If count = 0 Then
            cmd_status = "Command Not Found"
            Return If(n = 6, anglebrac_checkfor_sixthlevel(), anglebrac_level(n))
        ElseIf count >= 2 Then
            cmd_status = "Ambigiuos Command"
            Return "Command Not Found"
        End If
        cmd_status = ""
        commands(n - 1) = command
        cmdindex(n - 1) = index
        Return level_below(n, nextlevel, "Command Not Found")
    End Function

    ''' <summary>
    ''' Word n matched no keyword: the first placeholder that accepts it stands for it (as
    ''' anglebrac_checkfor_ninethlevel). Nothing when none does.
    ''' </summary>
    Private Function anglebrac_level(ByVal n As Integer) As String
        Dim rows As OleDbDataReader = level_rows(n, "<%")
        While rows.Read()
            If identfier_syntax_validate(rows("command"), cmd_typed_split(n - 1)) Then
                cmdindex(n - 1) = rows(0)
                If rows("nextlevel") = True And cmd_typed_words >= n Then cmd_status = "Command Not Found"
                anglebrac_level = level_below(n, rows("nextlevel"), Nothing)
                Exit While
            End If
        End While
        rows.Close()
    End Function

    ''' <summary>
    ''' Below the row of word n: the next word is matched in full when more words follow and
    ''' completed when it is the last; otherwise result. commands13 is the deepest table.
    ''' </summary>
    Private Function level_below(ByVal n As Integer, ByVal nextlevel As Boolean, ByVal result As String) As String
        If nextlevel = False Or n = 13 Then
            Return result
        ElseIf cmd_typed_words >= n Then
            Select Case n + 1
                Case 7 : Return check_commandin_seventhlevel()
                Case 11 : Return check_commandin_eleventhlevel()
                Case 12 : Return check_commandin_twelvethlevel()
                Case Else : Return commandin_level(n + 1)
            End Select
        ElseIf cmd_typed_words = n - 1 Then
            Return If(n = 6, check_nextcommandin_seventhlevel(), nextcommandin_level(n + 1))
        End If
        Return result
    End Function

    Private Function check_commandin_thirdlevel() As String
        Return commandin_level(3)
    End Function

    Private Function check_commandin_thirteenthlevel() As String
        Return commandin_level(13)
    End Function

    Private Function anglebrac_checkfor_tenthlevel() As String
        Return anglebrac_level(10)
    End Function

    Private Function anglebrac_checkfor_eleventhlevel() As String
        Return anglebrac_level(11)
    End Function

    Private Function check_nextcommandin_eleventhlevel() As String
        Return nextcommandin_level(11)
    End Function

    Private Function check_nextcommandin_twelvethlevel() As String
        Return nextcommandin_level(12)
    End Function

    Private Function check_nextcommandin_thirteenthlevel() As String
        Return nextcommandin_level(13)
    End Function

    ''' <summary>
    ''' commit, only as a bare word: the working tables and configuration become the committed ones,
    ''' the committed ones are kept for rollback, and leaving configuration mode no longer warns.
    ''' </summary>
    Public Sub commit_check(ByVal cmd_typed As String)
        If UBound(Split(cmd_typed, " ")) > 0 Then
            cmd_status = "Command not found"
        Else
            pcipv4_commit_check()
            blnCommited = True
            config_modified = False
            cmd_status = "commit complete"
        End If
    End Sub
End Class
