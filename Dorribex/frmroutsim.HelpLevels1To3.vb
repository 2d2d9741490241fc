' Builds context help text for a typed command line by walking a three-table command hierarchy
' (commands1, commands2, commands3), one typed word at a time. At each level the current word is
' matched as a prefix in that level's table, limited to rows under the cmd_index stored by the
' previous level. The method then descends to the next level, appends a "carriage return" line, or
' appends the child commands with their descriptions. All methods share the fields
' cmd_typed_split, commands, cmdindex and cmd_help and the connection con. So cmdindex(1) must be
' set before any second-level method runs, and cmdindex(2) before any third-level one.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports AxAcroPDFLib
Imports System.IO.Path
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for the first word. cmdtyped is the word to match and cmd_typed is the whole
    ''' typed line. The match is filtered by the current mode and dev_used_ind, and only an
    ''' unambiguous match produces output.
    ''' </summary>
    Private Sub check_help_commandinfirstlevel(ByVal cmdtyped As String, ByVal cmd_typed As String)
        Dim temp1 As String = ""
        Dim nextlvl As Boolean
        Dim hrchy As Boolean
        Dim cntr As Integer
        Dim cmd As String

        ' Appending "%" turns the LIKE into a prefix match, so "ro" matches "router" and any other
        ' command starting with "ro".
        cmdtyped = cmdtyped + "%"
        cmd = "SELECT * From commands1 WHERE command like ? and commandmode = '" & mode & "' and ref=" & dev_used_ind & ""
        Dim cm As OleDbCommand = New OleDbCommand(cmd, con)
        cm.Parameters.AddWithValue("?", cmdtyped)
        Dim cn As OleDbDataReader = cm.ExecuteReader
        ' Rows are counted in a first pass, and the query is run again to read the single match,
        ' because an OleDbDataReader is forward-only and cannot be rewound.
        cntr = 0
        While cn.Read()
            cntr = cntr + 1
        End While
        cn.Close()
        ' No match, or several matches, adds nothing to cmd_help; only exactly one match is
        ' followed.
        If cntr = 0 Then
            Exit Sub
        ElseIf cntr = 1 Then
            cm = New OleDbCommand(cmd, con)
            cm.Parameters.AddWithValue("?", cmdtyped)
            cn = cm.ExecuteReader
            cn.Read()
            commands(0) = cn("Command")
            ' cmdindex(1) is the key that every second- and third-level query filters on.
            cmdindex(1) = cn("cmd_index")
            ' UBound above 1 means words remain after the first, so the search descends. If
            ' leaf_stmt is True under "edit", the descent is skipped.
            If cn("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                cmdindex(1) = cn("cmd_index")
                If cn("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit" Then
                    check_help_commandinseclevel(cmd_typed)
                End If
            ElseIf cn("nextlevel") = False And UBound(cmd_typed_split) = 1 Then
                If cn("leaf_stmt") = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And cn("nextcmd_same_hierarchy") = False Then
                    cmd_help += vbCrLf + "carriage return"
                    cmd_help += temp1
                End If
                If mode = "om" Then
                    cmd_help += vbCrLf + "carriage return"
                    cmd_help += temp1
                End If
            ElseIf cn("nextlevel") = True And UBound(cmd_typed_split) = 1 Then
                nextlvl = cn("leaf_stmt")
                hrchy = cn("nextcmd_same_hierarchy")
                cmd_help = fetch_nextlevelcommand1(cmd_typed, nextlvl, hrchy)
            ElseIf cn("nextlevel") = False And UBound(cmd_typed_split) > 1 Then
            End If
            cn.Close()
        End If
    End Sub
    ''' <summary>
    ''' Lists every commands2 row whose ref equals cmdindex(1), reading the whole table in command
    ''' order and filtering in code. Lines are appended to cmd_help and the accumulated text is
    ''' returned, so the caller's assignment keeps earlier help.
    ''' </summary>
    Private Function fetch_nextlevelcommand1(ByVal cmd_typed As String, ByVal leafstmt As Boolean, ByVal nxtcmdhr As Boolean) As String

        Dim temp2 As String = ""
        Dim cm1 As OleDbCommand = New OleDbCommand("SELECT * From commands2 order by commands2.command ", con)
        Dim cn1 As OleDbDataReader = cm1.ExecuteReader
        ' Under "edit", a non-leaf command with a space in the typed line and no same-hierarchy
        ' follower can itself be ended, so "carriage return" heads the list.
        If leafstmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And Not nxtcmdhr Then
            cmd_help += vbCrLf + "carriage return"
            cmd_help += temp2
        End If
        While cn1.Read()
            If cn1("ref") = cmdindex(1) And (cn1("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit") Then


                ' "end_cmd" rows stand for ending the command and are shown as "carriage return".
                If cn1("command") = "end_cmd" Then

                    cmd_help += vbCrLf + "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & cn1("command")
                End If
                ' Pads the command to 40 characters so the descriptions line up in a column. For
                ' "area" (4 characters), 36 spaces are added. A null description is shown as
                ' nothing.
                cmd_help = cmd_help & Space(40 - Len(cn1("command"))) & IIf(IsDBNull(cn1("command_desc")) = True, "", cn1("command_desc"))

            End If
        End While
        cn1.Close()
        Return cmd_help

    End Function
    ''' <summary>
    ''' Matches the third element of cmd_typed_split as a prefix among commands2 rows whose ref is
    ''' cmdindex(1).
    ''' </summary>
    Private Sub check_help_commandinseclevel(ByVal cmd_typed As String)


        Dim cnt1 As Integer
        Dim cmd1 As String
        Dim w1 As String = cmd_typed_split(2) + "%"
        Dim curcommand As String = cmd_typed_split(2)
        Dim nextlvl1 As Boolean
        Dim hrchy1 As Boolean
        Dim temp4 As String = ""
        cnt1 = 0

        cmd1 = "SELECT * From commands2 WHERE commands2.command like ? and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') "
        Dim cm1 As OleDbCommand = New OleDbCommand(cmd1, con)
        cm1.Parameters.AddWithValue("?", w1)
        Dim cn1 As OleDbDataReader = cm1.ExecuteReader


        While cn1.Read()
            cnt1 = cnt1 + 1

        End While


        cn1.Close()

        ' No literal match means the word may be a value, so placeholder rows starting with "<"
        ' are tried instead.
        If cnt1 = 0 Then
            anglebrac_checkfor_helpcmdinseclevel(cmd_typed)
        ElseIf cnt1 > 1 Then
            ' With several matches, only "rip" and "ospf" are accepted, and the first row the
            ' reader returns is used. Any other ambiguous word adds nothing.
            If curcommand = "rip" Or curcommand = "ospf" Then

                cm1 = New OleDbCommand(cmd1, con)
                cm1.Parameters.AddWithValue("?", w1)
                cn1 = cm1.ExecuteReader
                cn1.Read()
                commands(1) = cn1("command")
                cmdindex(2) = cn1("cmd_index")
                nextlvl1 = cn1("leaf_stmt")
                hrchy1 = cn1("nextcmd_same_hierarchy")
                ' UBound above 2 means a fourth element follows, so the search continues at the
                ' third level. UBound equal to 2 means this word is last, so it either ends the
                ' command or lists its children.
                If cn1("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                    check_help_commandinthirdlevel(cmd_typed, nextlvl1)
                ElseIf cn1("nextlevel") = False And UBound(cmd_typed_split) = 2 Then
                    cmd_help += vbCrLf + "carriage return"
                    cmd_help += temp4
                ElseIf cn1("nextlevel") = True And UBound(cmd_typed_split) = 2 Then
                    cmd_help = check_nextlevelhelpcommand_forseclevel1(cmd_typed, nextlvl1, hrchy1)
                ElseIf cn1("nextlevel") = False And UBound(cmd_typed_split) > 2 Then
                End If
                cn1.Close()

            End If
        ElseIf cnt1 = 1 Then
            cm1 = New OleDbCommand(cmd1, con)
            cm1.Parameters.AddWithValue("?", w1)
            cn1 = cm1.ExecuteReader
            cn1.Read()
            commands(1) = cn1("command")
            cmdindex(2) = cn1("cmd_index")
            nextlvl1 = cn1("leaf_stmt")
            hrchy1 = cn1("nextcmd_same_hierarchy")
            If cn1("nextlevel") = True And UBound(cmd_typed_split) > 2 Then
                check_help_commandinthirdlevel(cmd_typed, nextlvl1)
            ElseIf cn1("nextlevel") = False And UBound(cmd_typed_split) = 2 Then

                cmd_help += vbCrLf + "carriage return"
                cmd_help += temp4
            ElseIf cn1("nextlevel") = True And UBound(cmd_typed_split) = 2 Then

                cmd_help = check_nextlevelhelpcommand_forseclevel1(cmd_typed, nextlvl1, hrchy1)
            ElseIf cn1("nextlevel") = False And UBound(cmd_typed_split) > 2 Then
            End If
            cn1.Close()
        End If


    End Sub
    ''' <summary>
    ''' Treats the second-level word as a value. Each commands2 row under cmdindex(1) whose command
    ''' starts with "&lt;" is tested with identfier_syntax_validate, and the first row it accepts
    ''' decides the outcome.
    ''' </summary>
    Private Sub anglebrac_checkfor_helpcmdinseclevel(ByVal cmd_typed As String)
        Dim temp4 As String = ""
        Dim temp5 As String = "<%"
        Dim nextlvl2 As Boolean
        Dim hrchy2 As Boolean
        Dim cm4 As OleDbCommand = New OleDbCommand("SELECT * From commands2 WHERE command like '" & temp5 & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "') ", con)
        Dim cn4 As OleDbDataReader = cm4.ExecuteReader

        While cn4.Read()
            Dim iden As String = cn4("command")
            Dim cmd2 As String = cmd_typed_split(2)

            If identfier_syntax_validate(iden, cmd2) Then
                ' The typed value, not the placeholder text, is recorded as the second command.
                commands(1) = cmd_typed_split(2)

                ' A value with no children that is followed by more words gives no help, and the
                ' loop stops.
                If cn4("nextlevel") = False And UBound(cmd_typed_split) >= 3 Then

                    Exit While
                ElseIf cn4("nextlevel") = True And UBound(cmd_typed_split) = 2 Then

                    cmdindex(2) = cn4("cmd_index")
                    nextlvl2 = cn4("leaf_stmt")
                    hrchy2 = cn4("nextcmd_same_hierarchy")
                    cmd_help = check_nextlevelhelpcommand_forseclevel(cmd_typed, nextlvl2, hrchy2, cmd2)
                    Exit While
                ElseIf cn4("nextlevel") = False And UBound(cmd_typed_split) = 2 Then
                    cmd_help += vbCrLf + "carriage return"
                    cmd_help += temp4
                    Exit While

                ElseIf cn4("nextlevel") = True Then
                    cmdindex(2) = cn4("cmd_index")
                    nextlvl2 = cn4("leaf_stmt")
                    check_help_commandinthirdlevel(cmd_typed, nextlvl2)
                    Exit While
                End If
            End If
        End While
        cn4.Close()

    End Sub
    ''' <summary>
    ''' Lists commands3 rows under cmdindex(2) after a placeholder matched at level two. A row is
    ''' shown if it is a leaf outside "edit", a non-leaf with nextcmd_same_hierarchy set, or a
    ''' non-leaf when the typed value's prefix before "-" is "se".
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseclevel(ByVal cmd_typed As String, ByVal leafstmt As Boolean, ByVal nxtcmdhrchy As Boolean, ByVal identifier_value As String) As String

        Dim temp4 As String = ""
        Dim arr() As String
        Dim val As String = ""
        Dim cm3 As OleDbCommand = New OleDbCommand("SELECT * From commands3 order by commands3.command ", con)
        Dim cn3 As OleDbDataReader = cm3.ExecuteReader
        If leafstmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And Not nxtcmdhrchy Then
            cmd_help += vbCrLf + "carriage return"
            cmd_help += temp4
        End If
        While cn3.Read()
            ' For "se-1", Split gives {"se","1"}, so val becomes "se". A value without "-" gives
            ' one element, and val is left unchanged.
            arr = Split(identifier_value, "-")
            If UBound(arr) > 0 Then
                val = Trim(arr(0))
            End If
            If cn3("ref") = cmdindex(2) And cn3("leaf_stmt") = True And Not cmd_typed_split(0) = "edit" Then
                If cn3("command") = "end_cmd" Then
                    cmd_help += vbCrLf + "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & cn3("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(cn3("command"))) & IIf(IsDBNull(cn3("command_desc")) = True, "", cn3("command_desc"))
            ElseIf cn3("ref") = cmdindex(2) And cn3("leaf_stmt") = False And cn3("nextcmd_same_hierarchy") = True Then

                If cn3("command") = "end_cmd" Then
                    cmd_help += vbCrLf + "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & cn3("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(cn3("command"))) & IIf(IsDBNull(cn3("command_desc")) = True, "", cn3("command_desc"))
            ElseIf cn3("ref") = cmdindex(2) And cn3("leaf_stmt") = False And val = "se" Then
                If cn3("command") = "end_cmd" Then
                    cmd_help += vbCrLf + "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & cn3("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(cn3("command"))) & cn3("command_desc")


            End If
        End While
        cn3.Close()
        Return cmd_help

    End Function
    ''' <summary>
    ''' Same listing as fetch_nextlevelcommand1, one level down: commands3 rows whose ref is
    ''' cmdindex(2) are shown unless they are leaves under "edit". The parameters are untyped, so
    ''' they are compared as Objects.
    ''' </summary>
    Private Function check_nextlevelhelpcommand_forseclevel1(ByVal cmd_typed, ByVal leaf_stmt, ByVal nxtcmdhrchy) As String
        Dim temp4 As String = ""
        Dim cm3 As OleDbCommand = New OleDbCommand("SELECT * From commands3 order by commands3.command ", con)
        Dim cn3 As OleDbDataReader = cm3.ExecuteReader

        If leaf_stmt = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And nxtcmdhrchy = False Then
            cmd_help += vbCrLf + "carriage return"
            cmd_help += temp4
        End If
        While cn3.Read()
            If cn3("ref") = cmdindex(2) And (cn3("leaf_stmt") = False Or Not cmd_typed_split(0) = "edit") Then

                If cn3("command") = "end_cmd" Then
                    cmd_help += vbCrLf + "carriage return"
                Else

                    cmd_help = cmd_help & vbCrLf & cn3("command")
                End If
                cmd_help = cmd_help & Space(40 - Len(cn3("command"))) & cn3("command_desc")
            End If
        End While
        cn3.Close()
        Return cmd_help
    End Function
    ''' <summary>
    ''' Matches the fourth element of cmd_typed_split among commands3 rows under cmdindex(2), where
    ''' cmdindex(2) must itself sit under cmdindex(1).
    ''' </summary>
    Private Sub check_help_commandinthirdlevel(ByVal cmd_typed As String, ByVal leaf_stmt As Boolean)
        Dim cntr3 As Integer
        Dim cmd4 As String
        Dim w2 As String = cmd_typed_split(3) + "%"
        Dim temp6 As String = ""
        ' A leaf second-level command under "edit" takes no further words, so no third-level help
        ' is built.
        If leaf_stmt = False Or Not cmd_typed_split(0) = "edit" Then
            Dim nxtcmdhrchy As Boolean
            cmd4 = "SELECT * From commands3 WHERE commands3.command like ? and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')) "
            Dim cm3 As OleDbCommand = New OleDbCommand(cmd4, con)
            cm3.Parameters.AddWithValue("?", w2)
            Dim cn3 As OleDbDataReader = cm3.ExecuteReader

            cntr3 = 0

            While cn3.Read()
                cntr3 = cntr3 + 1
            End While

            cn3.Close()

            ' Zero matches fall back to placeholder matching; more than one match adds nothing.
            If cntr3 = 0 Then
                anglebrac_checkfor_helpcmdinthirdlevel(cmd_typed)
            ElseIf cntr3 = 1 Then
                cm3 = New OleDbCommand(cmd4, con)
                cm3.Parameters.AddWithValue("?", w2)
                cn3 = cm3.ExecuteReader
                cn3.Read()
                commands(2) = cn3("command")
                cmdindex(3) = cn3("cmd_index")
                ' leaf_stmt is overwritten with the third-level row's flag before it is passed
                ' down or used for the listing.
                leaf_stmt = cn3("leaf_stmt")
                nxtcmdhrchy = cn3("nextcmd_same_hierarchy")
                If cn3("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                    check_help_commandinfourthlevel(cmd_typed, leaf_stmt)
                ElseIf cn3("nextlevel") = False And UBound(cmd_typed_split) = 3 Then

                    cmd_help += vbCrLf + "carriage return"
                    cmd_help += temp6
                ElseIf cn3("nextlevel") = True And UBound(cmd_typed_split) = 3 Then
                    cmd_help = check_nextlevelhelpcommand_forthirdlevel(cmd_typed, leaf_stmt, nxtcmdhrchy)
                ElseIf cn3("nextlevel") = False And UBound(cmd_typed_split) > 3 Then

                End If
                cn3.Close()
            End If
        End If
    End Sub
End Class
