' Implements an edit-mode load command, a loader that fills database tables from a sectioned text
' file, and argument validators for a router simulator's command line. load_check copies a saved
' .jcf file line by line into two working files. load_tables reads the headings in angle brackets
' as table names. It numbers rows through a temporary NewCol column, fills columns from "name:
' value" lines, then drops the counter and mirrors each table into a matching temp table. Each
' *_checking function takes an identifier and a value and returns a Boolean. Several also write
' shared form state (cmd_status, ping_host, ipv6ping), and all SQL runs on the shared connection
' con.
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Management
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs only in edit mode and expects three space-separated words, the last being a file name
    ''' without extension. For example, "load override lab1" reads App_path\lab1.jcf and writes it
    ''' unchanged to jconfig_tmp.jcf and jconfig_tmp1.jcf.
    ''' </summary>
    Public Sub load_check(ByVal cmd_typed As String)
        Dim fileloadlocation, tempconfig_all, tempconfig As String
        If cmd_banner <> "[edit]" Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        Dim cmdsearch_load() As String = Split(cmd_typed, " ")
        ' UBound 2 means exactly three tokens. Split on a single space turns doubled spaces into
        ' empty tokens, so "load  override x" has four tokens and is rejected.
        If UBound(cmdsearch_load) <> 2 Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        ' The typed word is searched for inside "override", not the other way round, so any
        ' substring such as "over", "ride" or "o" passes. An empty token also passes, because
        ' InStr returns the start position for an empty search string.
        If InStr("override", cmdsearch_load(1)) = 0 Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        fileloadlocation = cmdsearch_load(2)

        Try
            ' FreeFile returns the lowest unused file number, so each file is opened before the
            ' next FreeFile call. Otherwise two calls would return the same number.
            Dim intFileNo_all As Integer = FreeFile()
            FileOpen(intFileNo_all, App_path() & "\" & fileloadlocation & ".jcf", OpenMode.Input)
            Dim intFileNo As Integer = FreeFile()
            FileOpen(intFileNo, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
            Dim intFileNo_temp As Integer = FreeFile()
            FileOpen(intFileNo_temp, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
            ' The flag is set before any line is copied, so it stays set even if the copy fails
            ' partway.
            config_modified = True
            ' Every input line is written verbatim to both working files in the same order, so the
            ' two outputs are identical copies of the source.
            While (Not EOF(intFileNo_all))
                tempconfig_all = LineInput(intFileNo_all)
                PrintLine(intFileNo, tempconfig_all)

                PrintLine(intFileNo_temp, tempconfig_all)
            End While
            cmd_status = "load complete"
            config_load = True
            FileClose(intFileNo_all)
            FileClose(intFileNo)
            FileClose(intFileNo_temp)
        Catch ex As Exception
            ' Any exception maps to this message, including failures that happen after the source
            ' file opened, such as an error while creating a working file.
            cmd_status = "File not found"

        End Try

    End Sub
    ''' <summary>
    ''' Expects a file of sections, each headed by a line such as "&lt;tablename&gt;" and followed
    ''' by "column: value" lines, with "[EOR]" closing each record. Example: "&lt;t&gt;", "a: x",
    ''' "[EOR]", "a: y", "[EOR]". The heading adds NewCol, empties t and inserts row 1; "a: x"
    ''' updates row 1; the first [EOR] inserts row 2; "a: y" updates row 2; the second [EOR] inserts
    ''' row 3. At end of file, row 3 is deleted and NewCol dropped, leaving two rows.
    ''' </summary>
    Public Sub load_tables(ByVal strFileName As String)
        Dim intFileNo As Integer
        Dim strText As String
        Dim ary() As String
        Dim strHeading As String = ""
        Dim temptable As String
        Dim linecount As Integer
        Dim first_line As Boolean
        Dim objcmd As OleDbCommand
        intFileNo = FreeFile()
        ' The file is opened before the Try, so an open failure goes straight to the caller. Once
        ' the file is open, the Finally closes it whether the import succeeds or a SQL command
        ' throws.
        FileOpen(intFileNo, strFileName, OpenMode.Input)
        Try
        linecount = 1
        first_line = True
        Do While Not EOF(intFileNo)
            strText = LineInput(intFileNo)

            ' A line containing "<" anywhere is treated as a section heading, not just one that
            ' starts with it.
            If InStr(strText, "<") = 0 Then
                If StrComp(strText, "[EOR]") = 0 Then
                    linecount = linecount + 1
                    ' Each [EOR] inserts the next row holding only its counter. The following
                    ' field lines then fill that row through UPDATE statements keyed on NewCol.
                    objcmd = New OleDbCommand("INSERT INTO " & strHeading & " (NewCol) VALUES (" & linecount & ")", con)
                    objcmd.ExecuteNonQuery()
                Else
                    ' Everything after the first colon becomes the value. A line with no colon
                    ' throws when ary(1) is read.
                    ary = Split(strText, ":", 2)
                    ary(0) = Trim(ary(0))
                    ary(1) = Trim(ary(1))
                    ' True and False are placed unquoted into the SQL as boolean literals. Every
                    ' other value goes through a parameter, so text with quotes does not alter the
                    ' statement.
                    If ary(1) = "True" Or ary(1) = "False" Then
                        objcmd = New OleDbCommand("UPDATE " & strHeading & " SET " & ary(0) & "   = " & ary(1) & " where NewCol = " & linecount, con)
                        objcmd.ExecuteNonQuery()
                    Else
                        ' OLE DB binds parameters by position, not by name, so "@value" only
                        ' labels the single ? placeholder.
                        objcmd = New OleDbCommand("UPDATE " & strHeading & " SET " & ary(0) & "   = ? where NewCol = " & linecount, con)
                        objcmd.Parameters.AddWithValue("@value", ary(1))
                        objcmd.ExecuteNonQuery()
                    End If
                End If

            Else
                '--------if there are more entries after after [EOR] the last time-----------
                If first_line = False Then
                    ' Before moving to a new section, the previous one is finished. The row
                    ' created by its last [EOR] (or row 1 if it had no records) is still empty and
                    ' is deleted, then the counter column is dropped.
                    objcmd = New OleDbCommand("DELETE * from " & strHeading & " where NewCol = " & linecount, con)
                    objcmd.ExecuteNonQuery()
                    objcmd = New OleDbCommand("ALTER TABLE " & strHeading & " DROP COLUMN NewCol", con)
                    objcmd.ExecuteNonQuery()
                    If strHeading <> "dev_names" Then
                        ' The mirror table name drops the heading's last three characters and
                        ' appends "temp". For example, "ifc_det" becomes "ifc_temp". The dev_names
                        ' table has no mirror.
                        temptable = Strings.Left(strHeading, Len(strHeading) - 3)
                        temptable = temptable & "temp"
                        objcmd = New OleDbCommand("DELETE * from " & temptable, con)
                        objcmd.ExecuteNonQuery()
                        ' The mirror is emptied first and then refilled with SELECT *. This works
                        ' only once NewCol is gone, so both tables have the same column layout.
                        objcmd = New OleDbCommand("INSERT INTO " & temptable & " SELECT * FROM " & strHeading, con)
                        objcmd.ExecuteNonQuery()


                    End If
                End If
                ' These two steps strip the first and last characters, so "<vlans>" becomes
                ' "vlans". The heading must therefore be wrapped with exactly one character on
                ' each side.
                strHeading = Strings.Left(strText, Len(strText) - 1)
                strHeading = Strings.Right(strHeading, Len(strHeading) - 1)


                ' The counter column is added on entering each section and dropped on leaving it.
                ' Existing rows are then deleted, so a load replaces the table contents instead of
                ' appending to them.
                objcmd = New OleDbCommand("ALTER TABLE " & strHeading & " ADD COLUMN NewCol Number", con)
                objcmd.ExecuteNonQuery()
                objcmd = New OleDbCommand("DELETE * from " & strHeading, con)
                objcmd.ExecuteNonQuery()
                first_line = False
                ' Row numbering restarts at 1 in every section, and row 1 is inserted at once so
                ' field lines right after the heading have a row to update.
                linecount = 1
                objcmd = New OleDbCommand("INSERT INTO " & strHeading & " (NewCol) VALUES (" & linecount & ")", con)
                objcmd.ExecuteNonQuery()
            End If
        Loop
        '----------use this to delete the last lines that were added as blank lines----------
        If first_line = False Then


            ' This repeats the section-closing cleanup for the last section, which has no
            ' following heading to trigger it. If the file contained no heading, first_line is
            ' still True and nothing runs here.
            objcmd = New OleDbCommand("DELETE * from " & strHeading & " where  NewCol = " & linecount, con)
            objcmd.ExecuteNonQuery()
            objcmd = New OleDbCommand("ALTER TABLE " & strHeading & " DROP COLUMN NewCol", con)
            objcmd.ExecuteNonQuery()
            If strHeading <> "dev_names" Then
                temptable = Strings.Left(strHeading, Len(strHeading) - 3)
                temptable = temptable & "temp"
                objcmd = New OleDbCommand("DELETE * from " & temptable, con)
                objcmd.ExecuteNonQuery()
                objcmd = New OleDbCommand("INSERT INTO " & temptable & " SELECT * FROM " & strHeading, con)
                objcmd.ExecuteNonQuery()

            End If
        End If
        Finally
            FileClose(intFileNo)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when identifier_value is the highest IPv4 address among the non-'UA'
    ''' interfaces of the device that owns it. The system_device row is excluded by device name. The
    ''' first query only seeds the running maximum with the first returned address, and the
    ''' identical second query then scans every row against it. On failure it appends a message to
    ''' cmd_status rather than replacing it.
    ''' </summary>
    Private Function routerid_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        routerid_checking_forhost = False
        Dim objcmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim maximum_routerid As String = ""
        objcmd = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name <> ? and interface_details_temp.dev_num = " & "(SELECT dev_num FROM interface_details_temp where interface_ip = ?" & " )", con)
        ' The two parameters are bound in the order of the ? marks: the device name to exclude,
        ' then the address to look up. If() turns Nothing into an empty string so a parameter
        ' value is always supplied.
        objcmd.Parameters.AddWithValue("@system_device", If(system_device, ""))
        objcmd.Parameters.AddWithValue("@identifier_value", If(identifier_value, ""))
        reader = objcmd.ExecuteReader
        ' When no row matches, the maximum stays empty. The final comparison then fails, so an
        ' address with no matching device returns False with the message.
        If reader.HasRows Then
            reader.Read()
            maximum_routerid = reader.Item("interface_ip")
        End If
        reader.Close()
        objcmd = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name <> ? and interface_details_temp.dev_num = " & "(SELECT dev_num FROM interface_details_temp where interface_ip = ?" & " )", con)
        objcmd.Parameters.AddWithValue("@system_device", If(system_device, ""))
        objcmd.Parameters.AddWithValue("@identifier_value", If(identifier_value, ""))
        reader = objcmd.ExecuteReader
        While reader.Read
            Dim tmparyone() As String
            Dim tmparytwo() As String
            Dim concat_addrone As String
            Dim concat_addrtwo As String
            tmparyone = Split(maximum_routerid, ".")
            tmparytwo = Split(reader.Item("interface_ip"), ".")
            ' Rows that do not split into exactly four dotted parts are skipped. If the seed
            ' itself is not four-part, no row can replace it.
            If UBound(tmparyone) = 3 And UBound(tmparytwo) = 3 Then
                '--------Converting IP address into 12 digit number------------
                concat_addrone = Strings.Right("00" & tmparyone(0), 3)
                concat_addrtwo = Strings.Right("00" & tmparytwo(0), 3)
                For i = 1 To 3
                    concat_addrone = concat_addrone & Strings.Right("00" & tmparyone(i), 3)
                    concat_addrtwo = concat_addrtwo & Strings.Right("00" & tmparytwo(i), 3)
                Next
                If concat_addrone < concat_addrtwo Then
                    maximum_routerid = reader.Item("interface_ip")
                End If

            End If
        End While
        reader.Close()
        ' The match is an exact string comparison, so a differently written form of the same
        ' address, such as one with leading zeros, does not count.
        If maximum_routerid = identifier_value Then
            routerid_checking_forhost = True
        Else
            cmd_status = cmd_status & "/router-id is not found"
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Treats the literal text "SPACE" as the word separator. The appended "SPACE" guarantees an
    ''' empty last element, which the loop skips by stopping at UBound - 1. For example,
    ''' "pol-1SPACEp2" becomes ["pol-1", "p2", ""] and both words are checked. An empty input gives
    ''' ["", ""], checks nothing and returns False.
    ''' </summary>
    Private Function policyname_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        policyname_checking_forhost = False
        identifier_value = identifier_value & "SPACE"
        Dim tmpary() As String
        Dim tmpone, tmptwo As String
        Dim tmpcounter, k As Integer
        Dim numflg As Boolean
        tmpary = Split(identifier_value, "SPACE")
        ' The result reflects the last word checked. The loop stops at the first word that has an
        ' invalid character or is longer than 255, leaving False. Empty words between separators
        ' are skipped without changing the result.
        For k = 0 To UBound(tmpary) - 1
            tmpone = tmpary(k)
            If tmpary(k) = "" Then
                '---------Continue back in the for loop---------

            Else
                For tmpcounter = 1 To Len(tmpary(k))

                    tmptwo = Strings.Left(tmpone, 1)
                    Dim newasci As Integer
                    newasci = Asc(tmptwo)
                    ' ASCII 48–57 are digits, 65–90 and 97–122 are letters, and 45 is the hyphen.
                    ' Any other character ends the scan of this word with numflg False.
                    If ((newasci >= 48 And newasci <= 57) Or (newasci >= 65 And newasci <= 90) Or (newasci >= 97 And newasci <= 122) Or newasci = 45) Then
                        numflg = True
                    Else
                        numflg = False
                        Exit For
                    End If
                    ' The first character is dropped on each pass, so the next iteration tests the
                    ' following character.
                    tmpone = Strings.Right(tmpone, Len(tmpone) - 1)
                Next
                '-------------Checking string for length-------------
                policyname_checking_forhost = False
                If Len(tmpary(k)) <= 255 And numflg = True Then
                    policyname_checking_forhost = True
                Else
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Accepts the value in three stages, each tried only if the previous one failed: a dotted IPv4
    ''' address, then a host name of 1–10 letters or digits (sets ping_host), then an IPv6 address
    ''' (sets ipv6ping). A valid IPv4 address leaves both flags False, which tells the caller which
    ''' form was given.
    ''' </summary>
    Private Function ipaddress_format_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        ipaddress_format_checking_forhost = False
        Dim ipcheckingary() As String
        Dim tmpipchary As String
        Dim tmptwo As String
        Dim asciivalue, i As Integer
        Dim numflg As Boolean
        Dim ipv6pingresult As Boolean
        ipcheckingary = Split(identifier_value, ".")
        ' The shared flags are cleared first so that values left by an earlier call cannot survive
        ' into this one.
        ping_host = False
        ipv6ping = False
        If UBound(ipcheckingary) = 3 Then
            For j = 0 To UBound(ipcheckingary)
                ipaddress_format_checking_forhost = False
                tmpipchary = ipcheckingary(j)
                For i = 1 To Len(ipcheckingary(j))
                    tmptwo = Strings.Left(tmpipchary, 1)
                    asciivalue = Asc(tmptwo)
                    If asciivalue >= 48 And asciivalue <= 57 Then
                        numflg = True
                    Else
                        numflg = False
                        Exit For
                    End If
                    tmpipchary = Strings.Right(tmpipchary, Len(tmpipchary) - 1)
                Next
                ' For an empty octet the character loop never runs, so numflg keeps its earlier
                ' value. The empty-string test below is what rejects input such as "1..2.3".
                If numflg = True Then
                    '----------check for additional "." in the address----------

                    If ipcheckingary(j) <> "" Then
                        '-----------Check for number for each entry in the IP address--------------
                        If ipcheckingary(j) >= 0 And ipcheckingary(j) <= 255 Then
                            ipaddress_format_checking_forhost = True
                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Else
                    Exit For
                End If

            Next
        End If
        If ipaddress_format_checking_forhost = False Then
            '-------------Check if the Ip address is hostname--------------
            ping_host = False
            tmpipchary = identifier_value
            For k = 1 To Len(identifier_value)
                tmptwo = Strings.Left(tmpipchary, 1)
                asciivalue = Asc(tmptwo)
                If ((asciivalue >= 48 And asciivalue <= 57) Or (asciivalue >= 65 And asciivalue <= 90) Or (asciivalue >= 97 And asciivalue <= 122)) Then
                    '------------0 to 9 , A to Z, a to z--------------'
                    numflg = True
                Else
                    numflg = False
                    Exit For
                End If
                tmpipchary = Strings.Right(tmpipchary, Len(tmpipchary) - 1)
            Next
            ipaddress_format_checking_forhost = False
            ' An empty value never enters the character loop and is rejected by the length test.
            ' Names of 11 or more characters are rejected even if every character is valid.
            If Len(identifier_value) > 0 And Len(identifier_value) <= 10 And numflg = True Then
                ipaddress_format_checking_forhost = True
                ping_host = True
            End If
        End If
        If ipaddress_format_checking_forhost = False Then
            ping_host = False
            ipv6ping = False
            ' The IPv6 stage runs only when both earlier stages failed, and it resets both flags
            ' before deciding.
            ipv6pingresult = validate_ipv6add_forpingcommand(identifier_value)
            If ipv6pingresult = True Then
                ipv6ping = True
                ipaddress_format_checking_forhost = True
            Else
                ipaddress_format_checking_forhost = False
            End If
        Else

        End If
    End Function
    ''' <summary>
    ''' Tries the general IPv6 check first and falls back to the loopback check only when that
    ''' fails, so either one passing is enough.
    ''' </summary>
    Private Function validate_ipv6add_forpingcommand(ByVal cmndvalue As String) As Boolean
        '----------Checking if cmndvalue is ipv6 address------------
        validate_ipv6add_forpingcommand = False
        validate_ipv6add_forpingcommand = validateipv6forpingcmd(cmndvalue)
        '----------Checking for loopback address-------------
        If validate_ipv6add_forpingcommand = False Then
            validate_ipv6add_forpingcommand = checkforloopbackaddr(cmndvalue)
        End If
    End Function
    ''' <summary>
    ''' The parameter has no declared type, so it is Object and is converted to String on
    ''' assignment. The loop counts "::" occurrences by cutting the string after each one found.
    ''' coloncount ends above zero only when at least one was found.
    ''' </summary>
    Private Function checkforloopbackaddr(ByVal straddr) As Boolean
        Dim prefixsuffxcheck, str As String
        Dim tmpstrary() As String
        Dim counter, coloncount As Integer
        str = straddr
        counter = 0
        Do While (InStr(1, str, "::") <> 0)
            coloncount = InStr(1, str, "::", CompareMethod.Text)
            str = Mid(str, coloncount + 2)
            counter = counter + 1
        Loop
        If coloncount > 0 Then
            '----------Prefix address should be ::1/---------
            tmpstrary = Split(straddr, "::")
            ' With "::" present, only the exact form "::1" passes: nothing before, "1" after, and
            ' a single "::". For example, ":::1" splits into "" and ":1" and is rejected.
            If ((tmpstrary(0) = "") And (tmpstrary(1) = "1") And (counter = 1)) Then
                checkforloopbackaddr = True
            Else
                checkforloopbackaddr = False
            End If

        Else
            If counter = 0 Then
                '---------If the prefix address doesnt have '::", then seperate the string based on :---------

                tmpstrary = Split(straddr, ":")
                '-------------First entry shoule be an integer not 0--------
                If ((UBound(tmpstrary) > 0) And (UBound(tmpstrary) = 7)) Then
                    For t = 0 To UBound(tmpstrary) - 1
                        If (Len(tmpstrary(t)) > 0 And Len(tmpstrary(t)) <= 4) Then
                            prefixsuffxcheck = Strings.Left(tmpstrary(0), 1)
                            ' For the fully written loopback address, each of the first seven
                            ' groups must be numerically 0 and the last numerically 1. For
                            ' example, "0:0:0:0:0:0:0:1" or "0000:0:0:0:0:0:0:1" keeps True
                            ' through every pass. A group that breaks this ends the loop through
                            ' the else branch.
                            If IsNumeric(tmpstrary(t)) AndAlso IsNumeric(tmpstrary(7)) AndAlso (tmpstrary(t) = 0 And tmpstrary(7) = 1) Then
                                checkforloopbackaddr = True
                            Else
                                '-----------use like operator to compare----------
                                If prefixsuffxcheck Like "[2-9 a-e A-E]" Then
                                    checkforloopbackaddr = checkforipv6_hexenry(straddr)
                                Else
                                    checkforloopbackaddr = False
                                End If
                                Exit For
                            End If
                        Else
                            checkforloopbackaddr = False
                            Exit For
                        End If
                    Next
                Else
                    checkforloopbackaddr = False
                End If

            End If
        End If
    End Function
    ''' <summary>
    ''' The counting loop leaves coloncount at the position of the last "::" found within the
    ''' remaining text. With exactly one occurrence, that is its position in the original string.
    ''' For example, "2001:db8::1" has "::" at position 9, so it takes the compressed branch.
    ''' </summary>
    Private Function validateipv6forpingcmd(ByVal strv As String) As Boolean
        Dim coloncount, counter As Integer
        Dim tmpstrprefix As String
        Dim tempstr, tmpstr1 As String
        Dim suffix_result, ipv6result As Boolean
        Dim tmpary() As String
        Dim tmpvar, i, j As Integer
        Dim curvalue, tmpartemp As String
        Dim prefixsuffxcheck As String
        Dim entrycount As Integer
        counter = 0
        Dim tmpstr As String
        tmpstr = strv
        Do While (InStr(1, tmpstr, "::") <> 0)
            coloncount = InStr(1, tmpstr, "::", CompareMethod.Text)
            tmpstr = Mid(tmpstr, coloncount + 2)
            counter = counter + 1
        Loop
        '-------------Checking for Prefix address using "::"----------------
        If coloncount > 4 And Len(strv) > 6 And counter = 1 Then
            tempstr = strv
            tmpstr1 = strv
            ' The two sides of "::" are joined with a single colon. "2001:db8::1" becomes
            ' "2001:db8:1", which splits into three groups and goes to checkforipv6_hexenry. A
            ' trailing "::" such as "2001:db8::" keeps only "2001:db8".
            tmpary = Split(tempstr, "::")
            If tmpary(1) <> "" Then
                tmpstrprefix = tmpary(0) & ":" & tmpary(1)
            Else
                tmpstrprefix = tmpary(0)
            End If
            '-------------split using : and check for each integer-----------------
            tmpary = Split(tmpstrprefix, ":")
            '--------Add one more counter as first enty in the prefix string---------
            If (((UBound(tmpary) > 0 And UBound(tmpary) <= 6))) Then
                ipv6result = checkforipv6_hexenry(tmpstrprefix)
            Else
                ipv6result = False
            End If
        Else
            '--------------------Checking for the full suffix address----------------
            tempstr = strv
            tmpstr1 = strv
            tmpary = Split(tempstr, ":")
            If (((UBound(tmpary) > 0 And UBound(tmpary) = 7))) Then
                '----------------Check 1st character of each entry , shud be an integer and not 0------------------
                entrycount = Len(tmpary(0))
                prefixsuffxcheck = Strings.Left(tmpary(0), 1)
                ipv6result = prefixsuffxcheck Like "[2-9 a-e A-E]"
                ' The first group must be exactly four characters and start with 2–9, a–e or A–E.
                ' For example, "2001:0db8:0:0:0:0:0:1" passes, while a first group starting with
                ' "f" or "0" fails.
                If ipv6result = True And entrycount = 4 Then
                    For i = 0 To UBound(tmpary)
                        curvalue = tmpary(i)
                        '-----------On each Integer check for a-f and 0-9 values------------
                        tmpvar = Len(curvalue)
                        If ((tmpvar > 0) And (tmpvar <= 4)) Then
                            For j = 1 To tmpvar
                                tmpartemp = Strings.Left(curvalue, 1)
                                ' Every character of every group must be a hex digit. The first
                                ' bad character stops the scan and the outer loop.
                                ipv6result = tmpartemp Like "[a-f 0-9 A-F]"
                                If ipv6result = False Then
                                    Exit For
                                End If
                                curvalue = Strings.Right(curvalue, Len(curvalue) - 1)
                            Next
                            If ipv6result = False Then Exit For
                        Else
                            ipv6result = False
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' ipv6result stays False when neither branch's structural tests are met, so malformed
        ' input falls through to False.
        If ipv6result = True Then
            validateipv6forpingcmd = True
        Else
            validateipv6forpingcmd = False
        End If
    End Function

    ''' <summary>
    ''' number_check runs first so the string-to-number comparisons below only see numeric text. The
    ''' dead-interval identifier gets the wider range 1–65535, and every other identifier 1–255. For
    ''' example, 300 passes only for "&lt;deadinterval_sec&gt;".
    ''' </summary>
    Private Function downupsecdeadinterval_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        downupsecdeadinterval_checking = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 255 And identifier <> "<deadinterval_sec>" Then
                downupsecdeadinterval_checking = True
            ElseIf identifier_value >= 1 And identifier_value <= 65535 And identifier = "<deadinterval_sec>" Then
                downupsecdeadinterval_checking = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts 0 or a multiple of 16 from 16 to 240, found by testing 16 * i for i = 1 to 15. For
    ''' example, 32 passes, while 24 and 256 fail.
    ''' </summary>
    Private Function stpinterface_priority_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        '-----------Values are 0,16,32,---------
        stpinterface_priority_checking = False
        If number_check(identifier_value) = True Then
            Dim multiplybyvalue As Long
            If identifier_value = 0 Then
                stpinterface_priority_checking = True
            ElseIf identifier_value > 0 Then
                For i = 1 To 15
                    multiplybyvalue = 16 * i
                    multiplybyvalue = CStr(multiplybyvalue)
                    If identifier_value = multiplybyvalue Then
                        stpinterface_priority_checking = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts 0 or a multiple of 4096 up to 61440, which is 15 * 4096. For example, 8192 (2 *
    ''' 4096) passes, while 5000 is in range but not a multiple and fails.
    ''' </summary>
    Private Function bridgepriority_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        bridgepriority_checking = False
        Dim multiplybyvalue, startingvalue As Long
        startingvalue = 4096
        If number_check(identifier_value) = True Then
            If identifier_value >= 0 And identifier_value <= 61440 Then
                If identifier_value = 0 Or identifier_value = 4096 Then
                    bridgepriority_checking = True
                ElseIf identifier_value > 4096 Then
                    For i = 2 To 15
                        multiplybyvalue = 0
                        multiplybyvalue = startingvalue * i
                        multiplybyvalue = CStr(multiplybyvalue)
                        If identifier_value = multiplybyvalue Then
                            bridgepriority_checking = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Nothing is assigned on the failing paths, so the function returns the Boolean default,
    ''' False, for non-numeric values or values outside 1–65535.
    ''' </summary>
    Private Function portnumber_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 65535 Then
                portnumber_checking = True
            End If
        End If
    End Function
    Private Function maxage_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        '-------------6 to 40------------
        maxage_checking = False
        ' number_check guards the numeric comparison, so non-numeric text returns False instead of
        ' failing conversion.
        If number_check(identifier_value) = True Then
            If identifier_value >= 6 And identifier_value <= 40 Then
                maxage_checking = True
            End If
        End If
    End Function

    Private Function hellotime_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        '------------1 to 10-----------
        hellotime_checking = False
        ' As in maxage_checking, the numeric check comes first, and both bounds are inclusive.
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 10 Then
                hellotime_checking = True
            End If
        End If
    End Function
    ''' <summary>
    ''' The allowed wattage depends on the shared device_cat: up to 18.6 for the first two
    ''' categories listed and up to 30 for the other two. Any other category returns False. No
    ''' number_check is done here, so the value must convert to a number for the comparison.
    ''' </summary>
    Private Function maxpowerwatt_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        maxpowerwatt_checking = False
        If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then
            If identifier_value >= 0 And identifier_value <= 18.6 Then
                maxpowerwatt_checking = True
            End If
        ElseIf device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
            If identifier_value >= 0 And identifier_value <= 30 Then
                maxpowerwatt_checking = True
            End If
        End If
    End Function

    Private Function vlanidlowhigh_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        vlanidlowhigh_checking = False
        '----------vlanlow and vlanhigh should be between 0-4096---------
        '----------vlanlow should not be greater than vlanhigh---------
        Dim tmparyvlan() As String
        ' Expects "low-high". For example, "10-20" passes, "20-10" fails the order test and "10"
        ' has no dash and fails. Only the first two parts are read, so "10-20-30" passes. "-5-10"
        ' has an empty first part, which is not numeric, and fails.
        tmparyvlan = Split(identifier_value, "-")
        If UBound(tmparyvlan) > 0 Then
            If IsNumeric(tmparyvlan(0)) Then
                If tmparyvlan(0) >= 0 And tmparyvlan(0) <= 4096 Then
                    If IsNumeric(tmparyvlan(1)) Then
                        If tmparyvlan(1) >= 0 And tmparyvlan(1) <= 4096 Then
                            If CDbl(tmparyvlan(1)) < CDbl(tmparyvlan(0)) Then
                                vlanidlowhigh_checking = False
                            Else
                                vlanidlowhigh_checking = True
                            End If
                        End If
                    End If
                End If
            End If
        Else
            vlanidlowhigh_checking = False
        End If

    End Function
    Private Function vlanlogicalinterface_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        vlanlogicalinterface_checking = False
        '---------First check for vlan entry exists in the vlan table, else return from here----------
        '---------If vlan entry is over, just return from here--------' 
        Dim vlancheck() As String
        ' Expects "vlan.N". The logical unit number N is checked first, and a missing unit sets
        ' the error message. Only then must the text before the dot be exactly "vlan". A value
        ' with no dot returns False without a message.
        vlancheck = Split(identifier_value, ".")
        If UBound(vlancheck) > 0 Then
            '----------Check for the vlan interface from interface table and list of all interfaces from interafce tables-----------

            If checkforlogicaintnumber(vlancheck(1)) = False Then
                vlanlogicalinterface_checking = False
                cmd_status = "This logical interface number doesnt exist, first configure it"
                Exit Function
            Else
                If vlancheck(0) = "vlan" Then
                    vlanlogicalinterface_checking = True
                End If
            End If
        End If
    End Function
    Private Function vlanname_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        vlanname_checking = False
        Dim temp_identifier_value As String
        temp_identifier_value = identifier_value
        Dim tmpone, tmptwo As String
        Dim tmpcounter, asciivalue As Integer
        Dim numflg As Boolean
        ' The scan stops at the first character that is not a letter, digit, hyphen or dot,
        ' leaving numflg False.
        For tmpcounter = 1 To Len(identifier_value)
            tmpone = Strings.Left(temp_identifier_value, 1)
            asciivalue = Asc(tmpone)
            If ((asciivalue >= 48 And asciivalue <= 57) Or (asciivalue >= 65 And asciivalue <= 90) Or (asciivalue >= 97 And asciivalue <= 122)) Then
                ''----------0 to 9,A to Z, a to z is valid in vlan name -----------
                numflg = True
            ElseIf asciivalue = 45 Or asciivalue = 46 Then
                ''----------- dash (-) and dot (.) is valid in vlan name -----------
                numflg = True
            Else
                numflg = False
                Exit For
            End If
            temp_identifier_value = Strings.Right(temp_identifier_value, Len(temp_identifier_value) - 1)
        Next
        vlanname_checking = False
        ' An empty name skips the scan entirely and is rejected by the length test.
        If Len(identifier_value) > 0 And Len(identifier_value) <= 255 And numflg = True Then
            vlanname_checking = True
        End If
    End Function
    ''' <summary>
    ''' "all" in any letter case needs at least one vlan entry. A numeric value is looked up as a
    ''' vlan id, and anything else as a vlan name. Only the name lookup sets cmd_status on failure;
    ''' the other two branches return False silently.
    ''' </summary>
    Private Function vlanidnameall_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        '------------vlanid or vlanname or all has to be in vlan table - else return--------
        '------------to run second scheme or interface setting----------'
        vlanidnameall_checking = False
        If StrComp(identifier_value, "all", CompareMethod.Text) = 0 Then
            Dim validval As Boolean
            validval = checkforvlanentry()
            If validval = True Then
                vlanidnameall_checking = True
            End If
        ElseIf number_check(identifier_value) = True Then
            Dim validval As Boolean
            validval = checkforvlanexists(identifier_value)
            If validval = True Then
                vlanidnameall_checking = True
            End If
        Else
            Dim validval As Boolean
            validval = check_vlanname_exists(identifier_value)
            If validval = True Then
                vlanidnameall_checking = True
            Else
                cmd_status = "vlan name or vlan id doesn't exist or there is no entry in the vlan database"
                vlanidnameall_checking = False
            End If
        End If
    End Function
    ''' <summary>
    ''' A non-numeric value returns False without touching cmd_status. A numeric id that is not
    ''' found sets the message.
    ''' </summary>
    Private Function vlanidnumber_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        vlanidnumber_checking = False
        If number_check(identifier_value) = True Then

            Dim validval As Boolean
            validval = checkforvlanexists(identifier_value)
            If validval = True Then
                vlanidnumber_checking = True
            Else
                cmd_status = "Vlan number doesn't exist"
                vlanidnumber_checking = False
            End If
        End If
    End Function

End Class
