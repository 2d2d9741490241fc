' Gives context help for a command typed at the ninth to twelfth words, using the commands1 to
' commands13 tables, where each row's ref points at the cmd_index of its parent one level up. Each
' level method matches the current word as a prefix under the parent path already fixed in
' cmdindex. It then either descends to the next level, lists the children, or appends "carriage
' return" to the shared cmd_help field. The commands, cmdindex and cmd_typed_split fields carry
' state between levels, so each level must run only after the levels before it have filled
' cmdindex. When no prefix matches, a fallback tries the "<...>" placeholder rows.
Imports System.Data.OleDb
Imports System.Management

Partial Public Class frmroutsim
  Inherits System.Windows.Forms.Form

#Region "commands that have completion of commands and instant help  between the 9th and 16th levels"

#Region "help completion for commands of nineth level of hierarchy"
  ''' <summary>
  ''' Resolves word 9 of the typed command against commands9 and either recurses into the tenth
  ''' level or appends help to cmd_help. It needs cmd_typed_split to have an element at index 9 and
  ''' cmdindex(1) to cmdindex(8) to be set by the earlier levels. The leaf_stmt argument describes
  ''' the level-8 entry.
  ''' </summary>
  Private Sub check_help_commandinninethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
    Dim count As Integer
    ' The trailing % makes a prefix match, so an abbreviated word can select its command. For
    ' example, "sh" matches both "show" and "shutdown".
    Dim cmdname As String = cmd_typed_split(9) & "%"
    Dim query2 As String = ""
    Dim cmd2 As OleDbCommand
    Dim drline2 As OleDbDataReader
    Dim help_sptline As String = ""
    ' In edit mode, help stops when the parent entry is a leaf statement.
    If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
      ' The nested IN clauses limit the candidates to children of the exact path picked at levels
      ' 1 to 8. Only the typed word is passed as a parameter.
      query2 = "SELECT * From commands9 WHERE commands9.command like ?" & _
      " and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like " & "'" & cmdindex(8) & "'" & _
       " and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like " & "'" & cmdindex(7) & "'" & _
      " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & _
    " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & _
 "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & _
 " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like " & "'" & cmdindex(3) & "'" & _
 " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & _
   " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "')))))))) "
      cmd2 = New OleDbCommand(query2, con)
      cmd2.Parameters.AddWithValue("@command", cmdname)
      drline2 = cmd2.ExecuteReader()
      ' The reader is forward-only, so the matches are counted in one pass and the query is run
      ' again below to read the single row.
      While (drline2.Read)
        count = count + 1
      End While
      drline2.Close()
      ' With no prefix match, the word may fill a placeholder such as an identifier, so the "<"
      ' rows are tried instead.
      If count = 0 Then
        anglebrac_checkfor_helpcmdinninethlevel(cmd_typed)
      ElseIf count >= 2 Then
        Exit Sub
      ElseIf count = 1 Then
        ' This runs the same query again, because the first reader has been used up and closed.
        cmd2 = New OleDbCommand(query2, con)
        cmd2.Parameters.AddWithValue("@command", cmdname)
        drline2 = cmd2.ExecuteReader()
        drline2.Read()
        ' The commands array is one behind cmdindex, so the level-9 word goes in commands(8) and
        ' its index goes in cmdindex(9).
        commands(8) = drline2("command")
        cmdindex(9) = drline2("cmd_index")
        ' UBound above 9 means more words follow, so the match must have children for the tenth
        ' level to resolve them.
        If drline2("nextlevel") = True And UBound(cmd_typed_split) > 9 Then
          cmdindex(9) = drline2("cmd_index")
          leaf_stmt = drline2("leaf_stmt")
          check_help_commandintenthlevel(cmd_typed, leaf_stmt)
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) = 9 Then
          cmd_help = cmd_help & vbNewLine & "carriage return"
          cmd_help = cmd_help & help_sptline
        ElseIf drline2("nextlevel") = True And UBound(cmd_typed_split) = 9 Then
          leaf_stmt = drline2("leaf_stmt")
          Dim nxtcmdhrchy As Boolean = drline2("nextcmd_same_hierarchy")
          cmd_help = check_nextlevelhelpcommand_forninethlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) > 9 Then
        End If
        ' When the matched entry has no children but more words follow, no help is added.
        drline2.Close()
      End If
    End If
  End Sub
  ''' <summary>
  ''' Fallback for word 9 when no command name matches. It scans the placeholder rows under the
  ''' current path and accepts the first one whose syntax check passes for the typed word.
  ''' </summary>
  Private Sub anglebrac_checkfor_helpcmdinninethlevel(ByVal cmd_typed As String)
    Dim cmd2 As OleDbCommand
    Dim drline2 As OleDbDataReader
    ' The LIKE pattern "<%" selects only rows whose command text starts with "<", which are the
    ' placeholder entries.
    Dim cmdname As String = "<%"
    Dim hrchy As String
    Dim chk_cmd As String
    Dim chk As Boolean
    Dim nxt_hrchy As Boolean
    Dim help_sptline As String = ""
    cmd2 = New OleDbCommand("SELECT * From commands9 WHERE " & _
                            "commands9.command like " & "'" & cmdname & "'" & _
                            " and ref in " & _
                            "(SELECT cmd_index From commands8 WHERE commands8.cmd_index like " & "'" & cmdindex(8) & "'" & _
                             " and ref in " & _
                "( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like " & "'" & cmdindex(7) & "'" & _
                " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & _
                " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & _
                "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & _
                " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like " & "'" & cmdindex(3) & "'" & _
                " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & _
                " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "')))))))) ", con)
    drline2 = cmd2.ExecuteReader()
    While (drline2.Read)
      hrchy = drline2("command")
      chk_cmd = cmd_typed_split(9)
      ' identfier_syntax_validate decides whether the typed word fits the placeholder's pattern.
      ' Rows that fail are skipped.
      If identfier_syntax_validate(hrchy, chk_cmd) = True Then
        ' The user's actual word is stored here, not the placeholder text.
        commands(8) = cmd_typed_split(9)
        ' A placeholder with no children cannot take more words, so the scan stops with nothing
        ' added.
        If drline2("nextlevel") = False And UBound(cmd_typed_split) >= 10 Then
          Exit While
        ElseIf drline2("nextlevel") = True And UBound(cmd_typed_split) = 9 Then
          cmdindex(9) = drline2("cmd_index")
          chk = drline2("leaf_stmt")
          nxt_hrchy = drline2("nextcmd_same_hierarchy")
          cmd_help = check_nextlevelhelpcommand_forninethlevel(cmd_typed, chk, nxt_hrchy)
          Exit While
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) = 9 Then
          cmd_help = cmd_help & vbNewLine & "carriage return"
          cmd_help = cmd_help & help_sptline
          Exit While
        ElseIf drline2("nextlevel") = True Then
          cmdindex(9) = drline2("cmd_index")
          chk = drline2("leaf_stmt")
          ' This branch has no Exit While, so the scan keeps testing the later placeholder rows
          ' after the tenth level returns.
          check_help_commandintenthlevel(cmd_typed, chk)
        End If
      End If
    End While
    drline2.Close()
  End Sub
  ''' <summary>
  ''' Appends the level-10 children of cmdindex(9) to cmd_help as one line each. Each line holds the
  ''' name, padded to column 40, then the description. The same string is also returned.
  ''' </summary>
  Private Function check_nextlevelhelpcommand_forninethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
    Dim cmd As OleDbCommand
    Dim drline As OleDbDataReader
    Dim help_sptline As String = ""
    ' The whole table is read in name order and filtered in code by ref, so the listing comes out
    ' alphabetical.
    cmd = New OleDbCommand("SELECT * From commands10 order by commands10.command ", con)
    drline = cmd.ExecuteReader()
    ' In edit mode, a non-leaf parent with nxtcmdhrchy false may end here, so "carriage return"
    ' comes before the children. The check also needs the typed text to contain a space, meaning
    ' more than one word.
    If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
      cmd_help = cmd_help & vbNewLine & "carriage return"
      cmd_help = cmd_help & help_sptline
    End If
    While (drline.Read)
      ' Only children of the resolved level-9 entry are shown. In edit mode, children flagged as
      ' leaf statements are hidden.
      If drline("ref") = cmdindex(9) And (drline("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then
        ' An "end_cmd" row marks that the command may end at this point, and it is shown as
        ' "carriage return".
        If drline("command") = "end_cmd" Then
          cmd_help = cmd_help & vbNewLine & "carriage return"
        Else
          cmd_help = cmd_help & vbNewLine & drline("command")
        End If
        ' The padding is 40 minus the length of the stored name. For example, "interface" has 9
        ' characters and gets 31 spaces. For "end_cmd" the padding is computed from its 7
        ' characters, not from the displayed text. A name over 40 characters makes the count
        ' negative, and Space throws an exception for that.
        cmd_help = cmd_help & Space(40 - Len(drline("command"))) & drline("command_desc")
      End If
    End While
    drline.Close()
    ' Callers that assign this result to cmd_help store the same text that was already appended
    ' above.
    Return cmd_help
  End Function
#End Region

#Region "help completion for commands in the tenth level of hierarchy "
  ''' <summary>
  ''' This is the same procedure as the ninth level, one step deeper. It resolves word 10 against
  ''' commands10 and requires cmdindex(1) to cmdindex(9) to be set.
  ''' </summary>
  Private Sub check_help_commandintenthlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
    Dim count As Integer
    Dim cmdname As String = cmd_typed_split(10) & "%"
    Dim query2 As String = ""
    Dim cmd2 As OleDbCommand
    Dim drline2 As OleDbDataReader
    Dim help_sptline As String = ""
    If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
      ' The path check now includes level 9, so a level-10 name is matched only under the level-9
      ' entry chosen earlier.
      query2 = "SELECT * From commands10 WHERE commands10.command like ?" & _
      " and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like " & "'" & cmdindex(9) & "'" & _
      " and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like " & "'" & cmdindex(8) & "'" & _
       " and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like " & "'" & cmdindex(7) & "'" & _
      " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & _
    " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & _
 "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & _
 " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like " & "'" & cmdindex(3) & "'" & _
 " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & _
   " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "'))))))))) "
      cmd2 = New OleDbCommand(query2, con)
      cmd2.Parameters.AddWithValue("@command", cmdname)
      drline2 = cmd2.ExecuteReader()
      While (drline2.Read)
        count = count + 1
      End While
      drline2.Close()
      ' No match by name means the placeholder rows for level 10 are tried.
      If count = 0 Then
        anglebrac_checkfor_helpcmdintenthlevel(cmd_typed)
      ElseIf count >= 2 Then
        Exit Sub
      ElseIf count = 1 Then
        cmd2 = New OleDbCommand(query2, con)
        cmd2.Parameters.AddWithValue("@command", cmdname)
        drline2 = cmd2.ExecuteReader()
        drline2.Read()
        ' Following the one-behind layout, the word goes in commands(9) and its index in
        ' cmdindex(10).
        commands(9) = drline2("command")
        cmdindex(10) = drline2("cmd_index")
        If drline2("nextlevel") = True And UBound(cmd_typed_split) > 10 Then
          cmdindex(10) = drline2("cmd_index")
          leaf_stmt = drline2("leaf_stmt")
          ' More words follow a level-10 entry that has children, so resolution continues at level
          ' 11.
          check_help_commandineleventhlevel(cmd_typed, leaf_stmt)
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) = 10 Then
          cmd_help = cmd_help & vbNewLine & "carriage return"
          cmd_help = cmd_help & help_sptline
        ElseIf drline2("nextlevel") = True And UBound(cmd_typed_split) = 10 Then
          leaf_stmt = drline2("leaf_stmt")
          Dim nxtcmdhrchy As Boolean = drline2("nextcmd_same_hierarchy")
          ' The last word has children, so its level-11 children become the help text.
          cmd_help = check_nextlevelhelpcommand_fortenthlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) > 10 Then
        End If
        drline2.Close()
      End If
    End If
  End Sub
#End Region

#Region "help completion for commands in the eleventh level of hierarchy "
  ''' <summary>
  ''' Resolves word 11 against commands11 under the path in cmdindex(1) to cmdindex(10). Its
  ''' branching is the same as the levels above.
  ''' </summary>
  Private Sub check_help_commandineleventhlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
    Dim count As Integer
    Dim cmdname As String = cmd_typed_split(11) & "%"
    Dim query2 As String = ""
    Dim cmd2 As OleDbCommand
    Dim drline2 As OleDbDataReader
    Dim help_sptline As String = ""
    Dim nxtcmdhrchy As Boolean
    Dim crrg_ret As String = ""
    If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
      ' One more nested IN clause, for commands10, fixes the level-10 parent.
      query2 = "SELECT * From commands11 WHERE commands11.command like ?" & _
      " and ref in (Select commands10.cmd_index from commands10 where commands10.cmd_index like " & "'" & cmdindex(10) & "'" & _
      " and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like " & "'" & cmdindex(9) & "'" & _
      " and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like " & "'" & cmdindex(8) & "'" & _
       " and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like " & "'" & cmdindex(7) & "'" & _
      " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & _
    " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & _
 "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & _
 " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like " & "'" & cmdindex(3) & "'" & _
 " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & _
   " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "')))))))))) "
      cmd2 = New OleDbCommand(query2, con)
      cmd2.Parameters.AddWithValue("@command", cmdname)
      drline2 = cmd2.ExecuteReader()
      While (drline2.Read)
        count = count + 1
      End While
      drline2.Close()
      ' Ambiguity and placeholder handling follow the same rules as the other levels.
      If count = 0 Then
        anglebrac_checkfor_helpcmdineleventhlevel(cmd_typed)
      ElseIf count >= 2 Then
        Exit Sub
      ElseIf count = 1 Then
        cmd2 = New OleDbCommand(query2, con)
        cmd2.Parameters.AddWithValue("@command", cmdname)
        drline2 = cmd2.ExecuteReader()
        drline2.Read()
        ' Word 11 goes in commands(10), and its index goes in cmdindex(11) for the level-12 path
        ' check.
        commands(10) = drline2("command")
        cmdindex(11) = drline2("cmd_index")
        If drline2("nextlevel") = True And UBound(cmd_typed_split) > 11 Then
          cmdindex(11) = drline2("cmd_index")
          leaf_stmt = drline2("leaf_stmt")
          check_help_commandintwelvethlevel(cmd_typed, leaf_stmt)
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) = 11 Then
          cmd_help = cmd_help & vbNewLine & "carriage return"
          cmd_help = cmd_help & help_sptline
        ElseIf drline2("nextlevel") = True And UBound(cmd_typed_split) = 11 Then
          leaf_stmt = drline2("leaf_stmt")
          nxtcmdhrchy = drline2("nextcmd_same_hierarchy")
          ' The listing result is kept in crrg_ret rather than assigned to cmd_help.
          crrg_ret = check_nextlevelhelpcommand_foreleventhlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) > 11 Then
        End If
        drline2.Close()
      End If
    End If
  End Sub
#End Region

#Region "help completion for commands in the twelveth level of hierarchy "
  ''' <summary>
  ''' Resolves word 12 against commands12 under the path in cmdindex(1) to cmdindex(11). It then
  ''' descends to level 13, completes the command, or lists the level-13 children.
  ''' </summary>
  Private Sub check_help_commandintwelvethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
    Dim count As Integer
    Dim cmdname As String = cmd_typed_split(12) & "%"
    Dim query2 As String = ""
    Dim cmd2 As OleDbCommand
    Dim drline2 As OleDbDataReader
    Dim help_sptline As String = ""
    Dim nxtcmdhrchy As Boolean
    Dim crrg_ret As String = ""
    If leaf_stmt = False Or cmd_typed_split(0) <> "edit" Then
      ' This is the deepest path check in this file, with eleven nested parent conditions.
      query2 = "SELECT * From commands12 WHERE commands12.command like ?" & _
               " and ref in (Select commands11.cmd_index from commands11 where commands11.cmd_index like " & "'" & cmdindex(11) & "'" & _
               " and ref in (Select commands10.cmd_index from commands10 where commands10.cmd_index like " & "'" & cmdindex(10) & "'" & _
               " and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like " & "'" & cmdindex(9) & "'" & _
               " and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like " & "'" & cmdindex(8) & "'" & _
               " and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like " & "'" & cmdindex(7) & "'" & _
               " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like " & "'" & cmdindex(6) & "'" & _
               " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like " & "'" & cmdindex(5) & "'" & _
               "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like " & "'" & cmdindex(4) & "'" & _
               " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like " & "'" & cmdindex(3) & "'" & _
               " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like " & "'" & cmdindex(2) & "'" & _
               " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like " & "'" & cmdindex(1) & "'))))))))))) "

      cmd2 = New OleDbCommand(query2, con)
      cmd2.Parameters.AddWithValue("@command", cmdname)
      drline2 = cmd2.ExecuteReader()
      While (drline2.Read)
        count = count + 1
      End While
      drline2.Close()
      If count = 0 Then
        anglebrac_checkfor_helpcmdintwelvethlevel(cmd_typed)
      ElseIf count >= 2 Then
        Exit Sub
      ElseIf count = 1 Then
        cmd2 = New OleDbCommand(query2, con)
        cmd2.Parameters.AddWithValue("@command", cmdname)
        drline2 = cmd2.ExecuteReader()
        drline2.Read()
        ' Word 12 goes in commands(11), and its index goes in cmdindex(12), which
        ' check_nextlevelhelpcommand_fortwelvethlevel uses to filter the children.
        commands(11) = drline2("command")
        cmdindex(12) = drline2("cmd_index")
        If drline2("nextlevel") = True And UBound(cmd_typed_split) > 12 Then
          cmdindex(12) = drline2("cmd_index")
          leaf_stmt = drline2("leaf_stmt")
          ' More words follow a level-12 entry with children, so resolution continues at level 13.
          check_help_commandinthirteenthlevel(cmd_typed, leaf_stmt)
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) = 12 Then
          cmd_help = cmd_help & vbNewLine & "carriage return"
          cmd_help = cmd_help & help_sptline
        ElseIf drline2("nextlevel") = True And UBound(cmd_typed_split) = 12 Then
          leaf_stmt = drline2("leaf_stmt")
          nxtcmdhrchy = drline2("nextcmd_same_hierarchy")
          ' The called function appends straight to cmd_help, so the help text is there even
          ' though its return value lands in crrg_ret.
          crrg_ret = check_nextlevelhelpcommand_fortwelvethlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)
        ElseIf drline2("nextlevel") = False And UBound(cmd_typed_split) > 12 Then
        End If
        drline2.Close()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Lists the level-13 children of cmdindex(12) into cmd_help, using the same layout and edit-mode
  ''' rules as the ninth-level listing.
  ''' </summary>
  Private Function check_nextlevelhelpcommand_fortwelvethlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean, ByVal nxtcmdhrchy As Boolean) As String
    Dim cmd As OleDbCommand
    Dim drline As OleDbDataReader
    Dim help_sptline As String = ""
    ' The whole commands13 table is read in name order, and the parent filter is applied per row
    ' below.
    cmd = New OleDbCommand("SELECT * From commands13 order by commands13.command ", con)
    drline = cmd.ExecuteReader()
    If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
      cmd_help = cmd_help & vbNewLine & "carriage return"
      cmd_help = cmd_help & help_sptline
    End If
    While (drline.Read)
      ' Rows are kept only when their ref equals the resolved level-12 index. In edit mode,
      ' leaf-statement children are left out.
      If drline("ref") = cmdindex(12) And (drline("leaf_stmt") = False Or cmd_typed_split(0) <> "edit") Then

        If drline("command") = "end_cmd" Then
          cmd_help = cmd_help & vbNewLine & "carriage return"
        Else
          cmd_help = cmd_help & vbNewLine & drline("command")
        End If
        ' The description starts after padding up to 40 characters. For example, a 12-character
        ' name gets 28 spaces.
        cmd_help = cmd_help & Space(40 - Len(drline("command"))) & drline("command_desc")
      End If
    End While
    drline.Close()
    Return cmd_help
  End Function
#End Region

#End Region
End Class
