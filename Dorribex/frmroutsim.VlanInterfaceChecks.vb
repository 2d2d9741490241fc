' Validates the argument values typed into the simulated device command line, one Boolean check
' per kind of value (VLAN id, keepalive interval, bandwidth, speed, IP address, names, interface
' names). The checks read form-level state set elsewhere: the tokenised command in commands, the
' device model in device_cat, the current device name in system_device and dev_used_ind. Existence
' checks query the temp tables over the open OleDb connection con, first turning system_device
' into a dev_num through dev_names. A failed check explains itself by setting or appending text to
' cmd_status, and number_check is the digit test most other checks start from.
Imports System.Windows.Forms
Imports Microsoft
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Partial Public Class frmroutsim
    Inherits Form

    ''' <summary>
    ''' The rule set depends on the first command token. For "show" any id from 0 to 4095 may be
    ''' named, and the default VLAN 1 passes without a lookup while others must already exist. For
    ''' any other command a new id is being created, so the range depends on the model in
    ''' device_cat, 1 is refused and an id that already exists is refused. A model outside both
    ''' lists always gets False.
    ''' </summary>
    Private Function vlanid_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim result As Boolean
        result = False
        If commands(0) = "show" Then
            If number_check(identifier_value) Then
                ' number_check admits only digit strings, so by here the value is never negative
                ' and only the upper bound can fail. Comparing the string with numbers converts it
                ' to a number.
                If identifier_value >= 0 And identifier_value <= 4095 Then
                    If identifier_value = 1 Then
                        result = True
                    Else
                        If Not (checkforvlanexists(identifier_value)) Then
                            result = False
                            cmd_status = "This vlan number doesn't exist in vlan database"
                        Else
                            result = True
                        End If
                    End If
                End If
            End If
        Else
            If number_check(identifier_value) Then
                If device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
                    ' The EX2200 models allow ids up to 1024, for example 1024 passes and 1025
                    ' returns False with no cmd_status message.
                    If identifier_value >= 0 And identifier_value <= 1024 Then
                        result = True

                        If identifier_value = 1 Then
                            cmd_status = "VLAN " & identifier_value & "is the default vlan give a different number"
                            result = False
                        Else
                            If checkforvlanexists(identifier_value) Then
                                cmd_status = "This Vlan number already exists,give a different number"
                                result = False
                            End If
                        End If
                    End If
                ElseIf device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
                    ' The EX3200 and EX8200 models allow ids up to 4096.
                    If identifier_value >= 0 And identifier_value <= 4096 Then
                        result = True
                        If identifier_value = 1 Then
                            cmd_status = "VLAN " & identifier_value & "is the default vlan give a different number"
                            result = False
                        Else
                            If checkforvlanexists(identifier_value) Then
                                cmd_status = "This Vlan number already exists,give a different number"
                                result = False
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Accepts a whole number of seconds from 1 to 32767, so "0", "32768" and "" all give False.
    ''' </summary>
    Private Function interface_keepaliveinterval_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim result As Boolean
        result = False
        If number_check(identifier_value) Then
            If CDbl(identifier_value) >= 1 And CDbl(identifier_value) <= 32767 Then
                result = True
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' An optional unit suffix k, m or g is stripped before the digit test. InStrRev returning the
    ''' string length means the letter is the last character, so "100m" becomes "100" and passes.
    ''' The suffix test is case-sensitive, so "100M" keeps its letter and fails. A bare "k" leaves
    ''' an empty string, which number_check rejects.
    ''' </summary>
    Private Function interface_bandwidth_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim result As Boolean
        Dim value As String
        result = False
        If InStrRev(identifier_value, "k") = Len(identifier_value) Or InStrRev(identifier_value, "m") = Len(identifier_value) Or InStrRev(identifier_value, "g") = Len(identifier_value) Then
            value = Microsoft.VisualBasic.Left(identifier_value, Len(identifier_value) - 1)
        Else
            value = identifier_value
        End If
        If number_check(value) Then
            result = True
        End If
        Return result
    End Function
    ''' <summary>
    ''' The interface type comes from the part of the second command token before the first dash,
    ''' for example "ge" from "ge-0/0/1". SONET ("so") interfaces take OC3, OC12 or OC48 in any
    ''' letter case. Ethernet-like types take 10m or 100m only: the text before the last character
    ''' must be all digits and equal 10 or 100, and the last character must be a lowercase "m". So
    ''' "100m" passes while "1000m" and "10M" fail. Any other interface type gives False.
    ''' </summary>
    Private Function interface_speed_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim result As Boolean
        Dim str() As String
        str = Split(commands(1), "-")
        If UBound(str) > 0 Then
            str(0) = str(0)
        End If
        Dim value As String
        value = Microsoft.VisualBasic.Left(identifier_value, Len(identifier_value) - 1)
        If str(0) = "so" Then
            If (StrComp(identifier_value, "OC3", vbTextCompare) = 0 Or StrComp(identifier_value, "OC12", vbTextCompare) = 0 Or StrComp(identifier_value, "OC48", vbTextCompare) = 0) Then
                result = True
            End If
        ElseIf str(0) = "fe" Or str(0) = "ge" Or str(0) = "se" Or str(0) = "fxp0" Then
            If number_check(value) Then
                result = False
                If CDbl(Microsoft.VisualBasic.Left(identifier_value, Len(identifier_value) - 1)) = 10 Or CDbl(Microsoft.VisualBasic.Left(identifier_value, Len(identifier_value) - 1)) = 100 Then
                    If Microsoft.VisualBasic.Right(identifier_value, 1) = "m" Then
                        result = True
                    End If
                End If
            End If
        End If
        Return result
    End Function
    Private Function checkfor_ipaddress_format(ByVal identifier As String, ByVal identifier_value As String) As Boolean

        Dim ipcolumvalues() As String
        Dim result As Boolean
        Dim ipvalues() As String
        Dim value As String = ""
        ' These identifiers take a plain address with no prefix, so "/5" is appended only to
        ' satisfy the prefix step. The unmodified text is kept in value for the database lookup
        ' below.
        If identifier = "<nexthop_address>" Or identifier = "<name-server-address>" Or identifier = "<area-id>" Or identifier = "<neighbor_addr>" Or identifier = "<lowhigh_address>" Or identifier = "<router_address>" Then
            value = identifier_value
            identifier_value = identifier_value & "/" & 5
        End If
        identifier_value = Replace(identifier_value, "'", "''")
        ipcolumvalues = Split(identifier_value, "/")
        Dim cmd As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        If UBound(ipcolumvalues) = 1 Then
            If number_check(ipcolumvalues(1)) Then
                If ipcolumvalues(1) >= 0 And ipcolumvalues(1) <= 32 Then
                    ipvalues = Split(ipcolumvalues(0), ".")
                    If UBound(ipvalues) = 3 Then
                        ' result is reset to False on every pass, and any octet that fails exits
                        ' the loop, so True survives only when all four octets pass. An empty
                        ' octet such as in "10..1.1" fails number_check and exits.
                        For i = 0 To UBound(ipvalues)
                            result = False
                            If Not number_check(ipvalues(i)) Then Exit For
                            If ipvalues(i) <> "" Then
                                If ipvalues(i) >= 0 And ipvalues(i) <= 255 And identifier <> "<area-id>" Then
                                    result = True
                                ElseIf identifier = "<area-id>" And ((ipvalues(i) = 0 And i <> 3) Or (ipvalues(i) >= 0 And ipvalues(i) <= 255 And i = 3)) Then
                                    result = True
                                Else
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        ' An area id may also be a single number from 0 to 255, for example "7"
                        ' becomes "7/5" and passes.
                        If identifier = "<area-id>" Then 'for area it can be 0 also
                            If number_check(ipcolumvalues(0)) Then
                                If ipcolumvalues(0) >= 0 And ipcolumvalues(0) <= 255 Then
                                    result = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' For a BGP next hop the address must be the next_interface_ip of some interface on
            ' the current device. The result of this lookup replaces the format result above, and
            ' on a miss the reason is appended to cmd_status.
            If identifier = "<nexthop_address>" And commands(1) = "bgp" Then
                cmd = New OleDb.OleDbCommand("SELECT [interface_details_temp].[interface_name] FROM interface_details_temp INNER JOIN dev_names ON [interface_details_temp].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_temp].[next_interface_ip] = ?", con)
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.Parameters.AddWithValue("?", value)
                reader = cmd.ExecuteReader
                If reader.HasRows Then
                    result = True
                Else
                    result = False
                    cmd_status = cmd_status & " or neighbor ip address is not configured"
                End If
                reader.Close()
            End If
        End If

        Return result
    End Function
    ''' <summary>
    ''' Each character is tested in turn, and the loop stops at the first disallowed one. Letters
    ''' and digits are always allowed, a dash is allowed in policy and group names, and a dot in
    ''' domain names. The length limit is 1 to 10 characters by default, 255 for policy names, 15
    ''' for domain names and 16 for group names. An empty value never enters the loop, so checkvalue
    ''' stays False and the result is False.
    ''' </summary>
    Private Function check_hostname_format(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim result As Boolean
        Dim i As Integer
        Dim checkstring As String
        Dim oneletter As String
        Dim asciivalue As Integer
        Dim checkvalue As Boolean
        Dim checkbool As Boolean = False
        checkstring = identifier_value
        For i = 1 To Len(identifier_value)
            oneletter = Microsoft.VisualBasic.Left(checkstring, 1)
            asciivalue = Asc(oneletter)
            If (asciivalue >= 48 And asciivalue <= 57) Or (asciivalue >= 65 And asciivalue <= 90) Or (asciivalue >= 97 And asciivalue <= 122) Then
                checkvalue = True
            ElseIf identifier = "<policy-name>" And asciivalue = 45 Then
                checkvalue = True
            ElseIf identifier = "<domain-name>" And asciivalue = 46 Then
                checkvalue = True
            ElseIf identifier = "<group-name>" And asciivalue = 45 Then
                checkvalue = True
            Else
                checkvalue = False
                Exit For
            End If
            checkstring = Microsoft.VisualBasic.Right(checkstring, Len(checkstring) - 1)
        Next
        result = False
        If Len(identifier_value) > 0 And (Len(identifier_value) <= 10 Or (Len(identifier_value) <= 255 And identifier = "<policy-name>") Or (Len(identifier_value) <= 15 And identifier = "<domain-name>") Or (Len(identifier_value) <= 16 And identifier = "<group-name>")) And checkvalue Then
            result = True
        End If
        'checking for particular acl is available or not
        'checking if acl is configured before applying it to interface
        If identifier = "<filter-name>" And commands(0) = "interfaces" Then
            If check_filternameexists(identifier_value) Then
                result = True
            Else
                result = False
                cmd_status = cmd_status & " firewall filter is not configured"
            End If
            ' check whether give acl name is there are not
        ElseIf identifier = "<filter-name>" And commands(0) = "clear" And commands(1) = "firewall" Then
            If check_filternameexists(identifier_value) Then
                result = True
            Else
                result = False
                cmd_status = cmd_status & " firewall filter is not configured"
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Every row matching the filter name is read, and True is returned only when the first column
    ''' of a row equals the given name as an exact string. The reader is closed on both return paths
    ''' so the shared connection can run the next command.
    ''' </summary>
    Private Function check_filternameexists(ByVal identifier_value As String) As Boolean
        Dim readercheck As OleDb.OleDbDataReader
        Dim cmdcheck As OleDb.OleDbCommand
        cmdcheck = New OleDb.OleDbCommand("select * from ACL_temp where filter_name=?", con)
        cmdcheck.Parameters.AddWithValue("?", identifier_value)
        readercheck = cmdcheck.ExecuteReader
        If readercheck.HasRows Then
            While (readercheck.Read())
                Dim str As String = CType(readercheck.Item(0), String)
                'check whether filter name in db is equal to given filter name
                If str = identifier_value Then
                    readercheck.Close()
                    Return True
                End If
            End While
        End If
        readercheck.Close()
        Return False
    End Function
    ''' <summary>
    ''' The interface must first exist for the current device in interface_details_temp, otherwise a
    ''' reason is appended to cmd_status and False is returned. An existing name is then checked by
    ''' its form. A typed name must look like type-a/b/c with a known type prefix and three
    ''' digit-only parts. "lo" must be followed by digits equal to 0, so only "lo0" passes. Names
    ''' starting with e0, Ethernet0 or ethernet0 are accepted as they stand.
    ''' </summary>
    Private Function check_intandneighname(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim result As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim asciivalue As Integer
        Dim namebool As Boolean
        Dim namestr() As String
        Dim numstr(0) As String

        Dim num As String
        cmd = New OleDb.OleDbCommand("SELECT [interface_details_temp].[interface_name] FROM interface_details_temp INNER JOIN dev_names ON [interface_details_temp].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_temp].[interface_name] = ?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        cmd.Parameters.AddWithValue("?", identifier_value)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            namestr = Split(identifier_value, "-")
            If UBound(namestr) = 1 And (StrComp(namestr(0), "so", vbTextCompare) = 0 Or StrComp(namestr(0), "fe", vbTextCompare) = 0 Or StrComp(namestr(0), "ge", vbTextCompare) = 0 Or StrComp(namestr(0), "se", vbTextCompare) = 0 Or StrComp(namestr(0), "e1", vbTextCompare) = 0 Or StrComp(namestr(0), "t1", vbTextCompare) = 0 Or StrComp(namestr(0), "t3", vbTextCompare) = 0 Or StrComp(namestr(0), "xe", vbTextCompare) = 0 Or StrComp(namestr(0), "ct1", vbTextCompare) = 0 Or StrComp(namestr(0), "ce1", vbTextCompare) = 0) Then
                numstr = Split(namestr(1), "/")
                If UBound(numstr) = 2 Then
                    ' namebool is reset for each part, and a part that is empty never enters the
                    ' inner loop, so "ge-0//1" leaves namebool False and fails.
                    For i = 0 To 2
                        namebool = False
                        num = numstr(i)
                        For j = 1 To Len(numstr(i))
                            asciivalue = Asc(Microsoft.VisualBasic.Left(num, 1))
                            If asciivalue >= 48 And asciivalue <= 57 Then
                                namebool = True
                            Else
                                namebool = False
                                Exit For
                            End If
                            num = Microsoft.VisualBasic.Right(num, Len(num) - 1)
                        Next
                        If namebool = False Then Exit For
                    Next
                    ' When dev_used_ind is 1, each of the three numbers must be 0 to 3, so
                    ' "ge-0/1/3" passes and "ge-0/0/4" fails. When it is 2, any digits pass, and
                    ' for other values the result stays False.
                    If namebool And dev_used_ind = 1 Then
                        result = True
                        For i = 0 To 2
                            If numstr(0) < 0 Or numstr(0) > 3 Or numstr(1) < 0 Or numstr(1) > 3 Or numstr(2) < 0 Or numstr(2) > 3 Then
                                result = False
                                Exit For
                            End If
                        Next
                    ElseIf namebool And dev_used_ind = 2 Then
                        result = True
                    End If
                End If
            ElseIf InStr(identifier_value, "lo") = 1 Then
                Dim str As String
                str = Microsoft.VisualBasic.Right(identifier_value, Len(identifier_value) - 2)
                namebool = False
                num = str
                For j = 1 To Len(str)
                    asciivalue = Asc(Microsoft.VisualBasic.Left(num, 1))
                    If asciivalue >= 48 And asciivalue <= 57 Then
                        namebool = True
                    Else
                        namebool = False
                        Exit For
                    End If
                    num = Microsoft.VisualBasic.Right(num, Len(num) - 1)
                Next
                If namebool Then

                    If str = 0 Then
                        result = True
                    End If
                End If
            ElseIf InStr(identifier_value, "e0") = 1 Or InStr(identifier_value, "Ethernet0") = 1 Or InStr(identifier_value, "ethernet0") = 1 Then
                result = True
            End If
            ' PoE commands override the result found above. On an EX3200-24T only ge-0/0/0 to
            ' ge-0/0/7 pass. The message is written on each non-matching pass, so it can still be
            ' set when a later port matches.
            If device_cat = "EX3200-24T" And commands(0) = "poe" Then
                For i = 0 To 7
                    If identifier_value = "ge-0/0/" & i Then
                        result = True
                        Exit For
                    Else
                        result = False
                        cmd_status = "This command is supported only for first 8 ports"
                    End If
                Next
            ElseIf device_cat = "EX2200-24P-4G" And commands(0) = "poe" Then
                ' numstr is filled only for the type-a/b/c form and otherwise holds one empty
                ' element, so the UBound test keeps numstr(1) from being read. On an EX2200-24P-4G
                ' a second number above 0 marks an uplink port and is refused.
                If UBound(numstr) >= 1 AndAlso numstr(1) > 0 Then
                    result = False
                    cmd_status = "This command is not supported for uplink ports"

                End If
            End If
        Else
            cmd_status = cmd_status & "or particular interface not found for this router/switch"
        End If
        reader.Close()
        Return result
    End Function
    ''' <summary>
    ''' Returns True only when every character is an ASCII digit 0 to 9. An empty string skips the
    ''' loop and returns False, and signs, spaces and decimal points fail, so "-1" and "1.5" are
    ''' rejected. str3 holds the character code as text and is converted back for the comparisons.
    ''' </summary>
    Function number_check(ByVal identifier_value As String) As Boolean
        Dim str1 As String
        Dim str3 As String
        Dim result As Boolean
        Dim final As String
        Dim i As Integer
        final = identifier_value
        For i = 1 To Len(identifier_value)
            str1 = Microsoft.VisualBasic.Left(final, 1)
            str3 = Asc(str1)
            If str3 >= 48 And str3 <= 57 Then
                result = True
            Else
                result = False
                Exit For
            End If
            final = Microsoft.VisualBasic.Right(final, Len(final) - 1)
        Next
        Return result
    End Function
    ''' <summary>
    ''' The first query maps system_device to its dev_num, using LIKE, and reads the first row, so
    ''' the device must already be listed in dev_names. The VLAN is then looked up by id within that
    ''' device. The result is returned through the function name.
    ''' </summary>
    Private Function checkforvlanexists(ByVal idvalue) As Boolean
        'this function checks whether a vlan is configured
        checkforvlanexists = False
        Dim reader As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        Dim devnum As Integer
        devnum = reader.Item(0)
        reader.Close()
        ' devnum is an Integer, so concatenating it adds only digits to the SQL, while the VLAN id
        ' is passed as a parameter.
        cmd = New OleDb.OleDbCommand("select * from vlan_details_temp where vlan_id=? and dev_ref=" & devnum, con)
        cmd.Parameters.AddWithValue("?", idvalue)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            checkforvlanexists = True
        Else
            checkforvlanexists = False
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Uses the same device lookup as checkforvlanexists, then reports whether the device has any
    ''' VLAN at all.
    ''' </summary>
    Private Function checkforvlanentry() As Boolean
        'this function checks whether a vlan is configured
        checkforvlanentry = False
        Dim reader As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        Dim devnum As Integer
        devnum = reader.Item("dev_num")
        reader.Close()
        cmd = New OleDb.OleDbCommand("select * from vlan_details_temp where dev_ref=" & devnum, con)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            checkforvlanentry = True
        Else
            checkforvlanentry = False
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Uses the same device lookup, then matches the VLAN by name instead of by id.
    ''' </summary>
    Private Function check_vlanname_exists(ByVal idvalue) As Boolean
        'this function checks whether a vlan name is configured
        check_vlanname_exists = False
        Dim reader As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        Dim devnum As Integer
        devnum = reader.Item("dev_num")
        reader.Close()
        cmd = New OleDb.OleDbCommand("select * from vlan_details_temp where vlan_name=? and dev_ref=" & devnum, con)
        cmd.Parameters.AddWithValue("?", idvalue)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            check_vlanname_exists = True
        Else
            check_vlanname_exists = False
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Reports whether the device already has a row with this logical interface number for the VLAN
    ''' named by the second command token.
    ''' </summary>
    Private Function checkforlogicaintnumber(ByVal idvalue) As Boolean
        checkforlogicaintnumber = False

        Dim reader As OleDb.OleDbDataReader

        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        Dim devnum As Integer
        devnum = reader.Item("dev_num")
        reader.Close()
        ' OleDb binds "?" placeholders by position, so the parameters must be added in this order:
        ' the interface number first, then the VLAN name. devnum is concatenated into the text and
        ' takes no placeholder.
        cmd = New OleDb.OleDbCommand("select * from vlan_details_temp where logical_interface_number=? and dev_ref=" & devnum & " and vlan_name=?", con)
        cmd.Parameters.AddWithValue("?", idvalue)
        cmd.Parameters.AddWithValue("?", commands(1))
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            checkforlogicaintnumber = True
        Else
            checkforlogicaintnumber = False
        End If
        reader.Close()
    End Function
End Class
