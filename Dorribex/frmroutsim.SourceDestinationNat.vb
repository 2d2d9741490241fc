' Stores source and destination NAT settings, taken from the tokens of one command in the shared
' commands array, in per-device temporary tables, and writes destination NAT configuration text to
' a file. The handlers read tokens by position: commands(4) is the rule-set or pool name and
' commands(6) the rule name. Every row is keyed by ref, the device number. Rule handlers first
' call a check routine that makes sure a row exists for the rule-set and rule, so their later
' UPDATE has a row to change. The file writers rebuild the destination block from the tables and
' overwrite config_stmt.txt in the application folder.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits Form
#Region "firewall"
    ''' <summary>
    ''' Makes sure sourcenat_temp has a row for rule-set commands(4) and rule commands(6) on this
    ''' device, so the updates in update_sourcenatfor_rule match a row.
    ''' </summary>
    Private Sub check_rulename_exists(ByVal intdevnum As Integer)
        Dim dr As OleDbDataReader
        Dim dr2 As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim cmd2 As OleDbCommand
        Dim rulesetname As String
        Dim objvalue As String
        Dim bool_foundrecord As Boolean
        ' All of the device's rows are read, and the loop stops at the first one that settles the
        ' case.
        cmd = New OleDbCommand("select * from sourcenat_temp where ref=" & intdevnum, con)
        dr2 = cmd.ExecuteReader
        Do While dr2.Read
            objvalue = IIf(IsDBNull(dr2(0)), "", dr2(0))
            ' The variable rulesetname holds the fifth column, which is compared with "UA" and
            ' with the rule name commands(6), not with the rule-set name.
            rulesetname = IIf(IsDBNull(dr2(4)), "", dr2(4))
            If objvalue = commands(4) Then
                ' A matching row whose fifth column is "UA" gets its rule_name set to commands(6)
                ' instead of a new row being added. The UPDATE changes every row of that rule-set
                ' for the device, not only the row that was read.
                If rulesetname = "UA" Then
                    cmd2 = New OleDbCommand("update sourcenat_temp set rule_name=? where ref=" & intdevnum & " and ruleset_name=?", con)
                    cmd2.Parameters.AddWithValue("?", commands(6))
                    cmd2.Parameters.AddWithValue("?", commands(4))
                    cmd2.ExecuteNonQuery()
                    bool_foundrecord = True
                    Exit Do
                ElseIf rulesetname <> "UA" And rulesetname = commands(6) Then
                    bool_foundrecord = True
                    Exit Do
                End If
            Else
                Continue Do
            End If
        Loop
        dr2.Close()
        ' No row matched, either because the rule-set is absent or because it has other rules. A
        ' new row joins the rule-set and rule. For example, rule-set rs1 holding only rule r1,
        ' followed by a command for r2, ends with two rs1 rows.
        If bool_foundrecord = False Then
            cmd2 = New OleDbCommand("insert into sourcenat_temp(ruleset_name,rule_name,ref)" & "values(?,?," & intdevnum & ")", con)
            cmd2.Parameters.AddWithValue("?", commands(4))
            cmd2.Parameters.AddWithValue("?", commands(6))
            cmd2.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Applies one rule statement to the source NAT row that matches the device and rule name.
    ''' commands(7) picks the clause: "match" or "then".
    ''' </summary>
    Private Sub update_sourcenatfor_rule(ByVal intdevnum As Integer)
        Dim cmd As OleDbCommand
        Dim actname As String
        check_rulename_exists(intdevnum)
        ' For "match", commands(8) names the field and commands(9) gives its value. For example, a
        ' "source-address" token followed by a prefix stores that prefix in source_add. Any other
        ' commands(8) value changes nothing.
        If commands(7) = "match" Then
            If commands(8) = "source-address" Then
                cmd = New OleDbCommand("update sourcenat_temp set source_add=? where ref=" & intdevnum & " and rule_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(9))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            ElseIf commands(8) = "destination-address" Then
                cmd = New OleDbCommand("update sourcenat_temp set dest_add=? where ref=" & intdevnum & " and rule_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(9))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(7) = "then" Then
            ' The actions "interface" and "off" are stored as literal text in then_action.
            If commands(9) = "interface" Then
                actname = "interface"
                cmd = New OleDbCommand("update sourcenat_temp set then_action= '" & actname & "' where ref=" & intdevnum & " and rule_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            ElseIf commands(9) = "off" Then
                actname = "off"
                cmd = New OleDbCommand("update sourcenat_temp set then_action= '" & actname & "' where ref=" & intdevnum & " and rule_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            ElseIf commands(9) = "pool" Then
                cmd = New OleDbCommand("update sourcenat_temp set then_action=? where ref=" & intdevnum & " and rule_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(10))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or updates the device's source NAT pool named commands(4). commands(5) selects an
    ''' address range or the port flag.
    ''' </summary>
    Private Sub update_sourcenatpool_table(ByVal intdevnum As Integer)
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from sourcenatpool_temp where ref=" & intdevnum & " and pool_name=?", con)
        cmd.Parameters.AddWithValue("?", commands(4))
        dr = cmd.ExecuteReader
        ' HasRows chooses between UPDATE and INSERT, so each device keeps at most one row per pool
        ' name through this path.
        If dr.HasRows = True Then
            If commands(5) = "address" Then
                ' The address form reads the range start from commands(6) and the end from
                ' commands(8). The token between them, commands(7), is not read.
                cmd = New OleDbCommand("update sourcenatpool_temp set from_address=?, to_address=? where ref=" & intdevnum & " and pool_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(8))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            ElseIf commands(5) = "port" Then
                ' The port form only sets port_notrans to true and leaves the addresses as they
                ' are.
                cmd = New OleDbCommand("update sourcenatpool_temp set port_notrans=true where ref=" & intdevnum & " and pool_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            End If
        Else
            If commands(5) = "address" Then
                cmd = New OleDbCommand("insert into sourcenatpool_temp(pool_name,from_address,to_address,ref)" & "values(?,?,?," & intdevnum & ")", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(8))
                cmd.ExecuteNonQuery()
            ElseIf commands(5) = "port" Then
                ' Concatenating the Boolean into the SQL puts the literal text True in the VALUES
                ' list.
                cmd = New OleDbCommand("insert into sourcenatpool_temp(pool_name,port_notrans,ref)" & "values(?," & True & "," & intdevnum & ")", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            End If

        End If
        ' The reader from the existence check stays open until both branches have run.
        dr.Close()
    End Sub
    Private Function check_rulesetexists(ByVal tblname As String, ByVal intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        check_rulesetexists = False
        ' Every row returned for the device is compared with commands(4). A device with
        ' no rows gives False.
        cmd = New OleDbCommand("select ruleset_name from " & tblname & " where ref=" & intdevnum, con)
        dr = cmd.ExecuteReader
        Do While dr.Read()
            If commands(4) = dr(0) Then check_rulesetexists = True
        Loop
        dr.Close()
    End Function
    ''' <summary>
    ''' Entry point for destination NAT commands on the current device. commands(3) chooses
    ''' "rule-set" or "pool", and an empty commands(3) does nothing.
    ''' </summary>
    Private Sub update_destinationnat_table()
        Dim devnum As Integer
        Dim cmd As OleDbCommand
        devnum = function_toretdevicenumber(system_device)
        If commands(3) <> "" Then
            If commands(3) = "rule-set" Then
                ' Both branches handle "from" and "rule" the same way. The only difference is that
                ' a new rule-set first gets a row holding just its name, so the "from" UPDATE has
                ' a row to change.
                If check_rulesetexists("destnat_temp", devnum) Then
                    If commands(5) = "from" Then
                        If commands(6) = "zone" Then
                            ' The zone or interface name in commands(7) is written to every row of
                            ' the rule-set, including its rule rows.
                            cmd = New OleDbCommand("update destnat_temp set from_zonename=? where ref=" & devnum & " and ruleset_name=?", con)
                            cmd.Parameters.AddWithValue("?", commands(7))
                            cmd.Parameters.AddWithValue("?", commands(4))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "interface" Then
                            cmd = New OleDbCommand("update destnat_temp set from_interfacename=? where ref=" & devnum & " and ruleset_name=?", con)
                            cmd.Parameters.AddWithValue("?", commands(7))
                            cmd.Parameters.AddWithValue("?", commands(4))
                            cmd.ExecuteNonQuery()
                        End If

                    ElseIf commands(5) = "rule" Then
                        update_destnatfor_rule(devnum)
                    End If
                Else
                    cmd = New OleDbCommand("insert into destnat_temp (ruleset_name,ref) values(?," & devnum & ")", con)
                    cmd.Parameters.AddWithValue("?", commands(4))
                    cmd.ExecuteNonQuery()
                    If commands(5) = "from" Then
                        If commands(6) = "zone" Then
                            cmd = New OleDbCommand("update destnat_temp set from_zonename=? where ref=" & devnum & " and ruleset_name=?", con)
                            cmd.Parameters.AddWithValue("?", commands(7))
                            cmd.Parameters.AddWithValue("?", commands(4))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "interface" Then
                            cmd = New OleDbCommand("update destnat_temp set from_interfacename=? where ref=" & devnum & " and ruleset_name=?", con)
                            cmd.Parameters.AddWithValue("?", commands(7))
                            cmd.Parameters.AddWithValue("?", commands(4))
                            cmd.ExecuteNonQuery()
                        End If

                    ElseIf commands(5) = "rule" Then
                        update_destnatfor_rule(devnum)
                    End If
                End If
            ElseIf commands(3) = "pool" Then
                ' After each pool change the pool list is written straight to the file.
                update_destnatpool_table(devnum)
                save_destnatpool_tofile()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or updates the destination pool named commands(4). commands(6) holds the address
    ''' range.
    ''' </summary>
    Private Sub update_destnatpool_table(ByVal intdevnum As Integer)
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand("select * from destnatpool_temp where ref=" & intdevnum & " and pool_name=?", con)
        cmd.Parameters.AddWithValue("?", commands(4))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            ' A non-empty commands(7) means a port follows, and the port is taken from
            ' commands(8). For example, the tokens "port" and a port number give dest_port that
            ' number. Without them, the UPDATE leaves dest_port unchanged and the INSERT omits it.
            If commands(7) <> "" Then
                cmd = New OleDbCommand("update destnatpool_temp set destadd_range=?, dest_port=? where ref=" & intdevnum & " and pool_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(8))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update destnatpool_temp set destadd_range=? where ref=" & intdevnum & " and pool_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.ExecuteNonQuery()
            End If
        Else
            If commands(7) <> "" Then
                cmd = New OleDbCommand("insert into destnatpool_temp(pool_name,destadd_range,dest_port,ref)" & "values(?,?,?," & intdevnum & ")", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(8))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into destnatpool_temp(pool_name,destadd_range,ref)" & "values(?,?," & intdevnum & ")", con)
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            End If
        End If
        dr.Close()
    End Sub

    ''' <summary>
    ''' Same pattern as update_sourcenatfor_rule, applied to destnat_temp: the ensure-row step runs
    ''' first, then "match" sets dest_port or dest_addr from commands(9).
    ''' </summary>
    Private Sub update_destnatfor_rule(ByVal intdevnum As Integer)
        Dim cmd As OleDbCommand
        check_rulename_existsfordestinationnat(intdevnum)
        If commands(7) = "match" Then
            If commands(8) = "destination-port" Then
                cmd = New OleDbCommand("update destnat_temp set dest_port=? where ref=" & intdevnum & " and rule_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(9))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            ElseIf commands(8) = "destination-address" Then
                cmd = New OleDbCommand("update destnat_temp set dest_addr=? where ref=" & intdevnum & " and rule_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(9))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(7) = "then" Then
            ' Only the "pool" action is handled, and it stores the pool name from commands(10).
            If commands(9) = "pool" Then
                cmd = New OleDbCommand("update destnat_temp set dest_poolname=? where ref=" & intdevnum & " and rule_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(10))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same check as check_rulename_exists, but in destnat_temp the rule name is the fourth column
    ''' (index 3).
    ''' </summary>
    Private Sub check_rulename_existsfordestinationnat(ByVal intdevnum As Integer)
        Dim dr As OleDbDataReader
        Dim dr2 As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim cmd2 As OleDbCommand
        Dim rulesetname As String
        Dim objvalue As String
        Dim bool_foundrecord As Boolean
        cmd = New OleDbCommand("select * from destnat_temp where ref=" & intdevnum, con)
        dr2 = cmd.ExecuteReader
        Do While dr2.Read
            objvalue = IIf(IsDBNull(dr2(0)), "", dr2(0))
            ' As in the source version, rulesetname holds the rule-name column, which is compared
            ' with "UA" and commands(6).
            rulesetname = IIf(IsDBNull(dr2(3)), "", dr2(3))
            If objvalue = commands(4) Then
                If rulesetname = "UA" Then
                    cmd2 = New OleDbCommand("update destnat_temp set rule_name=? where ref=" & intdevnum & " and ruleset_name=?", con)
                    cmd2.Parameters.AddWithValue("?", commands(6))
                    cmd2.Parameters.AddWithValue("?", commands(4))
                    cmd2.ExecuteNonQuery()
                    bool_foundrecord = True
                    Exit Do
                ElseIf rulesetname <> "UA" And rulesetname = commands(6) Then
                    bool_foundrecord = True
                    Exit Do
                End If
            Else
                Continue Do
            End If
        Loop
        dr2.Close()
        If bool_foundrecord = False Then
            cmd2 = New OleDbCommand("insert into destnat_temp(ruleset_name,rule_name,ref)" & "values(?,?," & intdevnum & ")", con)
            cmd2.Parameters.AddWithValue("?", commands(4))
            cmd2.Parameters.AddWithValue("?", commands(6))
            cmd2.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Writes every destination pool of the current device as a nested block. Indentation is 5
    ''' spaces for destination, 10 for each pool, 15 for address and 20 for the entry.
    ''' </summary>
    Private Sub save_destnatpool_tofile()
        Dim intfreeFile As Integer
        Dim stripgeneratedfile As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim destip As String
        Dim destport As Integer
        Dim poolsubstr As String
        Dim devicenumber As Integer
        intfreeFile = FreeFile()
        poolsubstr = ""
        devicenumber = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from destnatpool_temp where ref=" & devicenumber, con)
        dr = cmd.ExecuteReader
        Do While dr.Read
            ' Columns 1 and 2 are read without DBNull checks, so every pool row needs a range and
            ' a port value. A pool saved without a port therefore relies on dest_port defaulting
            ' to a value.
            destip = dr(1)
            destport = dr(2)
            ' A port of 0 leaves out the " port" suffix. For example, pool p1 with port 8080 gives
            ' a line "<range> port 8080;", while port 0 gives "<range>;".
            If destport <> 0 Then
                poolsubstr = poolsubstr & vbCrLf & Space(10) & "pool " & dr(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & destip & " port " & destport & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"
            Else
                poolsubstr = poolsubstr & vbCrLf & Space(10) & "pool " & dr(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & destip & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"

            End If
        Loop
        dr.Close()

        stripgeneratedfile = Space(5) & "destination {" & vbCrLf & poolsubstr & vbCrLf & Space(5) & "}"
        ' OpenMode.Output truncates the file, so each call replaces what either writer put there
        ' before.
        FileOpen(intfreeFile, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intfreeFile, stripgeneratedfile)
        FileClose(intfreeFile)
    End Sub
  
    ''' <summary>
    ''' Builds the full destination block: the pool blocks first, as in save_destnatpool_tofile,
    ''' then one block per rule-set, with rule contents from function_toretruledetails_fordestnat.
    ''' It then overwrites config_stmt.txt.
    ''' </summary>
    Private Sub save_destnationnatdet_file()
        Dim intfreeFile As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim poolsubstr As String
        Dim rulesubstr As String
        Dim formatdestnat_sourcefile As String
        Dim destintname As String
        Dim destinterface As String
        Dim destport As Integer
        Dim destzone As String
        Dim destinterface_zone As String
        Dim destiname As String
        Dim destiinterface As String

        Dim devicenumber As Integer

        poolsubstr = ""
        rulesubstr = ""
        formatdestnat_sourcefile = ""
        destiname = ""
        destinterface_zone = ""


        intfreeFile = FreeFile()
        devicenumber = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from destnatpool_temp where ref=" & devicenumber, con)
        dr = cmd.ExecuteReader
        Do While dr.Read
            destintname = dr(1)
            destport = dr(2)
            If destport <> 0 Then
                poolsubstr = poolsubstr & vbCrLf & Space(10) & "pool " & dr(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & destintname & " port " & destport & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"
            Else
                poolsubstr = poolsubstr & vbCrLf & Space(10) & "pool " & dr(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & destintname & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"
            End If
        Loop
        dr.Close()

        cmd = New OleDbCommand("select * from destnat_temp where ref=" & devicenumber, con)
        dr = cmd.ExecuteReader
        Do While dr.Read
            ' In each destnat_temp row, column 0 is the rule-set name, column 1 the from-zone and
            ' column 2 the from-interface.
            destiname = dr(0)
            destinterface = dr(1)
            destiinterface = dr(2)
            ' The zone/interface text is reset for each row so values do not carry over from the
            ' previous rule-set.
            destinterface_zone = ""
            ' "UA" in these columns means the line is left out. With both columns set, the zone
            ' line comes first and the interface line follows on a new line, indented by 15
            ' spaces.
            If destinterface <> "UA" Then
                destinterface_zone = "from zone " & destinterface & ";"
            End If
            If destiinterface <> "UA" Then
                If destinterface_zone <> "" Then
                    destinterface_zone = destinterface_zone & vbCrLf & Space(15) & "from interface " & destiinterface & ";"
                Else
                    destinterface_zone = "from interface " & destiinterface & ";"
                End If

            End If
            ' Each rule-set is written once. The search text ends with "{", so a name such as "a"
            ' does not match "rule-set ba{". Only the first row read for a rule-set supplies its
            ' from lines, and later rows with the same name are skipped.
            If InStr(rulesubstr, "rule-set " & dr(0) & "{") = 0 Then
                rulesubstr = rulesubstr & IIf(rulesubstr <> "", vbCrLf, "") & Space(10) & "rule-set " & dr(0) & "{" & vbCrLf & Space(15) & destinterface_zone & vbCrLf & function_toretruledetails_fordestnat(destiname, devicenumber) & vbCrLf & Space(10) & "}"
            End If

        Loop
        dr.Close()
        ' When there are no pools, only the rule-set blocks go inside the destination braces.
        If poolsubstr <> "" Then
            formatdestnat_sourcefile = Space(5) & "destination {" & vbCrLf & poolsubstr & vbCrLf & rulesubstr & vbCrLf & Space(5) & "}"
        Else
            formatdestnat_sourcefile = Space(5) & "destination {" & vbCrLf & rulesubstr & vbCrLf & Space(5) & "}"
        End If
        FileOpen(intfreeFile, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intfreeFile, formatdestnat_sourcefile)
        FileClose(intfreeFile)
    End Sub

#End Region
End Class
