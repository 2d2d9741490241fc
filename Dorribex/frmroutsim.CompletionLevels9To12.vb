' Resolves the ninth through twelfth words of a typed command line against the per-level tables
' commands9 to commands12 over the OleDb connection con, with each level handing off to the next.
' Each level query keeps only children of the path already resolved, by nesting ref/cmd_index
' subqueries over cmdindex(0) up to the previous level, so those entries must be filled before a
' level runs. A typed word is matched as a prefix. A unique hit stores its text and index in
' commands and cmdindex and goes deeper, several hits set cmd_status, and no hit falls back to
' rows whose command starts with "<", tested by identfier_syntax_validate. When cmd_typed_words
' equals the index of the word just matched and the row has children, a check_nextcommandin
' function looks one level ahead, and its string passes back up unchanged through every caller.
Imports Microsoft.Win32
Imports System.Array

Partial Public Class frmroutsim
    Inherits Form

#Region "Configuration LeafNode Command Check"

  ''' <summary>
  ''' Matches cmd_typed_split(8) in commands9 under the path cmdindex(0) to cmdindex(7). The result
  ''' is whatever the deeper check returned, or "Command Not Found" when none ran. Ambiguity is
  ''' reported only through cmd_status, because temp keeps its initial text in that branch.
  ''' </summary>
  Private Function check_commandin_ninethlevel() As String
    Dim temp As String
    ' Appending % makes the LIKE a prefix match, so a typed "sh" becomes "sh%" and matches every
    ' sibling whose command starts with sh.
    Dim cmd_edit As String = cmd_typed_split(8) + "%"
    temp = "Command Not Found"
    ' Only the typed word is bound through the ? parameter, and the stored indices are spliced
    ' into the text. Each nested subquery keeps a row only if its ref points at the row chosen one
    ' level up, so a commands9 row qualifies only when its whole ancestry equals cmdindex(7) down
    ' to cmdindex(0).
    Dim qr As String = "SELECT * From commands9 WHERE commands9.command like ? and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))))"
    Dim sql_cmd = New OleDb.OleDbCommand(qr, con)
    ' OleDb binds parameters by position, so the "?" name is not used for lookup; this value fills
    ' the single placeholder in qr.
    sql_cmd.Parameters.AddWithValue("?", cmd_edit)
    Dim search_cmd_reader As OleDb.OleDbDataReader = sql_cmd.ExecuteReader()
    Dim msb_len As Integer = 0
    ' This pass only counts the candidates, and a count of 0, 1, or 2 and more picks the branch
    ' below.
    While (search_cmd_reader.Read <> 0)
      msb_len += 1
    End While
    search_cmd_reader.Close()

    ' With no prefix match, placeholder rows (commands starting with <) may still accept the typed
    ' word as a value.
    If msb_len = 0 Then
      cmd_status = "Command Not Found"
      temp = anglebrac_checkfor_ninethlevel()
    ElseIf msb_len >= 2 Then
      cmd_status = "Ambigiuos Command"
    Else
      If (msb_len = 1) Then
        ' A data reader is forward-only and the counting pass read it to the end, so the same
        ' query is run again to fetch the single row.
        sql_cmd = New OleDb.OleDbCommand(qr, con)
        sql_cmd.Parameters.AddWithValue("?", cmd_edit)
        search_cmd_reader = sql_cmd.ExecuteReader()
        search_cmd_reader.Read()
        ' cmdindex(8) becomes the parent filter in every commands10 query made further down.
        commands(8) = search_cmd_reader("command")
        cmdindex(8) = search_cmd_reader("cmd_index")
        ' Example: with nextlevel True and cmd_typed_words = 9, resolution continues with
        ' cmd_typed_split(9). With exactly 8 the lookahead runs instead. With nextlevel False
        ' nothing more is checked and temp stays "Command Not Found".
        If search_cmd_reader("nextlevel") = True And cmd_typed_words >= 9 Then
          temp = "Command Not Found"
          temp = check_commandin_tenthlevel()
        ElseIf search_cmd_reader("nextlevel") = False And cmd_typed_words >= 8 Then
        ElseIf search_cmd_reader("nextlevel") = True And cmd_typed_words = 8 Then
          temp = check_nextcommandin_tenthlevel()
        End If
        search_cmd_reader.Close()
      End If
    End If
    Return temp
  End Function

  ''' <summary>
  ''' Tries the placeholder rows of commands9 under the resolved path, and the first row that
  ''' identfier_syntax_validate accepts for cmd_typed_split(8) wins. If no row is accepted, or the
  ''' accepted row matches no branch, verbose is never assigned and Nothing is returned.
  ''' </summary>
  Private Function anglebrac_checkfor_ninethlevel() As String
    Dim verbose As String
    Dim anglebrac As String = "<%"
    ' LIKE '<%' selects rows whose command starts with <. The typed word is not part of this
    ' query; it is tested row by row below.
    Dim sql_cmd = New OleDb.OleDbCommand("SELECT * From commands9 WHERE commands9.command like '" & anglebrac & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))))", con)
    Dim search_cmd_reader As OleDb.OleDbDataReader = sql_cmd.ExecuteReader()
    Dim command_check As String
    Dim identifiercmd As String
    While search_cmd_reader.Read
      command_check = search_cmd_reader("command")
      identifiercmd = cmd_typed_split(8)
      If identfier_syntax_validate(command_check, identifiercmd) = True Then
        If search_cmd_reader("nextlevel") = True And cmd_typed_words >= 9 Then
          ' A placeholder match records only the index, taken from the row's first column;
          ' commands(8) is not set here.
          cmdindex(8) = search_cmd_reader(0)
          ' cmd_status is reset before going deeper, and the deeper level overwrites it when it
          ' finds zero or several matches.
          cmd_status = "Command Not Found"
          verbose = check_commandin_tenthlevel()
        End If
        ' This If is separate from the one above, but the conditions are disjoint: the one above
        ' needs cmd_typed_words >= 9 and the lookahead needs exactly 8, so an accepted row
        ' triggers at most one deeper call.
        If search_cmd_reader("nextlevel") = False And cmd_typed_words >= 8 Then
        ElseIf search_cmd_reader("nextlevel") = True And cmd_typed_words = 8 Then
          cmdindex(8) = search_cmd_reader(0)
          verbose = check_nextcommandin_tenthlevel()
        End If
        ' The loop stops at the first accepted placeholder even when neither branch ran, so later
        ' placeholder rows are never tried.
        Exit While
      End If
    End While
    search_cmd_reader.Close()
    Return verbose
  End Function

  ''' <summary>
  ''' Looks ahead into commands10 under the path ending in cmdindex(8), using cmd_typed_split(9) as
  ''' a prefix, and stores nothing in commands, cmdindex or cmd_status. It returns "Ambigiuos
  ''' Command", "Command Not Found", "Identifier" when only a placeholder accepts the word, or the
  ''' full command text of a single prefix match.
  ''' </summary>
  Private Function check_nextcommandin_tenthlevel() As String
    Dim verbose As String
    Dim anglebrac As String = "<%"
    Dim cmd_search As String = cmd_typed_split(9) + "%"
    Dim qr As String = "SELECT * From commands10 WHERE commands10.command like ? and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))"
    Dim sql_cmd = New OleDb.OleDbCommand(qr, con)
    sql_cmd.Parameters.AddWithValue("?", cmd_search)
    Dim search_cmd_reader As OleDb.OleDbDataReader = sql_cmd.ExecuteReader()
    Dim msb_len As Integer = 0

    While (search_cmd_reader.Read <> 0)
      msb_len += 1
    End While

    search_cmd_reader.Close()

    ' With no prefix hit, the placeholder rows decide the answer: the first row
    ' identfier_syntax_validate accepts yields "Identifier", otherwise "Command Not Found" stands.
    If msb_len = 0 Then
      verbose = "Command Not Found"
      sql_cmd = New OleDb.OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & anglebrac & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))", con)
      search_cmd_reader = sql_cmd.ExecuteReader()
      Dim command_check As String
      Dim identifiercmd As String
      While search_cmd_reader.Read
        command_check = search_cmd_reader("command")
        identifiercmd = cmd_typed_split(9)
        If identfier_syntax_validate(command_check, identifiercmd) = True Then
          verbose = "Identifier"
          Exit While
        End If
      End While
      search_cmd_reader.Close()
    ElseIf msb_len >= 2 Then
      verbose = "Ambigiuos Command"
    ElseIf (msb_len = 1) Then
      ' The query is run again because the counting pass exhausted the first reader.
      sql_cmd = New OleDb.OleDbCommand(qr, con)
      sql_cmd.Parameters.AddWithValue("?", cmd_search)
      search_cmd_reader = sql_cmd.ExecuteReader()
      search_cmd_reader.Read()

      verbose = "Command Not Found"
      ' cmd_edit is not declared in this function, so it refers to a class member here, not a
      ' prefix string. The command text is returned unless the row is a leaf statement and
      ' cmd_edit equals "edit". Example: leaf_stmt True with cmd_edit "edit" gives "Command Not
      ' Found", while leaf_stmt False gives the command text. Both operands of Or are evaluated.
      If search_cmd_reader("leaf_stmt") = False Or cmd_edit <> "edit" Then
        verbose = search_cmd_reader("command")
      End If
      search_cmd_reader.Close()
    End If
    Return verbose
  End Function

  ''' <summary>
  ''' Works like the ninth level one word deeper: cmd_typed_split(9) is matched in commands10 under
  ''' cmdindex(0) to cmdindex(8). A unique match here also clears cmd_status.
  ''' </summary>
  Private Function check_commandin_tenthlevel() As String
    Dim temp As String
    Dim cmd_edit As String = cmd_typed_split(9) + "%"
    temp = "Command Not Found"
    ' Each level adds one nesting, so the closing parentheses must match the number of "ref in("
    ' subqueries, nine here.
    Dim qr As String = "SELECT * From commands10 WHERE commands10.command like ? and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))"
    Dim sql_cmd = New OleDb.OleDbCommand(qr, con)
    sql_cmd.Parameters.AddWithValue("?", cmd_edit)
    Dim search_cmd_reader As OleDb.OleDbDataReader = sql_cmd.ExecuteReader()
    Dim msb_len As Integer = 0
    While (search_cmd_reader.Read <> 0)
      msb_len += 1
    End While
    search_cmd_reader.Close()
    If msb_len = 0 Then
      cmd_status = "Command Not Found"
      temp = anglebrac_checkfor_tenthlevel()
    ElseIf msb_len >= 2 Then
      cmd_status = "Ambigiuos Command"
    Else
      If (msb_len = 1) Then
        sql_cmd = New OleDb.OleDbCommand(qr, con)
        sql_cmd.Parameters.AddWithValue("?", cmd_edit)
        search_cmd_reader = sql_cmd.ExecuteReader()
        search_cmd_reader.Read()
        ' Clearing cmd_status on a unique match means an earlier level's status survives only if a
        ' deeper level sets it again.
        cmd_status = ""
        commands(9) = search_cmd_reader("command")
        cmdindex(9) = search_cmd_reader("cmd_index")
        ' With cmd_typed_words >= 10 the word at index 10 is resolved next. With exactly 9 the
        ' lookahead into the eleventh level runs.
        If search_cmd_reader("nextlevel") = True And cmd_typed_words >= 10 Then
          temp = "Command Not Found"
          temp = check_commandin_eleventhlevel()
        ElseIf search_cmd_reader("nextlevel") = False And cmd_typed_words >= 9 Then
        ElseIf search_cmd_reader("nextlevel") = True And cmd_typed_words = 9 Then
          temp = check_nextcommandin_eleventhlevel()
        End If
        search_cmd_reader.Close()
      End If
    End If
    Return temp
  End Function

  ''' <summary>
  ''' Resolves cmd_typed_split(10) in commands11 under cmdindex(0) to cmdindex(9). It follows the
  ''' tenth-level flow, going deeper at cmd_typed_words &gt;= 11 and looking ahead at exactly 10.
  ''' </summary>
  Private Function check_commandin_eleventhlevel() As String
    Dim temp As String
    Dim cmd_edit As String = cmd_typed_split(10) + "%"
    temp = "Command Not Found"
    Dim qr As String = "SELECT * From commands11 WHERE commands11.command like ? and ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'))))))))))"

    Dim sql_cmd = New OleDb.OleDbCommand(qr, con)
    sql_cmd.Parameters.AddWithValue("?", cmd_edit)
    Dim search_cmd_reader As OleDb.OleDbDataReader = sql_cmd.ExecuteReader()
    Dim msb_len As Integer = 0
    While (search_cmd_reader.Read <> 0)
      msb_len += 1
    End While
    search_cmd_reader.Close()
    If msb_len = 0 Then
      cmd_status = "Command Not Found"
      ' On zero prefix matches the result comes from the placeholder check at this level.
      temp = anglebrac_checkfor_eleventhlevel()
    ElseIf msb_len >= 2 Then
      cmd_status = "Ambigiuos Command"
    Else
      If (msb_len = 1) Then
        sql_cmd = New OleDb.OleDbCommand(qr, con)
        sql_cmd.Parameters.AddWithValue("?", cmd_edit)
        search_cmd_reader = sql_cmd.ExecuteReader()
        search_cmd_reader.Read()
        cmd_status = ""
        commands(10) = search_cmd_reader("command")
        ' cmdindex(10) becomes the parent filter for the commands12 queries.
        cmdindex(10) = search_cmd_reader("cmd_index")
        If search_cmd_reader("nextlevel") = True And cmd_typed_words >= 11 Then
          temp = "Command Not Found"
          temp = check_commandin_twelvethlevel()
        ElseIf search_cmd_reader("nextlevel") = False And cmd_typed_words >= 10 Then
        ElseIf search_cmd_reader("nextlevel") = True And cmd_typed_words = 10 Then
          temp = check_nextcommandin_twelvethlevel()
        End If
        search_cmd_reader.Close()
      End If
    End If
    Return temp
  End Function

  ''' <summary>
  ''' Resolves cmd_typed_split(11) in commands12 under cmdindex(0) to cmdindex(10). A unique match
  ''' stores commands(11) and cmdindex(11) and hands off to the thirteenth-level functions.
  ''' </summary>
  Private Function check_commandin_twelvethlevel() As String
    Dim temp As String
    Dim cmd_edit As String = cmd_typed_split(11) + "%"
    temp = "Command Not Found"
    ' Eleven nested subqueries here, closed by eleven parentheses.
    Dim qr As String = "SELECT * From commands12 WHERE commands12.command like ? and ref in(select commands11.cmd_index from commands11 where commands11.cmd_index like '" & cmdindex(10) & "' and ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))))"
    Dim sql_cmd = New OleDb.OleDbCommand(qr, con)
    sql_cmd.Parameters.AddWithValue("?", cmd_edit)
    Dim search_cmd_reader As OleDb.OleDbDataReader = sql_cmd.ExecuteReader()
    Dim msb_len As Integer = 0
    While (search_cmd_reader.Read <> 0)
      msb_len += 1
    End While
    search_cmd_reader.Close()
    If msb_len = 0 Then
      cmd_status = "Command Not Found"
      ' With zero prefix matches the word may still be accepted by a placeholder row, which can
      ' continue the descent.
      temp = anglebrac_checkfor_twelvethlevel()
    ElseIf msb_len >= 2 Then
      cmd_status = "Ambigiuos Command"
    Else

      If (msb_len = 1) Then
        sql_cmd = New OleDb.OleDbCommand(qr, con)
        sql_cmd.Parameters.AddWithValue("?", cmd_edit)
        search_cmd_reader = sql_cmd.ExecuteReader()
        search_cmd_reader.Read()
        cmd_status = ""
        commands(11) = search_cmd_reader("command")
        cmdindex(11) = search_cmd_reader("cmd_index")
        ' Example: with cmd_typed_words = 12 check_commandin_thirteenthlevel runs, and with 11 the
        ' lookahead runs. With nextlevel False, temp stays "Command Not Found" and cmd_status
        ' stays cleared.
        If search_cmd_reader("nextlevel") = True And cmd_typed_words >= 12 Then
          temp = "Command Not Found"
          temp = check_commandin_thirteenthlevel()
        ElseIf search_cmd_reader("nextlevel") = False And cmd_typed_words >= 11 Then
        ElseIf search_cmd_reader("nextlevel") = True And cmd_typed_words = 11 Then
          temp = check_nextcommandin_thirteenthlevel()
        End If
        search_cmd_reader.Close()
      End If
    End If
    Return temp
  End Function

  ''' <summary>
  ''' The twelfth-level counterpart of anglebrac_checkfor_ninethlevel over commands12, testing
  ''' cmd_typed_split(11). It returns Nothing when no placeholder is accepted or no branch applies.
  ''' </summary>
  Private Function anglebrac_checkfor_twelvethlevel() As String
    Dim verbose As String
    Dim anglebrac As String = "<%"
    Dim sql_cmd = New OleDb.OleDbCommand("SELECT * From commands12 WHERE commands12.command like '" & anglebrac & "' and ref in(select commands11.cmd_index from commands11 where commands11.cmd_index like '" & cmdindex(10) & "' and ref in(select commands10.cmd_index from commands10 where commands10.cmd_index like '" & cmdindex(9) & "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))))", con)
    Dim search_cmd_reader As OleDb.OleDbDataReader = sql_cmd.ExecuteReader()
    Dim command_check As String
    Dim identifiercmd As String
    While search_cmd_reader.Read
      command_check = search_cmd_reader("command")
      identifiercmd = cmd_typed_split(11)
      If identfier_syntax_validate(command_check, identifiercmd) = True Then
        ' At this level, a placeholder with a deeper level and cmd_typed_words >= 12 stores the
        ' index and continues with the thirteenth-level check.
        If search_cmd_reader("nextlevel") = True And cmd_typed_words >= 12 Then
          cmdindex(11) = search_cmd_reader(0)
          cmd_status = "Command Not Found"
          verbose = check_commandin_thirteenthlevel()
        End If
        ' The separate If cannot call deeper twice, since the call above needs cmd_typed_words >=
        ' 12 and the lookahead needs exactly 11.
        If search_cmd_reader("nextlevel") = False And cmd_typed_words >= 11 Then
        ElseIf search_cmd_reader("nextlevel") = True And cmd_typed_words = 11 Then
          cmdindex(11) = search_cmd_reader(0)
          verbose = check_nextcommandin_thirteenthlevel()
        End If
        ' Only the first accepted placeholder row is used, whether or not a branch ran.
        Exit While
      End If
    End While
    search_cmd_reader.Close()
    Return verbose
  End Function
#End Region
End Class
