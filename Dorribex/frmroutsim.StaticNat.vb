' Part of the frmroutsim form. It keeps per-device NAT and DHCP settings in the staticnat_temp,
' destnat_temp and DHCP_Details_temp tables, turns them into indented, brace-nested configuration
' text, and handles keys typed in the console box. Static NAT commands arrive as tokens in
' commands: update_staticnat_table writes rule-set values, and update_staticnatfor_rule first lets
' check_rulename_existsforstaticnat make sure a rule row exists before it updates that row. Rows
' are keyed by the device number from function_toretdevicenumber(system_device), and the value
' 'UA' marks a column as not set. The save routines and the rule-text builders read these rows
' back on the shared connection con and write the result to config_stmt.txt.
Imports JuniperGNCDemo
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the rule blocks of one destination NAT rule-set for device intdevnum from
    ''' destnat_temp and returns them joined, each starting with a line break. Rows whose rule name
    ''' is 'UA' are left out, and columns 3 to 6 are read as rule name, address, port and pool. With
    ''' no matching rows the result is an empty string.
    ''' </summary>
    Private Function function_toretruledetails_fordestnat(ByVal strrulesetname As String, ByVal intdevnum As Integer) As String
        Dim retruledetailscmd As OleDbCommand
        Dim retruledetails As OleDbDataReader
        Dim raddress As String
        Dim rnum As Integer
        Dim rprefix As String
        Dim rulename As String = ""
        Dim rbig As String = ""
        Dim strsmall As String = ""
        retruledetailscmd = New OleDbCommand("select * from destnat_temp where ref=" & intdevnum & " and ruleset_name=? and rule_name<>'UA'", con)
        retruledetailscmd.Parameters.AddWithValue("@ruleset_name", If(strrulesetname, ""))
        retruledetails = retruledetailscmd.ExecuteReader
        While retruledetails.Read
            ' Both parts are reset for each row, so one rule's match or then text never carries
            ' into the next rule.
            strsmall = ""
            rbig = ""
            raddress = retruledetails.Item(4)
            rnum = retruledetails.Item(5)
            rprefix = retruledetails.Item(6)
            ' 'UA' means the address is not set, so no address line goes into the match block.
            If raddress <> "UA" Then
                strsmall = "destination-address " & raddress & ";"
            End If
            If rnum <> 0 Then
                If strsmall <> "" Then
                    strsmall = strsmall & vbCrLf & Space(25) & "destination-port " & rnum & ";" ''''overlap process
                Else
                    strsmall = "destination-port " & rnum & ";"
                End If
            End If
            ' The pool name is wrapped in destination-nat and pool blocks indented 25 to 35
            ' spaces; when it is 'UA' the then block holds only a blank indented line.
            If rprefix <> "UA" Then
                rbig = "destination-nat {" & vbCrLf & _
                Space(30) & "pool {" & vbCrLf & _
                Space(35) & rprefix & ";" & vbCrLf & _
                Space(30) & "}" & vbCrLf & _
                Space(25) & "}"
            End If
            ' Each rule is appended after a line break at 15 spaces, so the text fits inside a
            ' rule-set block indented by 10. An empty match or then part still produces its
            ' braces.
            rulename = rulename & vbCrLf & _
                        Space(15) & "rule " & retruledetails.Item(3) & "{" & vbCrLf & _
                        Space(20) & "match {" & vbCrLf & _
                        Space(25) & strsmall & vbCrLf & _
                         Space(20) & "}" & vbCrLf & _
                         Space(20) & "then {" & vbCrLf & _
                          Space(25) & rbig & vbCrLf & _
                          Space(20) & "}" & vbCrLf & _
                    Space(15) & "}"
        End While
        retruledetails.Close()
        Return rulename
    End Function

    ''' <summary>
    ''' Applies a static NAT rule-set command held in commands to staticnat_temp for the current
    ''' device, reading tokens by position: 3 must be 'rule-set', 4 is the rule-set name and 5 is
    ''' 'from' or 'rule'. For 'from', token 6 is 'interface' or 'zone' and token 7 is the name. For
    ''' example, tokens 'rule-set RS1 from zone trust' at positions 3 to 7 set from_zonename to
    ''' trust. Other words at these positions change nothing.
    ''' </summary>
    Private Sub update_staticnat_table()
        Dim ref As Integer
        Dim updatestaticnatcmd As OleDbCommand
        ref = function_toretdevicenumber(system_device)
        If commands(3) <> "" Then
            If commands(3) = "rule-set" Then
                ' An existing rule-set is updated in place. Otherwise the branch below first
                ' inserts a row with only the name and ref, so the same updates then have a row to
                ' match.
                If check_rulesetexists("staticnat_temp", ref) = True Then
                    If commands(5) = "from" Then
                        If commands(6) = "interface" Then
                            ' The where clause covers only ref and rule-set name, so the interface
                            ' name goes on every row of the set that exists at this point.
                            updatestaticnatcmd = New OleDbCommand("update staticnat_temp set from_interfacename=? where ref=" & ref & " and ruleset_name=?", con)
                            updatestaticnatcmd.Parameters.AddWithValue("@from_interfacename", If(commands(7), ""))
                            updatestaticnatcmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            updatestaticnatcmd.ExecuteNonQuery()
                        ElseIf commands(6) = "zone" Then
                            updatestaticnatcmd = New OleDbCommand("update staticnat_temp set from_zonename=? where ref=" & ref & " and ruleset_name=?", con)
                            updatestaticnatcmd.Parameters.AddWithValue("@from_zonename", If(commands(7), ""))
                            updatestaticnatcmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            updatestaticnatcmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "rule" Then
                        ' Rule tokens start at position 6; the callee reads them from commands
                        ' itself and gets only the device number.
                        update_staticnatfor_rule(ref)
                    End If
                Else
                    updatestaticnatcmd = New OleDbCommand("insert into staticnat_temp (ruleset_name,ref) values(?," & ref & ")", con)
                    updatestaticnatcmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                    updatestaticnatcmd.ExecuteNonQuery()
                    If commands(5) = "from" Then
                        If commands(6) = "interface" Then
                            updatestaticnatcmd = New OleDbCommand("update staticnat_temp set from_interfacename=? where ref=" & ref & " and ruleset_name=?", con)
                            updatestaticnatcmd.Parameters.AddWithValue("@from_interfacename", If(commands(7), ""))
                            updatestaticnatcmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            updatestaticnatcmd.ExecuteNonQuery()
                        ElseIf commands(6) = "zone" Then
                            updatestaticnatcmd = New OleDbCommand("update staticnat_temp set from_zonename=? where ref=" & ref & " and ruleset_name=?", con)
                            updatestaticnatcmd.Parameters.AddWithValue("@from_zonename", If(commands(7), ""))
                            updatestaticnatcmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            updatestaticnatcmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "rule" Then
                        update_staticnatfor_rule(ref)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets one field of a rule in the typed rule-set. Token 6 is the rule name and token 7 picks
    ''' the part: 'match destination-address X' stores token 9 in dest_addr. For 'then', token 9
    ''' must be 'prefix', and token 10 goes into staticnat_prefix whatever token 8 holds. So 'rule
    ''' R1 then static-nat prefix P' sets the prefix of R1 to P.
    ''' </summary>
    Private Sub update_staticnatfor_rule(ByVal intdevnum As Integer)
        Dim updatestaticnatcmd As OleDbCommand
        ' This must run first: the updates below match on ref, ruleset_name and rule_name, so they
        ' change nothing unless a row exists. Rules with the same name in other rule-sets are
        ' left alone.
        Call check_rulename_existsforstaticnat(intdevnum)
        If commands(7) = "match" Then
            If commands(8) = "destination-address" Then
                ' Matching on rule_name as well leaves the other rules of the same set untouched.
                updatestaticnatcmd = New OleDbCommand("update staticnat_temp set dest_addr=? where ref=" & intdevnum & " and ruleset_name=? and rule_name=?", con)
                updatestaticnatcmd.Parameters.AddWithValue("@dest_addr", If(commands(9), ""))
                updatestaticnatcmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                updatestaticnatcmd.Parameters.AddWithValue("@rule_name", If(commands(6), ""))
                updatestaticnatcmd.ExecuteNonQuery()
            End If
        ElseIf commands(7) = "then" Then
            If commands(9) = "prefix" Then
                updatestaticnatcmd = New OleDbCommand("update staticnat_temp set staticnat_prefix=? where ref=" & intdevnum & " and ruleset_name=? and rule_name=?", con)
                updatestaticnatcmd.Parameters.AddWithValue("@staticnat_prefix", If(commands(10), ""))
                updatestaticnatcmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                updatestaticnatcmd.Parameters.AddWithValue("@rule_name", If(commands(6), ""))
                updatestaticnatcmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Item(2) is the column printed as the rule name by function_toretruledetails_forstaticnat,
    ''' and it is compared here with the typed rule name. Only rows of the typed rule-set are
    ''' read.
    ''' </summary>
    Private Sub check_rulename_existsforstaticnat(ByVal intdevnum As Integer)
        Dim rulenamecmd As OleDbCommand
        Dim rulenames As OleDbDataReader
        Dim rname As String
        Dim dest_addr As String
        Dim insertcmd As OleDbCommand
        Dim rfound As Boolean
        ' Rows are scanned until one settles the rule. The loop stops at a row whose rule name is
        ' 'UA' or equal to token 6, and otherwise goes on to the next row.
        rulenamecmd = New OleDbCommand("select * from staticnat_temp where ref=" & intdevnum & " and ruleset_name=?", con)
        rulenamecmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
        rulenames = rulenamecmd.ExecuteReader
        While rulenames.Read
            ' A DBNull value is read as an empty string, so it never equals 'UA'.
            rname = IIf(IsDBNull(rulenames.Item(0)), "", rulenames.Item(0))
            dest_addr = IIf(IsDBNull(rulenames.Item(2)), "", rulenames.Item(2))
            ' A row whose first column differs from token 4 ends the scan without a match, which
            ' leads to an insert.
            If rname = commands(4) Then
                ' A rule-set row that has no rule yet is reused: the typed rule name is written
                ' into it instead of adding a row. This update matches on ref and rule-set name
                ' only, so it writes the name to every row of the set.
                If dest_addr = "UA" Then
                    rulenamecmd = New OleDbCommand("update staticnat_temp set rule_name=? where ref=" & intdevnum & " and ruleset_name=?", con)
                    rulenamecmd.Parameters.AddWithValue("@rule_name", If(commands(6), ""))
                    rulenamecmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                    rulenamecmd.ExecuteNonQuery()
                    rfound = True
                    Exit While
                ElseIf dest_addr <> "UA" And dest_addr = commands(6) Then
                    rfound = True
                    Exit While
                End If
            Else
                Exit While
            End If
        End While
        rulenames.Close()
        ' Neither a reusable row nor a matching row was found, so a new row holding the rule-set
        ' name, rule name and ref is added; its other columns take the table's defaults.
        If rfound = False Then
            insertcmd = New OleDbCommand("insert into staticnat_temp(ruleset_name,rule_name,ref)values(?,?," & intdevnum & ")", con)
            insertcmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
            insertcmd.Parameters.AddWithValue("@rule_name", If(commands(6), ""))
            insertcmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Renders every static NAT rule-set of the current device as a 'static' block and writes it to
    ''' config_stmt.txt under App_path. This replaces whatever that file held before, including
    ''' output from save_dhcpinfo_tofile.
    ''' </summary>
    Private Sub save_staticnatdet_file()
        Dim staticstr As String
        Dim intdevnum As Integer
        Dim routers As String = ""
        Dim rulesetname As String
        Dim findfilenum As Integer
        Dim zname As String
        Dim intfname As String
        Dim srczone As String
        Dim rulesetcmd As OleDbCommand
        Dim rulesets As OleDbDataReader
        Dim donerulesets As New System.Collections.Generic.List(Of String)


        findfilenum = FileSystem.FreeFile()
        srczone = ""
        intdevnum = function_toretdevicenumber(system_device)

        ' One rule-set block is written per distinct rule-set name.
        rulesetcmd = New OleDbCommand("select * from staticnat_temp where ref=" & intdevnum, con)
        rulesets = rulesetcmd.ExecuteReader
        While rulesets.Read
            rulesetname = rulesets.Item(0)
            ' A rule-set can have several rows in staticnat_temp, so names already written are
            ' skipped. List.Contains compares the names case-sensitively.
            If donerulesets.Contains(rulesetname) Then Continue While
            donerulesets.Add(rulesetname)
            ' The from lines come from the first row read for each rule-set; columns 1 and 6 hold
            ' the interface and zone.
            intfname = rulesets.Item(1)
            zname = rulesets.Item(6)
            srczone = ""
            If intfname <> "UA" Then
                srczone = "from interface " & intfname & ";"
            End If
            ' With interface ge-0/0/0 and zone trust the text is 'from interface ge-0/0/0;'
            ' followed, on a new line at 15 spaces, by 'from zone trust;'. When both are 'UA' the
            ' line stays blank.
            If zname <> "UA" Then
                If srczone <> "" Then
                    srczone = srczone & vbCrLf & Space(15) & "from zone " & zname & ";"
                Else
                    srczone = "from zone " & zname & ";"
                End If
            End If
            ' Each rule-set block sits at 10 spaces, and the rule blocks from
            ' function_toretruledetails_forstaticnat are nested inside it at 15.
            routers = routers & vbCrLf & _
            Space(10) & "rule-set " & rulesetname & " {" & vbCrLf & _
                               Space(15) & srczone & vbCrLf & _
                               function_toretruledetails_forstaticnat(rulesetname, intdevnum) & vbCrLf & _
                    Space(10) & "}"
        End While
        rulesets.Close()
        ' With no rows the file gets only the 'static' braces with a blank line between them.
        staticstr = Space(5) & "static {" & vbCrLf & routers & vbCrLf & _
                Space(5) & "}"
        ' OpenMode.Output truncates the file, and PrintLine adds a line end after the text.
        FileOpen(findfilenum, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(findfilenum, staticstr)
        FileClose(findfilenum)
    End Sub

    ''' <summary>
    ''' Writes the DHCP pool of the current device as a 'System Services dhcp' block to
    ''' config_stmt.txt, overwriting it. Only the first DHCP_Details_temp row for the device is
    ''' used. With no row the file is overwritten with just an empty line.
    ''' </summary>
    Private Sub save_dhcpinfo_tofile()
        Dim findfilenum As Integer
        Dim dhcpinfo As String = ""
        Dim intdevnum As Integer
        Dim dhcpinfocmd As OleDbCommand
        Dim dhcpdet As OleDbDataReader
        findfilenum = FileSystem.FreeFile()
        intdevnum = function_toretdevicenumber(system_device)
        dhcpinfocmd = New OleDbCommand("select * from DHCP_Details_temp where ref=" & intdevnum, con)
        dhcpdet = dhcpinfocmd.ExecuteReader
        If dhcpdet.HasRows Then
            dhcpdet.Read()
            ' Columns map as follows: 0 pool name, 1 and 2 low and high address, 8 maximum and 6
            ' default lease time, 3 name server, 5 domain name, 4 router and 9 server identifier.
            ' Values go in as read, with no 'UA' check.
            dhcpinfo = Space(5) & "System Services dhcp {" & vbCrLf & _
            Space(10) & "pool " & dhcpdet.Item(0) & " {" & vbCrLf & _
            Space(15) & "address-range low " & dhcpdet.Item(1) & ";" & vbCrLf & _
            Space(15) & "address-range high " & dhcpdet.Item(2) & ";" & vbCrLf & _
            Space(15) & "maximum-lease-time " & dhcpdet.Item(8) & ";" & vbCrLf & _
            Space(15) & "default-lease-time " & dhcpdet.Item(6) & ";" & vbCrLf & _
            Space(15) & "name-server {" & vbCrLf & _
            Space(20) & dhcpdet.Item(3) & ";" & vbCrLf & _
            Space(15) & "}" & vbCrLf & _
            Space(15) & "domain-name {" & vbCrLf & _
            Space(20) & dhcpdet.Item(5) & ";" & vbCrLf & _
            Space(15) & "}" & vbCrLf & _
            Space(15) & "router {" & vbCrLf & _
            Space(20) & dhcpdet.Item(4) & ";" & vbCrLf & _
            Space(15) & "}" & vbCrLf & _
            Space(15) & "server-identifier " & dhcpdet.Item(9) & ";" & vbCrLf & _
            Space(10) & "}" & vbCrLf & _
            Space(5) & "}"
        End If
        dhcpdet.Close()
        FileOpen(findfilenum, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(findfilenum, dhcpinfo)
        FileClose(findfilenum)
    End Sub
    ''' <summary>
    ''' Returns the rule blocks of one static NAT rule-set for device intdevnum, reading columns 2,
    ''' 3 and 4 as rule name, destination address and prefix. Rows whose rule name is 'UA' are left
    ''' out, so a rule-set row without a rule adds nothing. With no rules the result is empty.
    ''' </summary>
    Private Function function_toretruledetails_forstaticnat(ByVal strrulesetname As String, ByVal intdevnum As Integer) As String
        Dim retruledetailscmd As OleDbCommand
        Dim retruledetails As OleDbDataReader
        Dim raddress As String
        Dim rprefix As String
        Dim rulename As String = ""
        Dim rbig As String = ""
        Dim strsmall As String = ""
        retruledetailscmd = New OleDbCommand("select * from staticnat_temp where ref=" & intdevnum & " and ruleset_name=? and rule_name<>'UA'", con)
        retruledetailscmd.Parameters.AddWithValue("@ruleset_name", If(strrulesetname, ""))
        retruledetails = retruledetailscmd.ExecuteReader
        While retruledetails.Read
            strsmall = ""
            rbig = ""
            raddress = retruledetails.Item(3)
            rprefix = retruledetails.Item(4)
            If raddress <> "UA" Then
                strsmall = "destination-address " & raddress & ";"
            End If
            If rprefix <> "UA" Then
                rbig = "static-nat prefix " & rprefix & ";"
            End If
            rulename = rulename & vbCrLf & _
                        Space(15) & "rule " & retruledetails.Item(2) & "{" & vbCrLf & _
                        Space(20) & "match {" & vbCrLf & _
                        Space(25) & strsmall & vbCrLf & _
                         Space(20) & "}" & vbCrLf & _
                         Space(20) & "then {" & vbCrLf & _
                          Space(25) & rbig & vbCrLf & _
                          Space(20) & "}" & vbCrLf & _
                    Space(15) & "}"
        End While
        retruledetails.Close()
        Return rulename
    End Function

    ''' <summary>
    ''' Each time the console gets focus, the state of cmdlabmanual is set from mnulabmanual: the
    ''' button is enabled when the flag is False and disabled when it is True.
    ''' </summary>
    Private Sub txtconsole_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtconsole.GotFocus
        If mnulabmanual = False Then
            If cmdlabmanual.Enabled = False Then
                cmdlabmanual.Enabled = True
            End If
        ElseIf mnulabmanual = True Then
            cmdlabmanual.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handles Enter, Tab and the history keys before KeyPress runs. It reads the current console
    ''' line from the RTF text, and Up and Down replace that line with the prompt plus an entry of
    ''' cmdhis, using uparrow_cmd as the shared position. While from_down is set, an Up press only
    ''' clears it, and from_up does the same for Down. Nothing after the Enter and Tab setup runs
    ''' while delete, ping or telnet output is showing.
    ''' </summary>
    Private Sub txtconsole_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtconsole.KeyDown
        Dim c As String
        Dim cmd() As String
        Dim cline As String
        Call condition_progressbarcheckfor_consolelab()
        txtconsole.ReadOnly = False
        ' The Enter paragraph goes in here, before KeyPress reads the line, as RichEdit does it;
        ' Mono's box would put it in after KeyPress, and a Tab on KeyDown.
        If e.KeyCode = Keys.Return Then txtconsole.SelectedText = vbLf
        e.Handled = (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Tab)
        If del_response = True Or ping_res_display = True Or telnet_res_display = True Then
            Exit Sub
        End If
        ' Without any RTF paragraph mark there is no line to read, so the key is ignored.
        If InStr(txtconsole.Rtf, "\par") = 0 Then
            Exit Sub
        End If
        ' The pieces between '\par' marks are lines, and the piece before the last is taken as the
        ' current line. It is trimmed only when the last piece is not empty; for 'a\par set\par'
        ' the pieces are 'a', ' set' and '', so cline is ' set' as it stands.
        cmd = Split(Trim(console_rtf()), "\par")
        If cmd(UBound(cmd)) <> "" Then
            cline = cmd(UBound(cmd) - 1)
            cline = cline.Trim
        Else
            cline = cmd(UBound(cmd) - 1)
        End If
        If e.KeyCode = Keys.Up And not_first_cmd = True Then
            If from_down = True Then
                from_down = False
            Else
                ' The position is clamped to one past the last entry before stepping back. With
                ' cmdhis ending at index 2 and uparrow_cmd at 5, it becomes 3, then 2, and
                ' cmdhis(2) is shown.
                If uparrow_cmd > UBound(cmdhis) Then
                    uparrow_cmd = UBound(cmdhis) + 1
                End If
                uparrow_cmd = uparrow_cmd - 1
                If uparrow_cmd >= 0 Then
                    ' All but the last Len(cline) characters are kept, and the whole text is
                    ' replaced so that the line becomes the prompt plus the history entry.
                    c = Strings.Left(txtconsole.Text, Len(txtconsole.Text) - Len(cline))
                    txtconsole.SelectionStart = 0
                    txtconsole.SelectionLength = Len(txtconsole.Text)
                    txtconsole.SelectedText = c & cli_prompt & cmdhis(uparrow_cmd)
                End If
                ' The caret stays at the end of the replaced line.
                e.Handled = True
            End If
        ElseIf e.KeyCode = Keys.Down And not_first_cmd = True Then
            If from_up = True Then
                from_up = False
            Else
                ' A position below 0 is raised to 0 before stepping, so after Up has reached -1
                ' the next Down shows cmdhis(1). Past the last entry nothing is replaced.
                If uparrow_cmd < 0 Then
                    uparrow_cmd = 0
                End If
                uparrow_cmd = uparrow_cmd + 1
                If uparrow_cmd <= UBound(cmdhis) Then
                    c = Strings.Left(txtconsole.Text, Len(txtconsole.Text) - Len(cline))
                    txtconsole.SelectionStart = 0
                    txtconsole.SelectionLength = Len(txtconsole.Text)
                    txtconsole.SelectedText = c & cli_prompt & cmdhis(uparrow_cmd)
                End If
                ' END moves the caret to the end of the replaced text.
                SendKeys.Send("{END}")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Routes typed characters by code to their handlers: 13 for Enter, 9 or 32 for Tab or Space,
    ''' 63 for a question mark and 8 for Backspace. These run only when neither ping nor telnet
    ''' output is showing, while 3 (Ctrl+C) is handled only while ping output shows.
    ''' </summary>
    Private Sub txtconsole_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtconsole.KeyPress
        Dim asciival As Integer

        ' top_levelcmds is refilled on every key press, with 'run' at both index 3 and index 4.
        top_levelcmds(0) = "edit"
        top_levelcmds(1) = "set"
        top_levelcmds(2) = "top"
        top_levelcmds(3) = "run"
        top_levelcmds(4) = "run"

        If InStr(txtconsole.Rtf, "\par") = 0 Then
            Exit Sub
        End If
        asciival = Convert.ToInt32(e.KeyChar)
        If asciival = Keys.Return And ping_res_display = False And telnet_res_display = False Then

            Call procfor_keyascii13()

        ElseIf (asciival = Keys.Tab Or asciival = Keys.Space) And ping_res_display = False And telnet_res_display = False Then

            Call procfor_keyascii9and32(asciival)

        ElseIf asciival = 63 And ping_res_display = False And telnet_res_display = False Then

            Call procfor_keyascii63()
        ElseIf asciival = Keys.Back And not_bkspace = False And ping_res_display = False And telnet_res_display = False Then

            Call procfor_keyascii8()
        ElseIf asciival = Keys.Back And not_bkspace = True And ping_res_display = False And telnet_res_display = False Then

            ' When not_bkspace is set, this Backspace skips procfor_keyascii8 and the flag is
            ' cleared, so only one press is skipped.
            not_bkspace = False
        ElseIf asciival = 3 And ping_res_display = True Then

            Call procfor_keyascii3()
        End If
        ' Enter is already in the box; a key its handler has dealt with is not put in.
        e.Handled = (asciival = Keys.Return Or drop_keychar)
        ' Both flags are reset after a dropped key so they do not affect the next one.
        If drop_keychar Then not_bkspace = False : drop_keychar = False
    End Sub

    ''' <summary>
    ''' Moving the mouse over the console re-enables cmdlabmanual when mnulabmanual is False; unlike
    ''' GotFocus, this handler never disables the button.
    ''' </summary>
    Private Sub txtconsole_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtconsole.MouseMove
        If mnulabmanual = False Then
            If cmdlabmanual.Enabled = False Then
                cmdlabmanual.Enabled = True
            End If
        End If
    End Sub
End Class
