' Implements the configuration-editing and show commands of the simulated device console on the
' form. config_modify and show_search_rvble both scan jconfig_tmp.jcf below the "Begin
' <system_device>" line. They build a space-joined hierarchy path from nested Begin lines and
' compare it with a search path. config_modify writes a changed copy through jconfig_tmp1.jcf,
' while show_search_rvble reads a value back. show_check renders the statement chain from
' config_stmt.txt relative to cmd_banner, ChkForHieriarchy feeds the shared commands array to
' AddStatement, and show_cmd sends fixed show texts to handlers that fill cmd_status.
Imports System
Imports System.Data
Imports System.Math
Imports System.Text.RegularExpressions

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets each named variable to router_vble_value inside the block whose hierarchy path equals
    ''' search_string. It rewrites the line if the variable exists, or inserts a new line at the
    ''' block's first nested Begin or End if it does not. Each non-empty name costs one full
    ''' read-and-rewrite pass of the file. Matched Begin lines and the new variable line are
    ''' appended to cmds_show, so that array must already be dimensioned.
    ''' </summary>
    Private Sub config_modify(ByVal router_vbles As String(), ByVal search_string As String, Optional ByVal router_vble_value As String = "")
        'Create a new Configuration without the Configuration Statement temporarily
        Dim strarrTempValSplit() As String
        Dim i, txt_ind, modify_ind, chkval_ind, intCmpVals, vble_ind As Integer
        Dim router_vble_chk As Boolean
        Dim sh_str As String
        Dim chk_str As String
        Dim rep_str As String
        Dim strPrevHierarchy As String = ""


        ' The token SPACE stands for a blank in the value, and such values are bracketed, so
        ' "aSPACEb" becomes "[a b]".
        If InStr(router_vble_value, "SPACE") <> 0 Then
            router_vble_value = Replace(router_vble_value, "SPACE", " ")
            router_vble_value = "[" + router_vble_value + "]"
        End If

        If search_string <> "" Then
            strarrTempValSplit = Split(search_string, " ")
        Else
            ' Splitting a single space yields two empty strings, so strarrTempValSplit still has
            ' entries to index even though search_string is restored to empty.
            search_string = " "
            strarrTempValSplit = Split(search_string, " ")
            search_string = ""
        End If
        ' Only lines after the exact line "Begin <system_device>" are searched; everything before
        ' it is copied unchanged.
        sh_str = system_device
        sh_str = "Begin " & sh_str


        For vble_ind = 0 To UBound(router_vbles)
            If router_vbles(vble_ind) <> "" Then
                strPrevHierarchy = ""
                intCmpVals = 0
                ' Each pass reads jconfig_tmp.jcf and writes every line, changed or not, to
                ' jconfig_tmp1.jcf, so nothing is lost from the output.
                txt_ind = FreeFile()
                FileOpen(txt_ind, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
                chkval_ind = FreeFile()
                FileOpen(chkval_ind, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
                Do Until EOF(txt_ind)
                    chk_str = LineInput(txt_ind)
                    If chk_str = sh_str Then
                        PrintLine(chkval_ind, chk_str)
                        Do Until EOF(txt_ind)
                            chk_str = LineInput(txt_ind)
                            If InStr(chk_str, "Begin") Then
                                Dim arrstrconfigline() As String
                                ' Splitting a trimmed "Begin unit 0" gives "Begin", "unit", "0";
                                ' element 0 is skipped so only the block name joins the path.
                                arrstrconfigline = Split(Trim(chk_str), " ")

                                Dim strtempvar As String
                                If strPrevHierarchy = "" Then
                                    strtempvar = arrstrconfigline(1)
                                    For i = 2 To UBound(arrstrconfigline)
                                        strtempvar = strtempvar & " " & arrstrconfigline(i)
                                    Next
                                Else
                                    ' Nested names extend the last matched path, e.g. "interfaces
                                    ' ge-0/0/0" plus "Begin unit 0" gives "interfaces ge-0/0/0
                                    ' unit 0".
                                    strtempvar = strPrevHierarchy
                                    For i = 1 To UBound(arrstrconfigline)
                                        strtempvar = strtempvar & " " & arrstrconfigline(i)
                                    Next
                                End If
                                Dim strarrStmtSplit() As String
                                strarrStmtSplit = Split(strtempvar, " ")
                                ' A block is followed only if its path is a substring of
                                ' search_string and no unmatched sibling block is open (intCmpVals
                                ' = 0).
                                If InStr(search_string, strtempvar) And intCmpVals = 0 Then
                                    ' The last word of the block path must also equal the word at
                                    ' the same position in search_string, so "unit 0" is not
                                    ' accepted where the search has "unit 01".
                                    If strarrTempValSplit(UBound(strarrStmtSplit)) = strarrStmtSplit(UBound(strarrStmtSplit)) Then
                                        strPrevHierarchy = strtempvar
                                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                        cmds_show(UBound(cmds_show)) = chk_str
                                        ' Only a case-insensitive exact match of the whole path is
                                        ' the target block; shorter matching ancestors are just
                                        ' copied through.
                                        If StrComp(search_string, strtempvar, CompareMethod.Text) = 0 Then
                                            PrintLine(chkval_ind, chk_str)
                                            Do
                                                chk_str = LineInput(txt_ind)
                                                If InStr(chk_str, "Begin") = 0 And InStr(chk_str, "End") = 0 Then
                                                    Dim chk_var_arr() As String
                                                    ' A property line is "name = value"; the part before
                                                    ' the first "=" is trimmed to get the name.
                                                    chk_var_arr = Split(chk_str, "=")
                                                    chk_var_arr(0) = Trim(chk_var_arr(0))
                                                    ' modify_ind is the 1-based column of the name, so
                                                    ' Space(modify_ind - 1) keeps the original
                                                    ' indentation; "   mtu = 9000" keeps three spaces.
                                                    modify_ind = InStr(chk_str, chk_var_arr(0))
                                                    If chk_var_arr(0) = router_vbles(vble_ind) Then
                                                        chk_str = Space(modify_ind - 1) & chk_var_arr(0) & " = " & router_vble_value
                                                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                                        cmds_show(UBound(cmds_show)) = chk_str
                                                        ' Both flags are raised only when an existing line
                                                        ' is rewritten, not when a new line is inserted.
                                                        configured = True
                                                        config_modified = True
                                                        PrintLine(chkval_ind, chk_str)
                                                        ' After the change the rest of the file is copied
                                                        ' verbatim and the inner loop exits, so only the
                                                        ' first occurrence is changed.
                                                        Do Until EOF(txt_ind)
                                                            chk_str = LineInput(txt_ind)
                                                            PrintLine(chkval_ind, chk_str)
                                                        Loop
                                                        Exit Do
                                                    Else
                                                        PrintLine(chkval_ind, chk_str)
                                                    End If
                                                Else
                                                    ' Reaching a Begin or End before finding the name
                                                    ' means the variable is absent, so a new line is
                                                    ' inserted just before that line.
                                                    If InStr(chk_str, "Begin") <> 0 Then
                                                        modify_ind = InStr(chk_str, "Begin")
                                                    ElseIf InStr(chk_str, "End") <> 0 Then
                                                        modify_ind = InStr(chk_str, "End")
                                                        ' Before an End the new line is indented four
                                                        ' columns past the End keyword's column; before a
                                                        ' Begin it takes the Begin's column.
                                                        modify_ind = modify_ind + 5
                                                    End If
                                                    rep_str = Space(modify_ind - 1) & router_vbles(vble_ind) & " = " & router_vble_value
                                                    PrintLine(chkval_ind, rep_str)
                                                    PrintLine(chkval_ind, chk_str)
                                                    Do Until EOF(txt_ind)
                                                        chk_str = LineInput(txt_ind)
                                                        PrintLine(chkval_ind, chk_str)
                                                    Loop
                                                    Exit Do
                                                End If
                                            Loop
                                        Else
                                            PrintLine(chkval_ind, chk_str)
                                        End If
                                    Else
                                        PrintLine(chkval_ind, chk_str)
                                        ' Counts the depth of a non-matching block so its nested
                                        ' Begin lines are not mistaken for the target.
                                        intCmpVals = intCmpVals + 1
                                    End If
                                Else
                                    PrintLine(chkval_ind, chk_str)
                                    intCmpVals = intCmpVals + 1
                                End If
                            ElseIf InStr(chk_str, "End") Then
                                ' Each End closes one level, letting matching resume once the
                                ' skipped block is left.
                                intCmpVals = intCmpVals - 1
                                PrintLine(chkval_ind, chk_str)
                            Else
                                PrintLine(chkval_ind, chk_str)
                            End If
                        Loop
                    Else
                        PrintLine(chkval_ind, chk_str)
                    End If
                Loop
                FileClose(txt_ind)
                FileClose(chkval_ind)
                ' Copying back makes the next variable's pass read the file that already holds
                ' this pass's change.
                FileCopy(App_path() & "\jconfig_tmp1.jcf", App_path() & "\jconfig_tmp.jcf")
            End If
        Next
        ' jconfig_tmp.jcf is rewritten line by line from jconfig_tmp1.jcf once all passes are
        ' done.
        txt_ind = FreeFile()
        FileOpen(txt_ind, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        chkval_ind = FreeFile()
        FileOpen(chkval_ind, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)
        Do Until EOF(chkval_ind)
            chk_str = LineInput(chkval_ind)
            PrintLine(txt_ind, chk_str)
        Loop
        FileClose(txt_ind)
        FileClose(chkval_ind)
    End Sub

    ''' <summary>
    ''' Uses commands and intHierMinInd to split a typed line into a hierarchy path and a statement
    ''' for AddStatement. A level that opens a deeper hierarchy only records its index; leaf
    ''' statements are ignored. intHierMinInd = 0 means no level is recorded, so index 0 can never
    ''' be stored.
    ''' </summary>
    Public Sub ChkForHieriarchy(ByVal blnNxtLvl As Boolean, ByVal blnLeafStmt As Boolean, ByVal intCmdsLevel As Integer)
        If blnLeafStmt = True Then Exit Sub
        Dim strShowCmd As String
        If blnNxtLvl = True Then
            ' Only the first level that opens a hierarchy is kept; later levels leave it
            ' unchanged.
            If intHierMinInd = 0 Then intHierMinInd = intCmdsLevel
        Else
            Dim strTmp, strCmdLine As String
            Dim i As Integer
            ' With commands "set interfaces ge-0/0/0 unit 0", intHierMinInd 2 and intCmdsLevel 4,
            ' the path is "set interfaces" and the statement "ge-0/0/0 unit 0".
            If intHierMinInd <> 0 Then
                strTmp = commands(0)
                For i = 1 To intHierMinInd - 1
                    strTmp = strTmp & " " & commands(i)
                Next
                strCmdLine = commands(intHierMinInd)
                For i = intHierMinInd + 1 To intCmdsLevel
                    strCmdLine = strCmdLine & " " & commands(i)
                Next
                ' Cleared so the next command starts without a recorded level.
                intHierMinInd = 0
            Else
                ' Without a recorded level the statement is only the word at intCmdsLevel, and
                ' every earlier word forms the path.
                strTmp = commands(0)
                For i = 1 To intCmdsLevel - 1
                    strTmp = strTmp & " " & commands(i)
                Next

                strCmdLine = commands(intCmdsLevel)
            End If
            AddStatement(strTmp, strCmdLine)
        End If
    End Sub

    ''' <summary>
    ''' Produces the show output in cmd_status for a one-word command. At the top-level banner it
    ''' returns config_stmt.txt verbatim; otherwise it redraws the statement chain below the current
    ''' banner with braces and four-space indents.
    ''' </summary>
    Public Sub show_check(ByVal command_typed)
        Dim line_txt As String
        Dim router_vble As String
        Dim router_line As String
        Dim chk_ind As Integer
        Dim last_ind As Integer
        Dim i, j As Integer
        Dim tmp_arr() As String
        Dim ind As Integer
        Dim line_txt1 As String
        Dim In_set As Integer

        Dim txt_ind As Integer
        txt_ind = FreeFile()

        Dim counter As Integer


        ' Any argument after the command word is rejected.
        If InStr(command_typed, " ") <> 0 Then
            cmd_status = "Command Not Found"
        Else
            FileOpen(txt_ind, App_path() & "\config_stmt.txt", OpenMode.Input)

            If cmd_banner = "[edit]" Then
                ' At "[edit]" the whole file is joined with newlines into cmd_status.
                If Not EOF(txt_ind) Then line_txt = LineInput(txt_ind)
                cmd_status = line_txt
                Do Until EOF(txt_ind)
                    line_txt = LineInput(txt_ind)
                    cmd_status = cmd_status & ControlChars.NewLine & line_txt
                Loop
            Else
                ' cmds_show is rebuilt with "edit" at index 0 followed by each statement line,
                ' stripped of "{" and trimmed.
                ReDim cmds_show(0)
                cmds_show(0) = "edit"
                Do Until EOF(txt_ind)
                    line_txt = LineInput(txt_ind)
                    ' Reading stops at the first line containing "}", so only the first nested
                    ' chain is used.
                    If InStr(line_txt, "}") <> 0 Then
                        line_txt1 = line_txt
                        Exit Do
                    Else
                        ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                        line_txt = Replace(line_txt, "{", "")
                        line_txt = Trim(line_txt)
                        cmds_show(UBound(cmds_show)) = line_txt
                    End If

                Loop

                Dim cmd_typd As String
                cmd_typd = cmds_show(0)
                For i = 1 To UBound(cmds_show)
                    cmd_typd = cmd_typd & " " & cmds_show(i)
                    cmd_typd = Trim(cmd_typd)
                Next
                Dim cmd_banr_shortened As String
                Dim intStatusNumber As Integer
                ' Removes the first and last characters of the banner, turning "[edit interfaces]"
                ' into "edit interfaces".
                cmd_banr_shortened = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
                cmd_banr_shortened = Strings.Right(cmd_banr_shortened, Len(cmd_banr_shortened) - 1)

                If InStr(cmd_typd, cmd_banr_shortened) <> 0 Then
                    If Len(cmd_typd) >= Len(cmd_banner) Then
                        ' Len(cmd_banner) counts both brackets, so one less than it is the length
                        ' of the bracket-free banner plus its following space. For example,
                        ' "edit interfaces ge-0/0/0 unit 0" with banner "[edit interfaces]" (17
                        ' characters) leaves "ge-0/0/0 unit 0".
                        cmd_banr_shortened = Strings.Right(cmd_typd, Len(cmd_typd) - (Len(cmd_banner) - 1))
                        ' The first word after the banner is searched for as a substring, and the
                        ' first entry from index 1 that contains it becomes the starting point.
                        tmp_arr = Split(cmd_banr_shortened, " ")
                        For i = 1 To UBound(cmds_show)
                            If InStr(cmds_show(i), tmp_arr(0)) <> 0 Then
                                intStatusNumber = i
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' If the joined chain does not contain the banner, or no entry holds that word,
                ' the output is empty.
                If intStatusNumber = 0 Then
                    cmd_status = ""
                    FileClose(txt_ind)
                    Exit Sub
                End If
                cmd_status = cmds_show(intStatusNumber)
                In_set = 0
                Dim cmds_level As Integer
                cmds_level = 1
                For i = intStatusNumber + 1 To UBound(cmds_show) - 1
                    ' An entry whose predecessor lacks ";" is nested inside it, so " {" is added
                    ' and the indent deepens; otherwise it stays at the previous level.
                    If InStr(cmds_show(i - 1), ";") = 0 Then
                        cmd_status = cmd_status & " {" & ControlChars.NewLine & Space(cmds_level * 4) & cmds_show(i)
                        cmds_level = cmds_level + 1
                        In_set = In_set + 1
                    Else
                        cmd_status = cmd_status & ControlChars.NewLine & Space((cmds_level - 1) * 4) & cmds_show(i)
                    End If
                Next
                ' After the For loop i is one past its end, so this handles the last entry only
                ' when the loop bound reached UBound - 1. If the starting entry is itself the last
                ' one, i is past UBound and nothing more is added.
                If i = UBound(cmds_show) Then
                    If InStr(cmds_show(i - 1), ";") = 0 Then
                        cmd_status = cmd_status & " {" & ControlChars.NewLine & Space(cmds_level * 4) & cmds_show(UBound(cmds_show))
                        In_set = In_set + 1
                    Else
                        cmd_status = cmd_status & ControlChars.NewLine & Space((cmds_level - 1) * 4) & cmds_show(UBound(cmds_show))
                        cmds_level = cmds_level - 1
                    End If
                End If
                ' Writes In_set - 1 indented closing braces and then one unindented "}". For
                ' example, a chain "ge-0/0/0", "description x;" starting at "ge-0/0/0" gives
                ' "ge-0/0/0 {", "    description x;", "}".
                cmds_level = cmds_level - 1
                For counter = 1 To In_set - 1
                    cmd_status = cmd_status & ControlChars.NewLine & Space(cmds_level * 4) & "}"
                    cmds_level = cmds_level - 1
                Next
                If In_set > 0 Then
                    cmd_status = cmd_status & ControlChars.NewLine & "}"
                End If
            End If
            FileClose(txt_ind)
        End If

    End Sub

    ''' <summary>
    ''' Returns the trimmed text after "=" for router_vble in the block whose path equals
    ''' search_string, using the same Begin/End path tracking as config_modify but without the
    ''' last-word check. Returns an empty string if the block is not found or the variable is not
    ''' there.
    ''' </summary>
    Public Function show_search_rvble(ByVal router_vble As String, ByVal search_string As String) As String
        Dim txt_ind As Integer
        txt_ind = FreeFile()
        Dim counter As Integer
        show_search_rvble = ""
        Dim chk_data() As String = Split(search_string, " ")
        Dim str1, line_txt, line_txt1 As String
        'str1 will form the hierarchy
        Dim tmp_arr() As String
        Dim str2, prev_hier As String
        prev_hier = ""
        Dim j, chk_ind As Integer

        'Get the configuration hierarchy where the config variable is located
        str1 = system_device
        ' Only lines after the exact "Begin <system_device>" line are searched.
        str1 = "Begin " + str1

        'Open the Configured Database
        FileOpen(txt_ind, App_path() + "\jconfig_tmp.jcf", OpenMode.Input)
        Do Until EOF(txt_ind)
            line_txt1 = LineInput(txt_ind)
            If line_txt1 = str1 Then
                Do Until EOF(txt_ind)
                    line_txt1 = LineInput(txt_ind)
                    If InStr(line_txt1, "Begin") <> 0 Then
                        tmp_arr = Split(Trim(line_txt1), " ")
                        If prev_hier = "" Then
                            str2 = tmp_arr(1)
                            For j = 2 To UBound(tmp_arr)
                                str2 = str2 & " " & tmp_arr(j)
                            Next
                        Else
                            str2 = prev_hier
                            For j = 1 To UBound(tmp_arr)
                                str2 = str2 & " " & tmp_arr(j)
                            Next
                        End If
                        ' chk_ind starts at 0 by default and counts open non-matching blocks, so
                        ' their nested names are not joined into the path.
                        If InStr(search_string, str2) And chk_ind = 0 Then
                            prev_hier = str2
                            ' Ancestors whose path is contained in search_string only extend
                            ' prev_hier; the value is read only from the block whose path matches
                            ' case-insensitively.
                            If StrComp(search_string, str2, CompareMethod.Text) = 0 Then
                                ' The condition is never met, so this loop ends only through one
                                ' of the Exit Function statements.
                                Do Until True = False
                                    line_txt1 = LineInput(txt_ind)
                                    If InStr(line_txt1, "Begin") = 0 And InStr(line_txt1, "End") = 0 Then
                                        tmp_arr = Split(line_txt1, "=")
                                        tmp_arr(0) = Trim(tmp_arr(0))
                                        'check for the variable name
                                        If tmp_arr(0) = router_vble Then
                                            ' Everything after the first "=" is taken, so "mtu =
                                            ' 1500" returns "1500".
                                            show_search_rvble = Trim(tmp_arr(1))
                                            FileClose(txt_ind)
                                            Exit Function
                                        End If
                                    Else
                                        ' A nested Begin or End before the variable means it is
                                        ' not set directly in this block, and the empty result is
                                        ' returned.
                                        FileClose(txt_ind)
                                        Exit Function
                                    End If
                                Loop

                            End If
                        Else
                            chk_ind = chk_ind + 1
                        End If
                    ElseIf InStr(line_txt1, "End") <> 0 Then
                        chk_ind = chk_ind - 1
                    End If
                Loop
            End If
        Loop
        ' Reached only if no block matched, leaving the empty result.
        FileClose(txt_ind)
    End Function
    ''' <summary>
    ''' Chooses the handler for an exact show command text and puts its output in cmd_status. The
    ''' first matching branch wins, and an unknown text leaves cmd_status unchanged. The procto_
    ''' branches are called without assigning cmd_status here.
    ''' </summary>
    Private Sub show_cmd(ByVal sh_cmd As String)
        ' dev_used_ind takes the values 1, 2 or 3 here to choose between handlers for the same
        ' command text.
        If sh_cmd = "show cli" And dev_used_ind = 1 Then
            cmd_status = "CLI screen length set to 60" & ControlChars.NewLine _
            & "CLI screen width  set to 80" & ControlChars.NewLine _
            & "CLI complete-on-space set to on"
        ElseIf sh_cmd = "show cli" And dev_used_ind = 2 Then
            procto_showcli_foswitch()
        ElseIf sh_cmd = "show cli history" Then
            procto_showcli_history()
        ElseIf sh_cmd = "show version" Or sh_cmd = "show version brief" Then
            procto_showversion_brief()
        ElseIf sh_cmd = "show ospf interface" Then
            cmd_status = functoret_show_ospfinterface()
        ElseIf sh_cmd = "show ospf3 interface" Then
            cmd_status = functoret_show_ospf3interface()
        ElseIf sh_cmd = "show ospf neighbor" Then
            cmd_status = functoret_show_ospfneighbourdet()
        ElseIf sh_cmd = "show rip neighbor" Then
            cmd_status = functoret_show_ripneighbourdet()
        ElseIf sh_cmd = "show ripng neighbor" Then
            cmd_status = functoret_show_ripneighbourdet_foripv6()
        ElseIf sh_cmd = "show interfaces terse" Then
            cmd_status = functoret_showinterface_tersedet()
        ElseIf sh_cmd = "show interfaces brief" Then
            cmd_status = functoret_interfacebrief_det()
        ElseIf sh_cmd = "show system users" Then
            cmd_status = functoret_system_usersdet()
        ElseIf sh_cmd = "show chassis environment" Then
            cmd_status = functoret_chassisenvdet()
        ElseIf sh_cmd = "show chassis hardware" Then
            cmd_status = functoret_chassishardware()
        ElseIf sh_cmd = "show chassis pic pic-slot 3 fpc-slot 1" Then
            cmd_status = functoret_chassis_picslotdet()
        ElseIf sh_cmd = "show interfaces " & commands(2) And dev_used_ind = 1 Then
            cmd_status = functoret_interfaces_det()
        ElseIf sh_cmd = "show interfaces " & commands(2) & " terse" And dev_used_ind = 1 Then
            cmd_status = functoret_interface_tersedet()
        ElseIf sh_cmd = "show ospf database" Then
            cmd_status = functoret_ospfdatabase_det()
        ElseIf sh_cmd = "show vlans" And dev_used_ind = 2 Then
            cmd_status = functoret_vlan_det()
        ElseIf sh_cmd = "show ethernet-switching interfaces" Then
            cmd_status = functoret_ethernetswitchdet()
        ElseIf sh_cmd = "show interfaces " & commands(2) And dev_used_ind = 2 Then
            cmd_status = functoret_interfaces_det_forswitch()
        ElseIf sh_cmd = "show poe interface" Then
            cmd_status = functoret_poeinterfacedet()
        ElseIf sh_cmd = "show spanning-tree interface" Or sh_cmd = "show spanning-tree interface brief" Then
            cmd_status = functoret_spanningtree_interfacebriefdet()
        ElseIf sh_cmd = "show spanning-tree interface detail" Then
            cmd_status = functoret_spanningtree_interfacedet()
        ElseIf sh_cmd = "show spanning-tree interface " & commands(3) Then
            cmd_status = functoret_spanningtree_interfacenamedet()
        ElseIf sh_cmd = "show spanning-tree interface vlan-id " & commands(4) Then
            cmd_status = functoret_spanningtree_interfacevlanid()
        ElseIf sh_cmd = "show bgp group" Then
            cmd_status = functo_retBGPgroupdet()
        ElseIf sh_cmd = "show bgp summary" Then
            cmd_status = functo_retBGPsummarydet()
        ElseIf sh_cmd = "show bgp neighbor" Then
            cmd_status = functo_retBGPneighbordet()
        ElseIf sh_cmd = "show routing-options static route" Then
            cmd_status = functo_retstaticroute_det()
        ElseIf sh_cmd = "show configuration" And dev_used_ind = 1 Then
            cmd_status = functoret_routershowconfdet()
        ElseIf sh_cmd = "show configuration" And dev_used_ind = 2 Then
            cmd_status = functoret_switchshowconfdet()
        ElseIf sh_cmd = "show mpls interface" Then
            cmd_status = functoret_mplsintdet()
        ElseIf sh_cmd = "show ldp neighbor" Then
            cmd_status = functoret_ldpneighbordet()
        ElseIf sh_cmd = "show route forwarding-table" Then
            cmd_status = functoret_forwarding_table_det()
        ElseIf sh_cmd = "show ipv6 neighbors" Then
            cmd_status = functoret_ipv6neighbordet()
        ElseIf sh_cmd = "show security nat source summary" Then
            cmd_status = functoret_sourcenatsummary()
        ElseIf sh_cmd = "show security nat static rule all" Then
            cmd_status = functoret_staticnatsummary()
        ElseIf sh_cmd = "show security nat destination summary" Then
            cmd_status = functoret_destinationnatsummary()
        ElseIf sh_cmd = "show system services dhcp binding" Then
            cmd_status = functoret_dhcpbindingdet()
        ElseIf sh_cmd = "show system services dhcp pool" Then
            cmd_status = functoret_dhcppooldet()
        ElseIf sh_cmd = "show system services dhcp client" Then
            cmd_status = functoret_dhcpclientdet()
        ElseIf sh_cmd = "show ip" And dev_used_ind = 3 Then
            cmd_status = functoret_pcipdet()
        ElseIf sh_cmd = "show security ike security-associations" Then
            cmd_status = functoret_ike_security_associations()
        ElseIf sh_cmd = "show security ipsec security-associations" Then
            cmd_status = functoret_ipsec_security_associations()
        End If
    End Sub
End Class
