' Handles the configuration-mode verbs of a simulated router command line (import policy checks,
' rename, rollback, run, save, set and top) plus a whitespace normaliser for typed input. Most
' verbs take the current edit level from cmd_banner, where "[edit protocols rip]" yields
' "protocols rip", join it with the typed words, add a leading keyword and pass the result to
' statementpath_check, whose Boolean result gates any follow-up. The verbs share form-level state:
' cmd_banner, cmd_status, cmd_response, the mode flag switched between "om" and "cm", and the
' OleDb connection con. Rollback and save move configuration through jconfig_*.jcf text files
' under App_path() and through paired *_roll and *_temp tables, and save expects jconfig_tmp.jcf
' to be readable when it runs.
Imports Juniper.DataBaseRoutines
Imports System.io
Imports System.Net.Sockets

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    'added on 07/08/09


#Region "Show Interface"




#End Region

#Region "Version"

#End Region

#Region "End"

#End Region
#Region "Sub"

#End Region


#Region "Show"

#End Region
#Region "Set"

#End Region
#Region "Rename"

#End Region


#Region "Load"

#End Region

#Region "Save"


#End Region

#Region "Top"


#End Region


#Region "Import"
    ''' <summary>
    ''' Rebuilds the Device table as a copy of Device_def, then looks up the row whose name equals
    ''' user_device to set dev_used_ind and device_cat. When no row matches, those two fields keep
    ''' whatever values they had before.
    ''' </summary>
    Private Sub fetch_devicedet()
        Dim dev_ind As Integer
        Dim dev_name, dev_cat As String
        ' Clearing the table first keeps repeated calls from piling up duplicate device rows.
        Dim cmd As New OleDb.OleDbCommand("delete * from Device", con)
        Dim rdr As OleDb.OleDbDataReader
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("select * from Device_def", con)
        rdr = cmd.ExecuteReader
        While rdr.Read
            ' Columns are read by position: 0 is the index, 1 the category and 2 the device name,
            ' so Device_def must keep that column order.
            dev_ind = rdr.Item(0)
            dev_cat = rdr.Item(1)
            dev_name = rdr.Item(2)

            cmd = New OleDb.OleDbCommand("INSERT INTO device (Dev_Index,Dev_Cat,Device_Name) VALUES (?,?,?)", con)
            cmd.Parameters.AddWithValue("?", dev_ind)
            cmd.Parameters.AddWithValue("?", dev_cat)
            cmd.Parameters.AddWithValue("?", dev_name)

            cmd.ExecuteNonQuery()
        End While
        rdr.Close()

        cmd = New OleDb.OleDbCommand("select * from Device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", If(user_device, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then

            rdr.Read()
            dev_used_ind = rdr.Item(0)
            device_cat = rdr.Item(1)

        End If
        rdr.Close()
    End Sub

    ''' <summary>
    ''' Decides whether routes from the named neighbour pass its import policies. Policies are
    ''' walked in neigh_index order and their terms in match_index order, and the first term whose
    ''' protocol rows are all "rip" decides the result. For example, if term t1 lists rip and ospf
    ''' and term t2 lists only rip with a reject action, t1 fails at ospf and t2 makes the result
    ''' False.
    ''' </summary>
    Public Function import_check(ByVal strNeighName As String) As Boolean

        Dim all_rip As Boolean
        Dim result2 As Boolean
        Dim local_dev As Integer


        Dim rdr As OleDb.OleDbDataReader
        Dim obj As OleDb.OleDbCommand


        obj = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ' The dev_names lookup uses LIKE, so wildcard characters in system_device are honoured.
        ' The Read result is not tested, so a matching dev_names row is expected to exist.
        obj.Parameters.AddWithValue("?", If(system_device, ""))
        rdr = obj.ExecuteReader
        rdr.Read()
        local_dev = rdr.Item("dev_num")
        rdr.Close()
        obj = New OleDb.OleDbCommand("SELECT import_policy from neighbors_pmt where neighbor_name = ? AND dev_num = ? order by neigh_index ", con)
        obj.Parameters.AddWithValue("?", If(strNeighName, ""))
        obj.Parameters.AddWithValue("?", local_dev)

        rdr = obj.ExecuteReader
        If rdr.HasRows = True Then


            While rdr.Read


                ' The term query is not DISTINCT, so a term with several match rows is visited
                ' once per row. The outcome for that term is the same each time.
                obj = New OleDb.OleDbCommand("SELECT term_name from from_matchconditions_pmt where policy_name = ? AND dev_num = ? order by match_index ", con)
                obj.Parameters.AddWithValue("?", rdr.Item(0))
                obj.Parameters.AddWithValue("?", local_dev)
                Dim rdr1 As OleDb.OleDbDataReader
                rdr1 = obj.ExecuteReader
                If rdr1.HasRows = True Then
                    While rdr1.Read

                        obj = New OleDb.OleDbCommand("SELECT protocol from from_matchconditions_pmt where policy_name = ? and term_name = ? and dev_num = ? order by match_index ", con)
                        obj.Parameters.AddWithValue("?", rdr.Item(0))
                        obj.Parameters.AddWithValue("?", rdr1.Item(0))
                        obj.Parameters.AddWithValue("?", local_dev)


                        Dim rdr3 As OleDb.OleDbDataReader
                        rdr3 = obj.ExecuteReader
                        ' all_rip starts True, so a term with no protocol rows counts as an
                        ' all-rip term and decides the result.
                        all_rip = True

                        While rdr3.Read

                            If rdr3.Item(0) <> "rip" Then

                                all_rip = False
                                Exit While

                            End If

                        End While

                        rdr3.Close()
                        If all_rip = True Then

                            obj = New OleDb.OleDbCommand("SELECT flowcontrol_action from then_actions_pmt where policy_name = ? and term_name = ? and dev_num = ? order by actions_index ", con)
                            obj.Parameters.AddWithValue("?", rdr.Item(0))
                            obj.Parameters.AddWithValue("?", rdr1.Item(0))
                            obj.Parameters.AddWithValue("?", local_dev)
                            Dim rdr2 As OleDb.OleDbDataReader
                            rdr2 = obj.ExecuteReader

                            If rdr2.HasRows Then
                                rdr2.Read()
                                ' A first action of "accept" gives True and "reject" gives False.
                                ' Any other action leaves result2 at its earlier value, which is
                                ' False unless it was set before.
                                If rdr2.Item(0) = "accept" Then
                                    result2 = True

                                ElseIf rdr2.Item(0) = "reject" Then

                                    result2 = False
                                End If

                            Else

                                ' A matching term with no then-actions is treated as accepted.
                                result2 = True


                            End If

                            Exit While
                        End If

                    End While

                    rdr1.Close()

                    ' Carries the inner early exit out to the policy loop, so later policies are
                    ' never consulted once a term has decided.
                    If all_rip = True Then
                        Exit While

                    End If


                Else
                    ' A policy with no terms at all ends the check at once with acceptance,
                    ' without looking at later policies.
                    result2 = True
                    rdr1.Close()
                    rdr.Close()
                    Return (result2)

                End If

            End While
            rdr.Close()

        Else
            ' A neighbour with no import policy is accepted. If policies exist but no term is
            ' all-rip, result2 keeps its default of False.
            result2 = True
            rdr.Close()

        End If

        Return (result2)

    End Function
#End Region

#Region "Rename"
    ''' <summary>
    ''' Turns "rename &lt;path&gt; to &lt;new&gt;" into a rename check on the full path, then a set
    ''' check on the new path. For example, at "[edit]", "rename x y z to z w" checks "rename x y
    ''' z". The first word of the new part, z, is found at position 3 of that path, so "set x y z w"
    ''' is built from path words 1 to 2 followed by the new words.
    ''' </summary>
    Private Sub rename_check(ByVal cmd_typed As String)


        Dim parts() As String
        Dim orgname, newname, temp As String
        Dim schar() As String
        Dim i As Integer
        Dim statement As String = ""
        Dim snar() As String
        Dim j As Integer

        ' Splits on the word "to" between spaces, so exactly one occurrence of the word is
        ' accepted.
        parts = Split(cmd_typed, " to ")
        If Not UBound(parts) >= 1 Then
            cmd_status = "syntax error, expecting to."

        ElseIf UBound(parts) > 1 Then
            cmd_status = "syntax error, can be rennamed only once."

        Else


            orgname = parts(0)


            newname = parts(1)
            ' Stripping the first and last characters assumes cmd_banner is a bracketed string of
            ' at least two characters, such as "[edit]".
            temp = Strings.Left(cmd_banner, Len(cmd_banner) - 1)

            temp = Strings.Right(temp, Len(temp) - 1)
            schar = Split(temp, " ")

            ' Only words after "edit" form the current path. At "[edit]" there is one word, so
            ' statement stays empty.
            If UBound(schar) > 0 Then
                statement = schar(1)
                For i = 2 To UBound(schar)
                    statement = statement & " " & schar(i)
                Next
            End If

            parts = Split(orgname, " ")
            ' A one-word left side, such as the bare verb, is kept as it stands. Otherwise the
            ' verb is replaced by the edit path when there is one, and simply dropped when there
            ' is none.
            If UBound(parts) > 0 Then

                If statement <> "" Then

                    orgname = statement
                    For i = 1 To UBound(parts)
                        orgname = orgname & " " & parts(i)
                    Next

                Else

                    orgname = parts(1)
                    For i = 2 To UBound(parts)

                        orgname = orgname & " " & parts(i)
                    Next
                End If
            End If

            orgname = "rename " & orgname
            orgname = Trim(orgname)
            ' Splitting on single spaces and rejoining rebuilds the text with one space between
            ' each word.
            schar = Split(orgname, " ")
            orgname = schar(0)

            For i = 1 To UBound(schar)
                orgname = orgname & " " & schar(i)
            Next

            If statementpath_check(orgname) Then

                newname = Trim(newname)
                snar = Split(newname, " ")
                ' The search runs over the words of the original path, including "rename" at index
                ' 0. If the new part's first word is not found, newname keeps the typed text
                ' unchanged.
                For j = 0 To UBound(schar)
                    If schar(j) = snar(0) Then
                        newname = schar(1)
                        For i = 2 To j - 1
                            newname = newname & " " & schar(i)
                        Next
                        For i = 0 To UBound(snar)
                            newname = newname & " " & snar(i)
                        Next

                        Exit For
                    End If

                Next

                newname = "set " & newname


                If statementpath_check(newname) Then
                End If

            End If
        End If

    End Sub
#End Region

#Region "Roolback"
    ''' <summary>
    ''' Restores the last committed configuration. It is accepted only as the single word at the top
    ''' "[edit]" level and only after a commit has set blnCommited.
    ''' </summary>
    Public Sub roolback_check(ByVal cmd_typed As String)
        Dim cmd1 As String
        Dim parts() As String
        Dim obj As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader

        parts = Split(cmd_typed, " ")
        ' With Or, either a non-top banner or any extra word, as in "rollback 1", rejects the
        ' command.
        If cmd_banner <> "[edit]" Or UBound(parts) > 0 Then

            cmd_status = "Command not found"

        Else

            If blnCommited = False Then

                cmd_status = "The configuration has not been yet comitted to rollback"

            Else

                Dim fileReader As Integer
                Dim fileWriter As Integer
                Dim fileReader1 As Integer
                Dim strline As String

                fileReader = FreeFile()


                ' The saved committed text is copied line by line into both jconfig_tmp.jcf and
                ' jconfig_tmp1.jcf. Output mode truncates each target first, so their earlier
                ' contents are replaced.
                FileOpen(fileReader, App_path() & "\jconfig_roolback.jcf", OpenMode.Input)


                fileWriter = FreeFile()


                FileOpen(fileWriter, (App_path() & "\jconfig_tmp.jcf"), OpenMode.Output)

                fileReader1 = FreeFile()


                FileOpen(fileReader1, (App_path() & "\jconfig_tmp1.jcf"), OpenMode.Output)
                config_modified = True


                Do While Not EOF(fileReader)

                    strline = LineInput(fileReader)

                    PrintLine(fileWriter, strline)
                    PrintLine(fileReader1, strline)

                Loop

                FileClose(fileReader)

                FileClose(fileWriter)

                FileClose(fileReader1)
                ' Each *_temp table is emptied and then refilled from its *_roll partner.
                obj = New OleDb.OleDbCommand("DELETE * from interface_details_temp", con)
                obj.ExecuteNonQuery()


                obj = New OleDb.OleDbCommand("SELECT * From interface_details_roll", con)
                rdr = obj.ExecuteReader

                While rdr.Read

                    cmd1 = "INSERT INTO interface_details_temp (interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,interface_group,dev_num) VALUES(?,?,?,?,?,?,?,?,?,?)"

                    obj = New OleDb.OleDbCommand(cmd1, con)
                    ' Columns are taken by position, and position 9 is skipped, so
                    ' interface_details_roll must keep its column order. Its ten chosen columns
                    ' map in order onto the named insert columns.
                    For Each col As Integer In New Integer() {0, 1, 2, 3, 4, 5, 6, 7, 8, 10}
                        obj.Parameters.AddWithValue("?", rdr.Item(col))
                    Next
                    obj.ExecuteNonQuery()


                End While

                rdr.Close()
                obj = New OleDb.OleDbCommand("DELETE * from static_routes_temp", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("SELECT * From static_routes_roll", con)
                rdr = obj.ExecuteReader

                While rdr.Read

                    cmd1 = "INSERT INTO static_routes_temp(dest_ip,dest_mask,nexthop_ip,preference,metric,route_active,dev_num) VALUES (?,?,?,?,?,?,?)"

                    obj = New OleDb.OleDbCommand(cmd1, con)
                    For col As Integer = 0 To 6
                        obj.Parameters.AddWithValue("?", rdr.Item(col))
                    Next
                    obj.ExecuteNonQuery()


                End While

                rdr.Close()
                obj = New OleDb.OleDbCommand("DELETE * from from_matchconditions_temp", con)
                obj.ExecuteNonQuery()


                ' INSERT ... SELECT * copies by position, so each *_temp table needs the same
                ' column layout as its *_roll table.
                obj = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_temp SELECT * FROM from_matchconditions_roll", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("DELETE * from to_matchconditions_temp", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_temp SELECT * FROM to_matchconditions_roll", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("DELETE * from then_actions_temp", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("INSERT INTO then_actions_temp SELECT * FROM then_actions_roll", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("DELETE * from gropus_temp", con)
                obj.ExecuteNonQuery()


                obj = New OleDb.OleDbCommand("INSERT INTO gropus_temp SELECT * FROM gropus_roll", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("DELETE * from neighbors_temp", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("INSERT INTO neighbors_temp SELECT * FROM neighbors_roll", con)
                obj.ExecuteNonQuery()
                obj = New OleDb.OleDbCommand("DELETE * from area_temp", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("INSERT INTO area_temp SELECT * FROM area_roll", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_temp", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_temp SELECT * FROM ospf_interfaces_roll", con)
                obj.ExecuteNonQuery()


                obj = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_temp", con)
                obj.ExecuteNonQuery()

                obj = New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_temp SELECT * FROM ospf_neighbors_roll", con)
                obj.ExecuteNonQuery()


                cmd_status = "rollback complete"



            End If

        End If
    End Sub
#End Region
#Region "Run"
    ''' <summary>
    ''' Runs an operational command from configuration mode. It drops the leading word, for example
    ''' "run show route" becomes "show route", and checks the rest with mode set to "om".
    ''' </summary>
    Public Sub run_check(ByVal cmd_typed As String)
        Dim parts() As String
        Dim i As Integer
        mode = "om"
        parts = Split(cmd_typed, " ")


        If UBound(parts) > 0 Then
            ' With a single word there is nothing to drop, and that word itself is checked.
            cmd_typed = parts(1)
            For i = 2 To UBound(parts)
                cmd_typed = cmd_typed & " " & parts(i)
            Next


        End If

        statementpath_check(cmd_typed)
        ' mode ends as "cm" whatever it was on entry.
        mode = "cm"
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Handles "save &lt;name&gt;" at the top "[edit]" level. It copies the working text
    ''' jconfig_tmp.jcf to user_conf\&lt;name&gt;.jcf and writes the tables to a matching .tbl file
    ''' through save_tables.
    ''' </summary>
    Public Sub save_check(ByVal cmd_typed As String)
        Dim strline As String
        Dim file_name As String
        Dim index As Integer
        Dim fPath As String
        Dim firstFish As System.IO.FileStream
        Dim fileReader As Integer
        Dim fileWriter As Integer

        Dim parts() As String
        Dim fph, fp, fn As String
        Dim Suffix() As String

        Dim i As Integer
        If cmd_banner <> "[edit]" Then

            cmd_status = "Command not found"

        Else

            parts = Split(cmd_typed, " ")
            ' Exactly two words are required, so a file name can't contain spaces.
            If UBound(parts) <> 1 Then
                cmd_status = "Command not found"

            Else

                fn = parts(1)
                fph = App_path() & "\user_conf\" & fn & ".jcf"
                ' Names such as "..\x" that resolve outside user_conf are refused with the same
                ' status as a missing file.
                If Not IsInsideFolder(App_path() & "\user_conf", fph) Then
                    cmd_status = "File Not Found"
                    Exit Sub
                End If
                fPath = fph
                If Not System.IO.File.Exists(fPath) Then

                    ' The stream returned by File.Create is closed at once so that FileOpen below
                    ' can open the same file.
                    firstFish = System.IO.File.Create(fPath)
                    firstFish.Close()


                End If
                Try


                    fileReader = FreeFile()


                    FileOpen(fileReader, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)


                    fileWriter = FreeFile()


                    FileOpen(fileWriter, (App_path() & "\user_conf\" & fn & ".jcf"), OpenMode.Output)

                    config_modified = True


                    Do While Not EOF(fileReader)

                        strline = LineInput(fileReader)

                        PrintLine(fileWriter, strline)

                    Loop

                    FileClose(fileReader)

                    FileClose(fileWriter)


                    'here for the tbl file we are extracting the path and the file name from the file path
                    index = InStrRev(fph, "\")
                    ' The .tbl path keeps the folder and replaces only the last extension. For
                    ' "lab.v2", "lab.v2.jcf" splits into lab, v2 and jcf, which are rejoined as
                    ' "lab.v2." plus "tbl".
                    fp = Strings.Left(fph, index)
                    file_name = Strings.Right(fph, Len(fph) - index)
                    Suffix = Split(file_name, ".")
                    file_name = Suffix(0)
                    For i = 1 To UBound(Suffix) - 1
                        file_name = file_name & "." & Suffix(i)
                    Next

                    file_name = file_name & "."

                    file_name = fp & file_name & "tbl"

                    'this is for the db file
                    save_tables(file_name)
                Catch
                    ' Any failure while copying or saving the tables is reported as "File Not
                    ' Found".
                    cmd_status = "File Not Found"
                    FileClose(fileReader)


                    FileClose(fileWriter)

                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests whether candidate resolves to a location under baseFolder. GetFullPath resolves ".."
    ''' segments before the prefix test.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseFolder As String, ByVal candidate As String) As Boolean
        Dim fullBase As String = System.IO.Path.GetFullPath(baseFolder)
        ' The trailing separator stops a sibling folder such as "user_conf2" from passing as a
        ' folder under "user_conf".
        If Not fullBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            fullBase &= System.IO.Path.DirectorySeparatorChar
        End If
        ' The comparison ignores case, which suits Windows paths.
        Return System.IO.Path.GetFullPath(candidate).StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function
#End Region

#Region "Set"
    ''' <summary>
    ''' Prefixes the typed set arguments with the current edit path and checks "set &lt;path&gt;
    ''' &lt;args&gt;". For example, at "[edit protocols ospf]", "set area 0" becomes "set protocols
    ''' ospf area 0".
    ''' </summary>
    Private Sub set_check(ByVal cmd_typed As String)
        Dim statement As String = ""
        Dim temp As String
        Dim schar() As String
        Dim i As Integer

        cmd_response = ""


        temp = Strings.Left(cmd_banner, Len(cmd_banner) - 1)

        temp = Strings.Right(temp, Len(temp) - 1)
        schar = Split(temp, " ")

        If UBound(schar) > 0 Then
            statement = schar(1)
            For i = 2 To UBound(schar)
                statement = statement & " " & schar(i)
            Next
        End If

        schar = Split(cmd_typed, " ")
        If UBound(schar) > 0 Then
            ' The first typed word, the verb itself, is replaced by the edit path, or simply
            ' dropped when at the top level.
            If statement <> "" Then

                cmd_typed = statement
                For i = 1 To UBound(schar)
                    cmd_typed = cmd_typed & " " & schar(i)
                Next

            Else
                cmd_typed = schar(1)
                For i = 2 To UBound(schar)

                    cmd_typed = cmd_typed & " " & schar(i)
                Next
            End If
        End If
        cmd_typed = "set " & cmd_typed
        mode = "cm"
        If statementpath_check(cmd_typed) Then

        End If

        ' When up_config is set, the banner saved in cmd_banner_backup is restored and the flag is
        ' cleared, so the restore happens once.
        If up_config Then
            cmd_banner = cmd_banner_backup
            up_config = False
        End If

    End Sub

#End Region


#Region "Top"
    ''' <summary>
    ''' Handles "top" in its two forms. Bare "top" returns the banner to "[edit]", and "top
    ''' &lt;command&gt;" runs a command as if issued from the top level.
    ''' </summary>
    Public Sub top_check(ByVal cmd_typed As String)
        Dim i As Integer
        Dim parts() As String
        Dim statement As String
        Dim schar() As String
        parts = Split(cmd_typed, " ")

        If UBound(parts) = 0 Then

            cmd_banner = "[edit]"
            ' not_bkspace is set only on this bare-"top" path.
            not_bkspace = True
            Exit Sub
        End If

        cmd_response = ""
        statement = Strings.Left(cmd_banner, Len(cmd_banner) - 1)

        statement = Strings.Right(statement, Len(statement) - 1)
        schar = Split(statement, " ")
        If UBound(schar) > 0 Then

            statement = schar(1)
            For i = 2 To UBound(schar)
                statement = statement & " " & schar(i)
            Next
        End If

        If UBound(parts) > 0 Then

            If UBound(parts) > 1 Then

                ' For "top edit ..." or "top set ...", the leading "top" is dropped. Other forms
                ' reach statementpath_check with "top" still in place.
                If parts(1) = "edit" Or parts(1) = "set" Then

                    cmd_typed = parts(1)
                    For i = 2 To UBound(parts)
                        cmd_typed = cmd_typed & " " & parts(i)
                    Next
                End If

            End If

            mode = "cm"
            ' And does not short-circuit, so statementpath_check runs even when the command is not
            ' an edit. The banner is rebuilt only after an edit command that passes the check.
            If statementpath_check(cmd_typed) And parts(1) = "edit" Then
                cmd_banner = "[edit"
                ' The banner is built from the first ten entries of commands, skipping empty ones.
                ' For example, "protocols", "rip" and then blanks give "[edit protocols rip]".
                For i = 0 To 9

                    If commands(i) <> "" Then
                        cmd_banner = cmd_banner & " " & commands(i)
                    End If

                Next
                cmd_banner = cmd_banner & "]"
            End If
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Collapses tabs and runs of spaces into single spaces. For example, "a", two tabs, "b", two
    ''' spaces and "c" become "a b c" after the tab pass and the space pass. An empty or Nothing
    ''' query skips all work, so the function returns Nothing.
    ''' </summary>
    Public Function Trim_spaces(ByVal query As String) As String
        Dim parts() As String
        Dim temp As String

        Dim i As Integer


        If query <> "" Then

            parts = Split(query, Chr(9))

            ' The first piece is kept even when empty, so input that starts with whitespace keeps
            ' one leading space.
            temp = parts(0)
            For i = 1 To UBound(parts)
                If parts(i) <> "" Then
                    If Asc(parts(i)) <> 9 Then

                        temp = temp & " " & parts(i)

                    End If

                End If
            Next
            If temp <> "" Then

                ' Split with no delimiter argument splits on single spaces, and the empty pieces
                ' left by repeated spaces are dropped.
                parts = Split(temp)
                temp = parts(0)
                For i = 1 To UBound(parts)
                    If parts(i) <> "" Then
                        If Asc(parts(i)) <> 9 Then
                            temp = temp & " " & parts(i)
                        End If
                    End If
                Next

            End If

            Trim_spaces = temp

        End If

    End Function
End Class
