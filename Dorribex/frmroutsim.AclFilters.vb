' Turns tokens parsed from a command line (the commands array) into rows of OLE DB temp tables
' keyed by device number, then renders those rows as indented, brace-structured configuration text
' in config_stmt.txt. Filter commands go from procto_update_acltable to update_ACL_table, which
' first calls check_termnameexists so that a filter/term row exists before one of its columns is
' updated. save_acldet_tofile later reads those rows back, grouped by filter. Source NAT pools and
' rule sets are rendered by save_sourcenatpool_tofile and save_sourcenatdet_file; the latter gets
' each set's rules from function_toretruledetails. All methods share the open connection con and
' the current device name system_device, and each save method overwrites the same output file.
Imports System.Data.OleDb
Imports Juniper.JuniperConfig.CLI
Imports Juniper.JuniperConfig.CLI.JuniperCLI
Imports System.Management

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves the current device's number, then passes the filter name from token 4 to
    ''' update_ACL_table. The number comes from a LIKE match on system_device, and only the first
    ''' row is taken; with no match, Read returns False and reading column 0 throws.
    ''' </summary>
    Private Sub procto_update_acltable()
        Dim d_cmd As OleDbCommand
        Dim d_read As OleDbDataReader
        Dim intdevnum As Integer
        Dim stremployee As String
        stremployee = commands(4)
        ' OLE DB binds the ? placeholders by position, so the @names are ignored and only the
        ' order in which parameters are added matters.
        d_cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ' Nothing is replaced by an empty string before binding, so a missing name is matched or
        ' stored as ''.
        d_cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        d_read = d_cmd.ExecuteReader()
        d_read.Read()
        intdevnum = d_read(0)
        d_read.Close()
        ' The integer device number is concatenated into the SQL text, while the filter name goes
        ' through a parameter.
        d_cmd = New OleDbCommand("select * from ACL_temp where filter_name=? and ref=" & intdevnum, con)
        d_cmd.Parameters.AddWithValue("@filter_name", If(stremployee, ""))
        d_read = d_cmd.ExecuteReader()

        ' Both outcomes call update_ACL_table with the same arguments; creating a missing term row
        ' is left to check_termnameexists.
        If d_read.HasRows = False Then
            update_ACL_table(stremployee, intdevnum)
        Else
            update_ACL_table(stremployee, intdevnum)
        End If
        d_read.Close()

    End Sub

    ''' <summary>
    ''' Applies one term-level setting from the tokens to this filter's row for the device. Token 5
    ''' must be non-empty, token 6 is the term name, token 7 selects 'from' or 'then', token 8 names
    ''' the field or action, and token 9 holds the value. Nothing is written when token 5 is empty
    ''' or token 7 is neither keyword.
    ''' </summary>
    Private Sub update_ACL_table(ByVal filtname As String, ByVal intdevnum As Integer)
        Dim d_cmd As OleDbCommand
        Dim strtername, strthen_action As String
        strthen_action = ""
        If commands(5) <> "" Then
            strtername = commands(6)
            ' Must run before any update: the UPDATE statements only change an existing row keyed
            ' by filter, device and term, and they affect zero rows if the term was never
            ' inserted.
            check_termnameexists(filtname, intdevnum, strtername)
            If commands(7) = "from" Then

                If commands(8) = "source-address" Then
                    Dim strsaddr() As String
                    Dim stradd, strsmask As String
                    strsaddr = Split(commands(9), "/")
                    stradd = strsaddr(0)
                    strsmask = If(strsaddr.Length > 1, strsaddr(1), "")
                    d_cmd = New OleDbCommand("update ACL_temp set SAddr=?,SMask=? where filter_name=? and ref=" & intdevnum & " and term_name=?", con)
                    d_cmd.Parameters.AddWithValue("@SAddr", If(stradd, ""))
                    d_cmd.Parameters.AddWithValue("@SMask", If(strsmask, ""))
                    d_cmd.Parameters.AddWithValue("@filter_name", If(filtname, ""))
                    d_cmd.Parameters.AddWithValue("@term_name", If(strtername, ""))
                    d_cmd.ExecuteNonQuery()

                ElseIf commands(8) = "destination-address" Then
                    ' Same split as the source branch, but it writes DAddr and DMask.
                    Dim strdaddr() As String
                    Dim strdadd, strdmask As String
                    strdaddr = Split(commands(9), "/")
                    strdadd = strdaddr(0)
                    strdmask = If(strdaddr.Length > 1, strdaddr(1), "")
                    d_cmd = New OleDbCommand("update ACL_temp set DAddr=?,DMask=? where filter_name=? and ref=" & intdevnum & " and term_name=?", con)
                    d_cmd.Parameters.AddWithValue("@DAddr", If(strdadd, ""))
                    d_cmd.Parameters.AddWithValue("@DMask", If(strdmask, ""))
                    d_cmd.Parameters.AddWithValue("@filter_name", If(filtname, ""))
                    d_cmd.Parameters.AddWithValue("@term_name", If(strtername, ""))
                    d_cmd.ExecuteNonQuery()

                ElseIf commands(8) = "protocol" Then
                    ' Protocol and port values are stored from token 9 as given, with no checking.
                    d_cmd = New OleDbCommand("update ACL_temp set Protocol_type=? where filter_name=? and ref=" & intdevnum & " and term_name=?", con)
                    d_cmd.Parameters.AddWithValue("@Protocol_type", If(commands(9), ""))
                    d_cmd.Parameters.AddWithValue("@filter_name", If(filtname, ""))
                    d_cmd.Parameters.AddWithValue("@term_name", If(strtername, ""))
                    d_cmd.ExecuteNonQuery()

                ElseIf commands(8) = "port" Then

                    d_cmd = New OleDbCommand("update ACL_temp set port_type=? where filter_name=? and ref=" & intdevnum & " and term_name=?", con)
                    d_cmd.Parameters.AddWithValue("@port_type", If(commands(9), ""))
                    d_cmd.Parameters.AddWithValue("@filter_name", If(filtname, ""))
                    d_cmd.Parameters.AddWithValue("@term_name", If(strtername, ""))
                    d_cmd.ExecuteNonQuery()

                End If
            ElseIf commands(7) = "then" Then
                ' Only 'accept' and 'reject' map to the codes 'ac' and 'rej'. Any other action
                ' word still runs the update and stores an empty then_action.
                If commands(8) = "accept" Then
                    strthen_action = "ac"
                ElseIf commands(8) = "reject" Then
                    strthen_action = "rej"
                End If
                d_cmd = New OleDbCommand("update ACL_temp set then_action=? where filter_name=? and ref=" & intdevnum & " and term_name=?", con)
                d_cmd.Parameters.AddWithValue("@then_action", If(strthen_action, ""))
                d_cmd.Parameters.AddWithValue("@filter_name", If(filtname, ""))
                d_cmd.Parameters.AddWithValue("@term_name", If(strtername, ""))
                d_cmd.ExecuteNonQuery()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Makes sure a row for (filter, term, device) exists in ACL_temp, inserting one with only
    ''' those three columns set when none matches. Columns 0 and 1 are read as filter and term name,
    ''' and NULLs compare as empty strings. A repeated call for an existing term changes nothing, so
    ''' update_ACL_table can call it on every command.
    ''' </summary>
    Private Sub check_termnameexists(ByVal filtname As String, ByVal intdevnum As Integer, ByVal tername As String)
        Dim d_cmd As OleDbCommand
        Dim d_read As OleDbDataReader
        Dim strterm As String
        Dim strfilt As String
        Dim blnfind As Boolean
        Dim strtemp As String
        blnfind = False
        strtemp = ""
        d_cmd = New OleDbCommand("select * from ACL_temp where ref=" & intdevnum, con)
        d_read = d_cmd.ExecuteReader()
        If d_read.HasRows = True Then
            Do While d_read.Read()
                strtemp = IIf(IsDBNull(d_read(0)), "", d_read(0))
                strterm = IIf(IsDBNull(d_read(1)), "", d_read(1))
                ' The scan checks every row of this device, so a term counts as present wherever
                ' its filter's rows appear.
                If filtname = strtemp Then
                    If tername = strterm Then
                        blnfind = True
                        Exit Do
                    End If
                Else
                    Continue Do
                End If
            Loop

            ' Rows of other filters are passed over in the loop, so reaching here with blnfind
            ' False means no row of this filter has this term.
            If blnfind = False Then
                d_cmd = New OleDbCommand("insert into ACL_temp(filter_name,term_name,ref) values(?,?," & intdevnum & ")", con)
                d_cmd.Parameters.AddWithValue("@filter_name", If(filtname, ""))
                d_cmd.Parameters.AddWithValue("@term_name", If(tername, ""))
                d_cmd.ExecuteNonQuery()
            End If
        Else
            ' The device has no rows at all, so the first term is inserted directly.
            d_cmd = New OleDbCommand("insert into ACL_temp(filter_name,term_name,ref) values(?,?," & intdevnum & ")", con)
            d_cmd.Parameters.AddWithValue("@filter_name", If(filtname, ""))
            d_cmd.Parameters.AddWithValue("@term_name", If(tername, ""))
            d_cmd.ExecuteNonQuery()
        End If

        d_read.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the firewall section for the current device from ACL_temp and writes it to
    ''' config_stmt.txt. Ordering by filter_name keeps each filter's terms together; a filter header
    ''' is written on the first row and whenever the name changes, closing the previous filter
    ''' first. For rows F1/T1, F1/T2, F2/T1 the output is the firewall and family inet headers,
    ''' 'filter F1 {', the T1 and T2 details, '}', 'filter F2 {', the T1 details, then the closing
    ''' braces.
    ''' </summary>
    Private Sub save_acldet_tofile()
        Dim d_cmd As OleDbCommand
        Dim d_read As OleDbDataReader
        Dim intfileno, intdevicenumber As Integer
        Dim strwhole, strfilt, strterm, stradd, strmask, straccept, strdaddr, strdmask, strprotocoltype, strportrange As String
        Dim strwholefilterfort As String = ""
        Dim strdesc As String = ""
        Dim strterm_adressfam As String = ""
        Dim strprevfilt As String = ""
        strwhole = ""
        intfileno = FreeFile()
        intdevicenumber = function_toretdevicenumber(system_device)
        d_cmd = New OleDbCommand("select * from ACL_temp where ref=" & intdevicenumber & " order by filter_name", con)
        d_read = d_cmd.ExecuteReader()
        Do While d_read.Read()
            ' Columns are read by position: 0 filter, 1 term, 2-3 source address and mask, 4-5
            ' destination address and mask, 6 then action, 7 protocol, 8 port. Columns 1 to 8 turn
            ' NULL into an empty string before they go to functoret_termdetails.
            strfilt = d_read(0)
            strterm = IIf(IsDBNull(d_read(1)), "", d_read(1))
            stradd = IIf(IsDBNull(d_read(2)), "", d_read(2))
            strmask = IIf(IsDBNull(d_read(3)), "", d_read(3))
            strdaddr = IIf(IsDBNull(d_read(4)), "", d_read(4))
            strdmask = IIf(IsDBNull(d_read(5)), "", d_read(5))
            straccept = IIf(IsDBNull(d_read(6)), "", d_read(6))
            strprotocoltype = IIf(IsDBNull(d_read(7)), "", d_read(7))
            strportrange = IIf(IsDBNull(d_read(8)), "", d_read(8))
            ' strwhole stays empty until the first row, so it also serves as the first-row flag.
            ' Headers go into strwhole, later filter switches go into strwholefilterfort, and the
            ' two are joined after the loop.
            If strwhole = "" Then
                strwhole = Space(5) & "firewall {" & vbCrLf & Space(10) & "family inet {" & vbCrLf & Space(15) & "filter " & strfilt & " {"
            ElseIf strfilt <> strprevfilt Then
                strwholefilterfort = strwholefilterfort & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "filter " & strfilt & " {"
            End If
            strprevfilt = strfilt
            strwholefilterfort = strwholefilterfort & vbCrLf & functoret_termdetails(strterm, stradd, strmask, strdaddr, strdmask, straccept, strprotocoltype, strportrange)
        Loop
        strwhole = strwhole & strwholefilterfort

        d_read.Close()
        ' These closing lines are appended even when the device has no rows, so an empty result
        ' writes a blank line followed by three closing braces.
        strwhole = strwhole & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

        ' OpenMode.Output truncates the file, so this replaces whatever any other save method
        ' wrote there.
        FileOpen(intfileno, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(intfileno, strwhole)
        FileClose(intfileno)
    End Sub

    ''' <summary>
    ''' Writes only the device's source NAT pool blocks, wrapped in 'source {', to config_stmt.txt.
    ''' In sourcenatpool_temp, column 0 is the pool name, columns 1 and 2 give the address range,
    ''' and column 4 is a Boolean that adds 'port no-translation;'. With no rows the file holds just
    ''' an empty source block.
    ''' </summary>
    Private Sub save_sourcenatpool_tofile()

        Dim intfileno, intdevicenumber As Integer
        intfileno = FreeFile()
        Dim cmdtempcmd As OleDbCommand
        Dim cmdtempread As OleDbDataReader
        Dim strtempdet As String = ""

        Dim strwh As String

        Dim boltemp4 As Boolean

        Dim strtemp5 As String = ""

        intdevicenumber = function_toretdevicenumber(system_device)

        cmdtempcmd = New OleDbCommand("select * from sourcenatpool_temp where ref=" & intdevicenumber, con)
        cmdtempread = cmdtempcmd.ExecuteReader()
        Do While cmdtempread.Read()

            ' Column 4 is converted to Boolean; when it is False, an empty indented line is still
            ' written after the address block.
            boltemp4 = cmdtempread(4)

            If boltemp4 = True Then
                strtemp5 = "port no-translation;"
            Else
                strtemp5 = ""
            End If

            strtempdet = strtempdet & vbCrLf & Space(10) & "pool " & cmdtempread(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & cmdtempread(1) & " to " & cmdtempread(2) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & strtemp5 & vbCrLf & Space(10) & "}"

        Loop
        cmdtempread.Close()
        strwh = Space(5) & "source {" & vbCrLf & strtempdet & vbCrLf & Space(5) & "}"

        FileOpen(intfileno, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(intfileno, strwh)
        FileClose(intfileno)

    End Sub

    ''' <summary>
    ''' Writes the full source NAT section for the device: the same pool blocks as
    ''' save_sourcenatpool_tofile, then one rule-set block for each distinct set name in
    ''' sourcenat_temp. In that table the value 'UA' marks an unset field, which is left out of the
    ''' output.
    ''' </summary>
    Private Sub save_sourcenatdet_file()
        Dim intfileno, intdevicenumber As Integer
        intfileno = FreeFile()

        Dim strwh, strpools, strtempdet, strtemp, strtemprule, stradd, strdaddr, strinterface, strto, strfrom As String
        strwh = ""
        strpools = ""
        strtempdet = ""
        Dim cmdtempcmd As OleDbCommand
        Dim cmdtempread As OleDbDataReader

        Dim boltemp4 As Boolean

        Dim strtemp5 As String = ""
        Dim strsetsdone As String = ""
        strtemp = ""
        intdevicenumber = function_toretdevicenumber(system_device)

        cmdtempcmd = New OleDbCommand("select * from sourcenatpool_temp where ref=" & intdevicenumber, con)
        cmdtempread = cmdtempcmd.ExecuteReader()
        Do While cmdtempread.Read()

            boltemp4 = cmdtempread(4)

            If boltemp4 = True Then
                strtemp5 = "port no-translation;"
            Else
                strtemp5 = ""
            End If

            ' Same layout as save_sourcenatpool_tofile, so a change to the pool format has to be
            ' made in both places.
            strpools = strpools & vbCrLf & Space(10) & "pool " & cmdtempread(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & cmdtempread(1) & " to " & cmdtempread(2) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & strtemp5 & vbCrLf & Space(10) & "}"

        Loop
        cmdtempread.Close()

        'Create a command to extract values from sourcenat_temp table
        cmdtempcmd = New OleDbCommand("select * from sourcenat_temp where ref=" & intdevicenumber, con)
        cmdtempread = cmdtempcmd.ExecuteReader()
        Do While cmdtempread.Read()
            ' A rule set has a row per rule; its block, which lists all of its rules, is written
            ' once, from its first row.
            If InStr(strsetsdone, "|" & cmdtempread(0) & "|") > 0 Then Continue Do
            ' Names are stored between pipes, as in '|rs1||rs2|', so a search for '|rs1|' does not
            ' match a set named rs10.
            strsetsdone = strsetsdone & "|" & cmdtempread(0) & "|"
            strtemp5 = ""
            strtemprule = cmdtempread(0)
            ' Set-level fields come only from the set's first row: column 1 is written as 'from
            ' zone', column 2 as 'from interface' and column 3 as 'to zone'. A field equal to 'UA'
            ' is skipped.
            strfrom = cmdtempread(1)
            strto = cmdtempread(2)
            strinterface = cmdtempread(3)

            If strfrom <> "UA" Then
                strtemp5 = "from zone " & strfrom & ";"

            End If

            ' Each present field after the first starts a new line at indent 15, which matches the
            ' indent given to the first field in the rule-set block. For columns trust, UA,
            ' untrust the result is 'from zone trust;' and then 'to zone untrust;'.
            If strto <> "UA" Then
                If strtemp5 <> "" Then
                    strtemp5 = strtemp5 & vbCrLf & Space(15) & "from interface " & strto & ";"
                Else
                    strtemp5 = "from interface " & strto & ";"
                End If
            End If

            If strinterface <> "UA" Then
                If strtemp5 <> "" Then
                    strtemp5 = strtemp5 & vbCrLf & Space(15) & "to zone " & strinterface & ";"
                Else
                    strtemp5 = "to zone " & strinterface & ";"
                End If
            End If

            ' Each rule set yields one rule-set block named from column 0, with that set's rules
            ' filled in by function_toretruledetails.
            strtempdet = strtempdet & vbCrLf & Space(10) & "rule-set " & cmdtempread(0) & "{" & vbCrLf & Space(15) & strtemp5 & vbCrLf & function_toretruledetails(strtemprule, intdevicenumber) & vbCrLf & Space(10) & "}"

        Loop
        cmdtempread.Close()
        ' When pools exist, they come before the rule sets inside the single source block.
        If strpools <> "" Then
            strwh = Space(5) & "source {" & vbCrLf & strpools & vbCrLf & strtempdet & vbCrLf & Space(5) & "}"
        Else
            strwh = Space(5) & "source {" & vbCrLf & strtempdet & vbCrLf & Space(5) & "}"
        End If

        FileOpen(intfileno, App_path() & "\config_stmt.txt", OpenMode.Output)

        PrintLine(intfileno, strwh)
        FileClose(intfileno)

    End Sub

    ''' <summary>
    ''' Builds the rule blocks for one rule set from sourcenat_temp, skipping rows whose rule_name
    ''' is 'UA'. Column 4 gives the rule name, columns 5 and 6 the match source and destination
    ''' addresses, and column 7 the source-nat action. A 'UA' in columns 5 to 7 leaves that part
    ''' out, which leaves an empty line inside match or then. Returns an empty string when no rows
    ''' qualify.
    ''' </summary>
    Private Function function_toretruledetails(ByVal strrulesetname As String, ByVal intdevnum As Integer) As String
        Dim strtogether, strtemp3, strtemp6, stradd, strdaddr, strinterface As String
        Dim cmdtempcmd As OleDbCommand
        Dim cmdtempread As OleDbDataReader
        strtogether = ""
        strtemp3 = ""
        strtemp6 = ""
        cmdtempcmd = New OleDbCommand("select * from sourcenat_temp where ref=" & intdevnum & " and ruleset_name=? and rule_name<>" & "'" & "UA" & "'", con)
        cmdtempcmd.Parameters.AddWithValue("@ruleset_name", If(strrulesetname, ""))
        cmdtempread = cmdtempcmd.ExecuteReader()
        Do While cmdtempread.Read()
            strtemp3 = ""
            strtemp6 = ""
            stradd = cmdtempread(5)
            strdaddr = cmdtempread(6)
            strinterface = cmdtempread(7)

            If stradd <> "UA" Then
                strtemp3 = "source-address " & stradd & ";"
            End If
            If strdaddr <> "UA" Then
                If strtemp3 <> "" Then
                    strtemp3 = strtemp3 & vbCrLf & Space(25) & "destination-address " & strdaddr & ";"
                Else
                    strtemp3 = "destination-address " & strdaddr & ";"
                End If
            End If
            If strinterface <> "UA" Then
                ' 'interface' and 'off' become keywords inside source-nat. Any other value is
                ' taken as a pool name, so 'p1' gives 'source-nat {', 'pool {', 'p1;', '}', '}' at
                ' indents 25, 30, 35, 30 and 25.
                If strinterface = "interface" Then
                    strtemp6 = "source-nat {" & vbCrLf & Space(30) & "interface;" & vbCrLf & Space(25) & "}"
                ElseIf strinterface = "off" Then
                    strtemp6 = "source-nat {" & vbCrLf & Space(30) & "off;" & vbCrLf & Space(25) & "}"
                Else
                    strtemp6 = "source-nat {" & vbCrLf & Space(30) & "pool {" & vbCrLf & Space(35) & strinterface & ";" & vbCrLf & Space(30) & "}" & vbCrLf & Space(25) & "}"
                End If
            End If

            ' The first lines of strtemp3 and strtemp6 get indent 25 here; their later lines carry
            ' their own indent.
            strtogether = strtogether & vbCrLf & Space(15) & "rule " & cmdtempread(4) & "{" & vbCrLf & Space(20) & "match {" & vbCrLf & Space(25) & strtemp3 & vbCrLf & Space(20) & "}" & vbCrLf & Space(20) & "then {" & vbCrLf & Space(25) & strtemp6 & vbCrLf & Space(20) & "}" & vbCrLf & Space(15) & "}"

        Loop
        cmdtempread.Close()

        Return strtogether
    End Function

    ''' <summary>
    ''' Records which filter is bound to an interface in one direction, then calls
    ''' save_aclappliedinterface_tofile. Token 1 is the interface name, token 7 is 'input' or
    ''' 'output', and token 8 is the filter name. For an existing (device, interface) row only that
    ''' direction's column is updated, so input and output filters build up on one row; otherwise a
    ''' new row is inserted. Any other direction word writes nothing, but the save call still runs.
    ''' </summary>
    Private Sub procto_update_firewallinterfacedet()
        Dim intdevnum As Integer
        Dim strintname As String
        Dim d_cmd As OleDbCommand
        Dim d_read As OleDbDataReader
        Dim strepart As String

        strintname = commands(1)
        intdevnum = function_toretdevicenumber(system_device)
        d_cmd = New OleDbCommand("select * from ACLfilterinout_temp where ref=" & intdevnum & " and int_name=?", con)
        d_cmd.Parameters.AddWithValue("@int_name", If(strintname, ""))
        d_read = d_cmd.ExecuteReader()
        If d_read.HasRows = True Then
            If commands(7) = "input" Then
                d_cmd = New OleDbCommand("update ACLfilterinout_temp set filter_input=? where ref=" & intdevnum & " and int_name=?", con)
                d_cmd.Parameters.AddWithValue("@filter_input", If(commands(8), ""))
                d_cmd.Parameters.AddWithValue("@int_name", If(strintname, ""))
                d_cmd.ExecuteNonQuery()
            ElseIf commands(7) = "output" Then
                d_cmd = New OleDbCommand("update ACLfilterinout_temp set filter_output=? where ref=" & intdevnum & " and int_name=?", con)
                d_cmd.Parameters.AddWithValue("@filter_output", If(commands(8), ""))
                d_cmd.Parameters.AddWithValue("@int_name", If(strintname, ""))
                d_cmd.ExecuteNonQuery()
            End If
        Else
            If commands(7) = "input" Then
                d_cmd = New OleDbCommand("insert into ACLfilterinout_temp(int_name,filter_input,ref) values(?,?," & intdevnum & ")", con)
                d_cmd.Parameters.AddWithValue("@int_name", If(strintname, ""))
                d_cmd.Parameters.AddWithValue("@filter_input", If(commands(8), ""))
                d_cmd.ExecuteNonQuery()
            ElseIf commands(7) = "output" Then
                d_cmd = New OleDbCommand("insert into ACLfilterinout_temp(int_name,filter_output,ref) values(?,?," & intdevnum & ")", con)
                d_cmd.Parameters.AddWithValue("@int_name", If(strintname, ""))
                d_cmd.Parameters.AddWithValue("@filter_output", If(commands(8), ""))
                d_cmd.ExecuteNonQuery()
            End If
        End If

        d_read.Close()

        save_aclappliedinterface_tofile(strintname)
    End Sub
End Class
