' Validates the tokens of typed configuration commands: host and address-book names, "st0.N"
' interface names, IPv6 addresses with prefix lengths, and references that must already exist in
' the OleDb database (address-book entries, NAT pools, neighbor next hops and router-ids). The
' checks share form-level state. commands holds the split command, cmd_status collects the error
' text, con is the open connection and system_device picks the device row. The IPv6 entry points
' split "address/prefix" and pass the parts to validateipv6address (EUI-64 form) or
' validateipv6address1. Those use checkforipv6_hexenry and insertzeros, and leave the expanded
' address in stripvaddr and strentaddr and the prefix length in prflen.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Accepts a name of the form "st0.N" where N is numeric and between 0 and 16384. "st0.5"
    ''' passes, while "st0" (no dot) and "ge0.5" fail. Only the first two dot-separated parts are
    ''' checked, so anything after a second dot is not looked at.
    ''' </summary>
    Private Function check_virtual_interface(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim value_returned As Boolean = False
        Dim [cStr]() As String
        [cStr] = Split(identifier_value, ".")
        ' UBound is 0 when there is no dot, so a bare name is rejected before cStr(1) is read.
        If UBound([cStr]) > 0 Then
            If IsNumeric([cStr](1)) Then
                ' Because the text was split on ".", a numeric part here is a whole number, and
                ' the string is compared to the bounds as a number.
                If [cStr](1) >= 0 And [cStr](1) <= 16384 Then
                    ' The prefix must match "st0" exactly, in the same case.
                    If [cStr](0) = "st0" Then
                        value_returned = True
                    Else
                        value_returned = False
                    End If
                Else
                    value_returned = False
                End If
            Else
                value_returned = False
            End If
        Else
            value_returned = False
        End If
        Return value_returned
    End Function
    '13_10_2015

    Private Function Asccivalue_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim bool As Boolean
        Dim achar As Integer
        Dim [cStr]() As String
        Dim descstr As String
        Dim char1 As String
        Dim bool1 As Boolean
        Dim flag1 As Boolean
        Dim value_returned As Boolean = False
        ' Splits on the literal text "SPACE", not on a blank. Appending it first always leaves an
        ' empty last element, so "web-01SPACEdb#2" becomes {"web-01", "db#2", ""}.
        identifier_value = identifier_value & "SPACE"
        [cStr] = Split(identifier_value, "SPACE")
        ' Stops one short of the end, so the trailing empty element added above is never checked.
        For current_count = 0 To UBound([cStr]) - 1
            descstr = [cStr](current_count)
            If [cStr](current_count) <> "" Then
                ' Peels off one character at a time: Left reads the first character and Right
                ' drops it, until the token is used up or a character is refused.
                For desc_c = 1 To Len([cStr](current_count))
                    char1 = Microsoft.VisualBasic.Left(descstr, 1)
                    achar = Asc(char1)
                    ' Allowed ASCII codes are digits 48-57, A-Z 65-90, a-z 97-122, '-' 45, '_' 95,
                    ' '$' 36 and '#' 35.
                    If ((achar >= 48 And achar <= 57) Or (achar >= 65 And achar <= 90) Or (achar >= 97 And achar <= 122) Or (achar = 45) Or (achar = 95) Or (achar = 36) Or (achar = 35)) Then
                        flag1 = True
                    Else
                        flag1 = False
                        Exit For
                    End If
                    descstr = Microsoft.VisualBasic.Right(descstr, Len(descstr) - 1)
                Next
                ' The result is reset for each token, so the value returned is the verdict on the
                ' last non-empty token. A refused token ends the scan at once with False.
                value_returned = False
                If (Len([cStr](current_count)) <= 255 And flag1 = True) Then
                    value_returned = True
                Else
                    Exit For
                End If
            End If
        Next
        ' An empty input, or one made only of "SPACE" separators, never sets the result and
        ' returns False.
        Return value_returned

    End Function
    Private Function addressbookname_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim bool As Boolean
        Dim achar As Integer
        Dim [cStr]() As String
        Dim descstr As String
        Dim char1 As String
        Dim bool1 As Boolean
        Dim flag1 As Boolean
        Dim value_returned As Boolean = False
        ' Same token scan as Asccivalue_checking_forhost, but the character set leaves out '$' and
        ' '#'. So "db#2" passes there and fails here.
        identifier_value = identifier_value & "SPACE"
        [cStr] = Split(identifier_value, "SPACE")
        For current_count = 0 To UBound([cStr]) - 1
            descstr = [cStr](current_count)
            If [cStr](current_count) <> "" Then
                For desc_c = 1 To Len([cStr](current_count))
                    char1 = Microsoft.VisualBasic.Left(descstr, 1)
                    achar = Asc(char1)
                    ' Only letters, digits, '-' (45) and '_' (95) are allowed here.
                    If ((achar >= 48 And achar <= 57) Or (achar >= 65 And achar <= 90) Or (achar >= 97 And achar <= 122) Or (achar = 45) Or (achar = 95)) Then
                        flag1 = True
                    Else
                        flag1 = False
                        Exit For
                    End If
                    descstr = Microsoft.VisualBasic.Right(descstr, Len(descstr) - 1)
                Next
                value_returned = False
                If (Len([cStr](current_count)) <= 255 And flag1 = True) Then
                    value_returned = True
                Else
                    Exit For
                End If
            End If
        Next
        Return value_returned
    End Function
    ''' <summary>
    ''' Returns True when the address book named by commands(2), on the current device, already
    ''' holds an entry whose second column equals identifier_value.
    ''' </summary>
    Private Function check_address_nameexists(ByVal identifier_value As String) As Boolean
        Dim cmd, cmd2 As OleDbCommand
        Dim loadreader, loadreader2 As OleDbDataReader
        Dim iFlag As Integer
        Dim iCount As Integer = 0
        Dim ref As Integer
        Dim value_returned As Boolean = False
        Dim address_namechk As String
        Dim configured As Boolean = False
        ' Finds the device number for system_device with LIKE and reads only the first row. The
        ' code expects such a row to exist, since Item(0) is read without checking Read's result.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        loadreader = cmd.ExecuteReader
        loadreader.Read()
        ref = loadreader.Item(0)
        loadreader.Close()
        ' The device number goes into the SQL text as an integer, and the book name is bound from
        ' commands(2). Every row of that book is then scanned in the loop below.
        cmd = New OleDbCommand("select * from Address_Book_Address where add_bookname=? and ref=" & ref, con)
        cmd.Parameters.AddWithValue("@add_bookname", commands(2))
        loadreader = cmd.ExecuteReader()
        While loadreader.Read
            address_namechk = loadreader.Item(1)
            ' Column index 1 is compared to the value exactly. The loop stops at the first match.
            If address_namechk = identifier_value Then
                configured = True
                Exit While
            End If
        End While
        loadreader.Close()
        If configured = True Then
            value_returned = True
        End If

        Return value_returned
    End Function
    ''' <summary>
    ''' Accepts 1 to 255 characters made only of ASCII letters and digits. For "&lt;pool_name&gt;"
    ''' under a source-nat or destination-nat command, the result is replaced by whether that pool
    ''' exists.
    ''' </summary>
    Private Function check_hostname_format1(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim bool As Boolean
        Dim achar As Integer
        Dim descstr As String
        Dim char1 As String
        Dim value_returned As Boolean
        Dim bool1, flag1 As Boolean
        flag1 = False
        descstr = identifier_value
        ' An empty value skips the loop, leaving flag1 False, so it fails the length test below as
        ' well.
        For desc_c = 1 To Len(identifier_value)
            char1 = Microsoft.VisualBasic.Left(descstr, 1)
            achar = Asc(char1)
            If ((achar >= 48 And achar <= 57) Or (achar >= 65 And achar <= 90) Or (achar >= 97 And achar <= 122)) Then
                flag1 = True
            Else
                flag1 = False
                Exit For
            End If
            descstr = Microsoft.VisualBasic.Right(descstr, Len(descstr) - 1)
        Next
        value_returned = False
        If (Len(identifier_value) > 0 And Len(identifier_value) <= 255) And flag1 = True Then
            value_returned = True
        End If
        ' This override runs after the format check and replaces its result either way. A
        ' well-formed but unknown pool fails and adds " Nat pool is not configured" to cmd_status.
        If identifier = "<pool_name>" And (commands(8) = "source-nat" Or commands(8) = "destination-nat") Then
            If check_poolnameexists(identifier_value) = True Then
                value_returned = True
            Else
                value_returned = False
                cmd_status = cmd_status & " Nat pool is not configured"
            End If
        End If
        Return value_returned
    End Function
    ''' <summary>
    ''' Looks up a NAT pool by name in the table chosen by commands(8), and is True only if a
    ''' returned row's first column equals the name.
    ''' </summary>
    Private Function check_poolnameexists(ByVal identifier_value As String) As Boolean
        Dim poolnamecheck As String
        Dim value_returned As Boolean
        Dim cmd As OleDbCommand
        Dim loadreader As OleDbDataReader
        Dim table As String = ""
        ' Callers reach this only when commands(8) is one of these two words, so table is set
        ' before it is put into the SQL text.
        If commands(8) = "source-nat" Then
            table = "sourcenatpool_temp"
        ElseIf commands(8) = "destination-nat" Then
            table = "destnatpool_temp"
        End If
        cmd = New OleDbCommand("select * from " & table & " where pool_name=?", con)
        cmd.Parameters.AddWithValue("@pool_name", identifier_value)
        loadreader = cmd.ExecuteReader
        ' value_returned starts False, so no matching row means False.
        If loadreader.HasRows Then
            While loadreader.Read
                poolnamecheck = loadreader.Item(0)
                If poolnamecheck = identifier_value Then
                    value_returned = True
                    Exit While
                End If
            End While
        End If
        loadreader.Close()
        Return value_returned
    End Function
    ''' <summary>
    ''' Checks that an IPv6 neighbor address matches a next_hopip stored for the current device in
    ''' IPV6_Info_temp. On a miss it adds a message to cmd_status.
    ''' </summary>
    Private Function condfor_bgpipaddressexists(ByVal peer_ip As String) As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_id As Integer
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        reader = cmd.ExecuteReader
        reader.Read() ' read first record
        dev_id = reader.Item(0)
        reader.Close()
        ' The peer address is passed through formatipv6add before the lookup, and the query
        ' compares that result to next_hopip.
        peer_ip = formatipv6add(peer_ip)
        cmd = New OleDbCommand("SELECT int_name from IPV6_Info_temp where ref=" & dev_id & " and next_hopip=?", con)
        cmd.Parameters.AddWithValue("@next_hopip", peer_ip)
        reader = cmd.ExecuteReader()
        ' Only whether any row came back matters, and the int_name values are not read.
        If reader.HasRows Then
            reader.Close()
            Return True
        Else
            reader.Close()
            cmd_status = cmd_status & " or neighbor ip address is not configured"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Accepts "address/prefix" with a plain numeric prefix. "2001:db8::/64" calls
    ''' validateipv6address1("2001:db8::", "64"), stores the expanded address in stripvaddr and
    ''' returns True when that is non-empty.
    ''' </summary>
    Private Function validate_ipv6_destinationprefix(ByVal strv As String) As Boolean
        Dim value_returned As Boolean = False
        Dim [cstr](), cstr1() As String
        [cstr] = Split(strv, "/")
        If UBound([cstr]) > 0 Then
            ' A space after the slash means a suffix such as "64 eui-64". That form is refused
            ' here, while validate_ipv6addresses would send it to validateipv6address.
            cstr1 = Split([cstr](1), " ")
            If UBound(cstr1) > 0 Then
                value_returned = False
            Else
                stripvaddr = validateipv6address1([cstr](0), [cstr](1))
                If stripvaddr <> "" Then
                    value_returned = True
                End If
            End If
        Else
            value_returned = False
        End If
        Return value_returned
    End Function
    Private Function validate_ipv6_nexthopaddress(ByVal cmndvalue As String) As Boolean
        Dim value_returned As Boolean = False
        ' The whole check is handed to validateipv6forpingcmd and its result is returned
        ' unchanged.
        value_returned = validateipv6forpingcmd(cmndvalue)
        Return value_returned
    End Function
    ''' <summary>
    ''' Sends "addr/len suffix" (a space after the length) to the EUI-64 check and plain "addr/len"
    ''' to validateipv6address1. The expanded result goes to stripvaddr, which is left unchanged
    ''' when there is no slash.
    ''' </summary>
    Private Sub validate_ipv6addresses(ByVal cmndvalue As String)
        Dim cstr1(), cstr2() As String
        cstr1 = Split(cmndvalue, "/")
        If UBound(cstr1) > 0 Then
            cstr2 = Split(cstr1(1), " ")
            If UBound(cstr2) > 0 Then
                stripvaddr = validateipv6address(cstr1(0), cstr1(1))
            Else
                stripvaddr = validateipv6address1(cstr1(0), cstr1(1))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Like validate_ipv6addresses, but only the plain "addr/len" form is expanded. With a suffix,
    ''' or with no slash, stripvaddr keeps its earlier value.
    ''' </summary>
    Private Sub validate_prefixlength(ByVal cmndvalue As String)
        Dim [cstr](), cstr1() As String
        [cstr] = Split(cmndvalue, "/")
        If UBound([cstr]) > 0 Then
            cstr1 = Split([cstr](1), " ")
            If UBound(cstr1) > 0 Then
                Exit Sub
            Else
                stripvaddr = validateipv6address1([cstr](0), [cstr](1))
            End If
        End If
    End Sub
    ''' <summary>
    ''' EUI-64 prefix check. strvalue is a prefix ending in "::" and strvalue1 is "64 eui-64". Each
    ''' group is padded to four hex digits and the result filled out to four groups. "2001:db8::"
    ''' becomes "2001:0db8:0000:0000". That is returned and also put in strentaddr.
    ''' </summary>
    Private Function validateipv6address(ByVal strvalue, ByVal strvalue1) As String
        Dim i, j, loc, cusum, strlen, blocklen As Integer
        Dim iCount As Integer
        Dim strinblock, char1, loc1 As String
        Dim descstr As String
        Dim validiate_ipv6address As String
        Dim iflag As Integer
        Dim bool1, blank_address_flag, ipv6address_valid As Boolean
        Dim value_returned As String
        Dim strarray(), srtarray1() As String
        Dim ipv6_hexaddress As String
        ipv6address_valid = False
        blank_address_flag = False
        validiate_ipv6address = ""
        ipv6_hexaddress = ""
        cusum = 0
        ' The length and the keyword are separated by a blank, and prflen is set from the first
        ' part before the keyword is tested.
        srtarray1 = Split(strvalue1, " ")
        If UBound(srtarray1) > 0 Then
            If IsNumeric(srtarray1(0)) Then
                prflen = CInt(srtarray1(0))
                ' The keyword is compared without regard to case and requires a length of exactly
                ' 64.
                If UCase(srtarray1(1)) = "EUI-64" And prflen = 64 Then
                    ' InStrRev only confirms that "::" is present. The next line assumes it sits
                    ' at the end and cuts off the last two characters.
                    loc = InStrRev(strvalue, "::")
                    If loc > 0 Then
                        loc1 = Mid(strvalue, 1, Len(strvalue) - 2)
                        strarray = Split(loc1, ":")
                        ' Two to four groups are accepted. A single group is handled in the ElseIf
                        ' below, and five or more are refused.
                        If UBound(strarray) > 0 And UBound(strarray) < 4 Then
                            blocklen = Len(strarray(0))
                            char1 = Microsoft.VisualBasic.Left(strarray(0), 1)
                            ' The first group must have exactly four characters and start with a
                            ' character from the bracket list, so "2001" passes and "0db8" or
                            ' "db8" does not.
                            ipv6address_valid = char1 Like "[2-9 a-e A-E]"
                            If ipv6address_valid = True And blocklen = 4 Then
                                For j = 0 To UBound(strarray)
                                    strinblock = strarray(j)
                                    strlen = Len(strinblock)
                                    If strlen > 0 And strlen <= 4 Then
                                        For i = 1 To strlen
                                            char1 = Microsoft.VisualBasic.Left(strinblock, 1)
                                            ipv6address_valid = char1 Like "[a-f 0-9 A-F]"
                                            If ipv6address_valid = False Then
                                                Exit For
                                            End If
                                            strinblock = Microsoft.VisualBasic.Right(strinblock, Len(strinblock) - 1)
                                        Next
                                    Else
                                        ipv6address_valid = False
                                        Exit For
                                    End If
                                    If ipv6address_valid = True Then
                                        strinblock = strarray(j)
                                        blocklen = Len(strinblock)
                                        ' Pads groups shorter than four digits with leading zeros:
                                        ' "db8" becomes "0db8" and "1" becomes "0001". A colon is
                                        ' appended after each group and the trailing one is
                                        ' removed later.
                                        If blocklen > 0 And blocklen = 3 Then
                                            strinblock = "0" & strinblock
                                            ipv6_hexaddress = ipv6_hexaddress & strinblock & ":"
                                        ElseIf blocklen > 0 And blocklen = 2 Then
                                            strinblock = "00" & strinblock
                                            ipv6_hexaddress = ipv6_hexaddress & strinblock & ":"
                                        ElseIf blocklen > 0 And blocklen = 1 Then
                                            strinblock = "000" & strinblock
                                            ipv6_hexaddress = ipv6_hexaddress & strinblock & ":"
                                        ElseIf blocklen > 0 And blocklen = 4 Then
                                            ipv6_hexaddress = ipv6_hexaddress & strinblock & ":"
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Next
                            End If
                        ElseIf UBound(strarray) = 0 Then
                            ' A single group before "::" goes through the same first-character,
                            ' length and hex checks as the multi-group case above.
                            blocklen = Len(loc1)
                            char1 = Microsoft.VisualBasic.Left(loc1, 1)
                            ipv6address_valid = char1 Like "[2-9 a-e A-E]"
                            If ipv6address_valid = True And blocklen = 4 Then
                                strinblock = loc1
                                strlen = Len(strinblock)
                                If strlen > 0 And strlen <= 4 Then
                                    For i = 1 To strlen
                                        char1 = Microsoft.VisualBasic.Left(strinblock, 1)
                                        ipv6address_valid = char1 Like "[a-f 0-9 A-F]"
                                        If ipv6address_valid = False Then
                                            Exit For
                                        End If
                                        strinblock = Microsoft.VisualBasic.Right(strinblock, Len(strinblock) - 1)
                                    Next
                                Else
                                    ipv6address_valid = False
                                End If
                                If Len(loc1) > 0 And Len(loc1) = 3 Then
                                    loc1 = "0" & loc1
                                    ipv6_hexaddress = ipv6_hexaddress & loc1 & ":" & """"
                                ElseIf Len(loc1) > 0 And Len(loc1) = 2 Then
                                    loc1 = "00" & loc1
                                    ipv6_hexaddress = ipv6_hexaddress & loc1 & ":"
                                ElseIf Len(loc1) > 0 And Len(loc1) = 1 Then
                                    loc1 = "000" & loc1
                                    ipv6_hexaddress = ipv6_hexaddress & loc1 & ":"
                                ElseIf Len(loc1) > 0 And Len(loc1) = 4 Then
                                    ipv6_hexaddress = ipv6_hexaddress & loc1 & ":"
                                End If
                            Else
                                ipv6address_valid = False
                            End If
                        Else
                            ipv6address_valid = False
                        End If
                        ' A group that fails leaves ipv6address_valid False even if earlier groups
                        ' were already appended, so the partial text is thrown away below.
                        If ipv6address_valid = True And ipv6_hexaddress <> "" Then
                            ipv6_hexaddress = Microsoft.VisualBasic.Left(ipv6_hexaddress, Len(ipv6_hexaddress) - 1)
                            ' The length after trimming shows the group count (n groups take 5n-1
                            ' characters). 4, 9 and 14 mean one, two and three groups, and zero
                            ' groups are added to reach four (a 64-bit prefix). Nineteen
                            ' characters are already four groups.
                            If Len(ipv6_hexaddress) > 0 And Len(ipv6_hexaddress) = 9 Then
                                ipv6_hexaddress = ipv6_hexaddress & ":0000:0000"
                            ElseIf Len(ipv6_hexaddress) > 0 And Len(ipv6_hexaddress) = 4 Then
                                ipv6_hexaddress = ipv6_hexaddress & ":0000:0000:0000"
                            ElseIf Len(ipv6_hexaddress) > 0 And Len(ipv6_hexaddress) = 14 Then
                                ipv6_hexaddress = ipv6_hexaddress & ":0000"
                            End If
                            value_returned = ipv6_hexaddress
                            strentaddr = ipv6_hexaddress
                        Else
                            ipv6_hexaddress = ""
                            value_returned = ipv6_hexaddress
                        End If
                    End If
                End If
            End If
        End If
        Return value_returned
    End Function
    '13_10_2015
    'this function is checking for specific ipv6 address having ":" with hexadecimal
    Private Function validateipv6address1(ByVal strv As String, ByVal strv1 As String) As String
        ' Expands an IPv6 address with a prefix length of 64 to 127 into eight colon-separated
        ' four-digit groups, and returns an empty string when it is refused. "2001:db8::1" with
        ' "64" gives "2001:0db8:0000:0000:0000:0000:0000:0001".
        Dim pos As Integer
        Dim first, generated_string, current_ipv6address As String
        Dim strarray() As String
        Dim i, j, loc, count, strlen, blocklen As Integer
        Dim iCount As Integer
        Dim strinblock, char1, loc1 As String
        Dim descstr As String
        Dim iflag As Integer = 0
        Dim value_returned, prefixlength_exists, ipv6_addrs_flag As Boolean
        Dim ipv6_hexaddress, str2 As String
        Dim strarray1(), strarray2(), strarray3() As String
        generated_string = ""
        ipv6_hexaddress = ""
        current_ipv6address = ""
        str2 = ""
        Dim temp As String
        temp = strv
        ' Counts the "::" markers. pos ends up as the position of the last one within the text
        ' left after the previous marker, which equals its position in strv when there is exactly
        ' one.
        While InStr(1, temp, "::", 0) <> 0
            pos = InStr(1, temp, "::", 1)
            temp = Mid(temp, pos + 2)
            iCount = iCount + 1
        End While
        'check the input for prefix length
        If IsNumeric(strv1) Then
            ' prflen is set for any numeric length, even one that is then refused by the range
            ' test.
            prflen = CInt(strv1)
            If prflen >= 64 And prflen < 128 Then
                ' The compressed path needs exactly one "::" starting after character 4 and more
                ' than six characters in all. Everything else, including addresses that start with
                ' "::", goes to the full eight-group path below.
                If pos > 4 And Len(strv) > 6 And iCount = 1 Then
                    ' Splitting "2001:db8::1" on "::" gives {"2001:db8", "1"}. They are rejoined
                    ' with a single colon so that every group can be checked at once.
                    strarray2 = Split(strv, "::")
                    If strarray2(1) <> "" Then
                        first = strarray2(0) & ":" & strarray2(1)
                    Else
                        first = strarray2(0)
                    End If
                    strarray = Split(first, ":")
                    ' Two to seven groups may be written around the "::", since at least one group
                    ' must be left for the zero fill.
                    If UBound(strarray) > 0 And UBound(strarray) <= 6 Then
                        prefixlength_exists = checkforipv6_hexenry(first)
                        If prefixlength_exists = True Then
                            Dim str1 As String
                            ' Each side is padded separately so that the zero groups can be
                            ' inserted between them.
                            str1 = insertzeros(strarray2(0))
                            Dim str1_1, str10_2 As String
                            If strarray2(1) <> "" Then
                                str10_2 = insertzeros(strarray2(1))
                            End If
                            If str10_2 <> "" Then
                                str1_1 = str1 & ":" & str10_2
                            Else
                                str1_1 = str1
                            End If
                            ' Each length stands for a count of padded groups (5n-1 characters for
                            ' n groups): 9→2, 14→3, 19→4, 24→5, 29→6 and 34→7. The filler supplies
                            ' the zero groups that bring the total to eight. For "2001:0db8:0001"
                            ' (14 characters) five zero groups are inserted.
                            If Len(str1_1) = 9 Then
                                generated_string = ":0000:0000:0000:0000:0000:0000:"
                            ElseIf Len(str1_1) = 14 Then
                                generated_string = ":0000:0000:0000:0000:0000:"
                            ElseIf Len(str1_1) = 19 Then
                                generated_string = ":0000:0000:0000:0000:"
                            ElseIf Len(str1_1) = 24 Then
                                generated_string = ":0000:0000:0000:"
                            ElseIf Len(str1_1) = 34 Then
                                generated_string = ":0000:"
                            ElseIf Len(str1_1) = 29 Then
                                generated_string = ":0000:0000:"
                            End If
                            If str10_2 <> "" Then
                                current_ipv6address = str1 & generated_string & str10_2
                            Else
                                current_ipv6address = str1 & generated_string
                                ' With nothing after "::" the filler ends in a colon, which is
                                ' removed. "2001:db8::" with "64" becomes
                                ' "2001:0db8:0000:0000:0000:0000:0000:0000".
                                current_ipv6address = Microsoft.VisualBasic.Left(current_ipv6address, Len(current_ipv6address) - 1)
                            End If
                        Else
                            prefixlength_exists = False
                            current_ipv6address = ""
                        End If
                    Else
                        prefixlength_exists = False
                    End If
                    'ipv6 address without "::"
                Else
                    strarray1 = Split(strv, ":")
                    ' Uncompressed form: exactly eight groups, the first four characters long and
                    ' starting with a character from the bracket list, each group 1 to 4 hex
                    ' digits.
                    If UBound(strarray1) > 0 And UBound(strarray1) = 7 Then
                        blocklen = Len(strarray1(0))
                        char1 = Microsoft.VisualBasic.Left(strarray1(0), 1)
                        prefixlength_exists = char1 Like "[2-9 a-e A-E]"
                        If prefixlength_exists = True And blocklen = 4 Then
                            For j = 0 To UBound(strarray1)
                                strinblock = strarray1(j)
                                strlen = Len(strinblock)
                                If strlen > 0 And strlen <= 4 Then
                                    For i = 1 To strlen
                                        char1 = Microsoft.VisualBasic.Left(strinblock, 1)
                                        prefixlength_exists = char1 Like "[a-f 0-9 A-F]"
                                        If prefixlength_exists = False Then
                                            Exit For
                                        End If
                                        strinblock = Microsoft.VisualBasic.Right(strinblock, Len(strinblock) - 1)
                                    Next
                                Else
                                    prefixlength_exists = False
                                    current_ipv6address = ""
                                    Exit For
                                End If
                                ' A refused group clears the partly built address, so the caller
                                ' only ever sees a complete address or an empty one.
                                If prefixlength_exists = True Then
                                    strinblock = strarray1(j)
                                    blocklen = Len(strinblock)
                                    If blocklen > 0 And blocklen = 3 Then
                                        strinblock = "0" & strinblock
                                        current_ipv6address = current_ipv6address & strinblock & ":"
                                    ElseIf blocklen > 0 And blocklen = 2 Then
                                        strinblock = "00" & strinblock
                                        current_ipv6address = current_ipv6address & strinblock & ":"
                                    ElseIf blocklen > 0 And blocklen = 1 Then
                                        strinblock = "000" & strinblock
                                        current_ipv6address = current_ipv6address & strinblock & ":"
                                    ElseIf blocklen > 0 And blocklen = 4 Then
                                        current_ipv6address = current_ipv6address & strinblock & ":"
                                    End If
                                Else
                                    current_ipv6address = ""
                                    Exit For
                                End If
                            Next
                            If current_ipv6address <> "" Then
                                current_ipv6address = Microsoft.VisualBasic.Left(current_ipv6address, Len(current_ipv6address) - 1)
                            End If
                        End If
                    Else
                        prefixlength_exists = False
                        current_ipv6address = ""
                    End If
                End If
                'ending of checking for ipv6 address with len "64-127"
            End If
        End If
        ' strentaddr is overwritten on every call, including with an empty string when the input
        ' is refused.
        strentaddr = current_ipv6address
        Return current_ipv6address
    End Function
    '13_10_2015 for checking ipv6 address with prefixlength exists should be hex characters including "::"
    Private Function checkforipv6_hexenry(ByVal stripv) As Boolean
        ' True only when the text holds at least two colon-separated groups, the first starting
        ' with a character from the bracket list, and every group is 1 to 4 hex digits. Text
        ' without a colon gives False.
        Dim strarray() As String
        Dim strinblock, char1, loc1 As String
        Dim i, j As Integer
        Dim prefixlength_exists As Boolean
        strarray = Split(stripv, ":")
        If UBound(strarray) > 0 Then
            char1 = Microsoft.VisualBasic.Left(strarray(0), 1)
            prefixlength_exists = char1 Like "[2-9 a-e A-E]"
            If prefixlength_exists = True Then
                For i = 0 To UBound(strarray)
                    strinblock = strarray(i)
                    j = Len(strinblock)
                    ' Empty groups (from doubled colons) and groups longer than four characters
                    ' fail here.
                    If j > 0 And j <= 4 Then
                        For k = 1 To j
                            char1 = Microsoft.VisualBasic.Left(strinblock, 1)
                            prefixlength_exists = char1 Like "[0-9 a-f A-F]"
                            If prefixlength_exists = False Then
                                Exit For
                            End If
                            strinblock = Microsoft.VisualBasic.Right(strinblock, Len(strinblock) - 1)
                        Next
                    Else
                        prefixlength_exists = False
                        Exit For
                    End If
                    If prefixlength_exists = False Then
                        Exit For
                    End If
                Next
            Else
                prefixlength_exists = False
            End If
        End If
        If prefixlength_exists = True Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function insertzeros(ByVal str1 As String) As String
        Dim ipv6_hexaddress, char1, strinblock As String
        Dim strarray() As String
        Dim blocklen, j As Integer
        ' Left-pads each colon-separated group to four hex digits and joins them with colons, so
        ' "db8:1" becomes "0db8:0001" and a lone "1" becomes "0001".
        ipv6_hexaddress = ""
        strarray = Split(str1, ":")
        If UBound(strarray) > 0 Then
            For j = 0 To UBound(strarray)
                strinblock = strarray(j)
                blocklen = Len(strinblock)
                ' Groups that are empty or longer than four characters match no branch and are
                ' left out of the result.
                If blocklen > 0 And blocklen = 3 Then
                    strinblock = "0" & strinblock
                    ipv6_hexaddress = ipv6_hexaddress & strinblock & ":"
                ElseIf blocklen > 0 And blocklen = 2 Then
                    strinblock = "00" & strinblock
                    ipv6_hexaddress = ipv6_hexaddress & strinblock & ":"
                ElseIf blocklen > 0 And blocklen = 1 Then
                    strinblock = "000" & strinblock
                    ipv6_hexaddress = ipv6_hexaddress & strinblock & ":"
                ElseIf blocklen > 0 And blocklen = 4 Then
                    ipv6_hexaddress = ipv6_hexaddress & strinblock & ":"
                End If
            Next
        Else
            strinblock = str1
            blocklen = Len(strinblock)
            If blocklen > 0 And blocklen = 3 Then
                strinblock = "0" & strinblock
                ipv6_hexaddress = strinblock & ":"
            ElseIf blocklen > 0 And blocklen = 2 Then
                strinblock = "00" & strinblock
                ipv6_hexaddress = strinblock & ":"
            ElseIf blocklen > 0 And blocklen = 1 Then
                strinblock = "000" & strinblock
                ipv6_hexaddress = strinblock & ":"
            ElseIf blocklen > 0 And blocklen = 4 Then
                ipv6_hexaddress = strinblock & ":"
            End If
        End If
        ' Removes the trailing colon added after the last group. This needs at least one group of
        ' 1 to 4 characters to have been appended.
        ipv6_hexaddress = Microsoft.VisualBasic.Left(ipv6_hexaddress, Len(ipv6_hexaddress) - 1)
        Return ipv6_hexaddress
    End Function
    Private Function localrouterid_checking(identifier As String, identifier_value As String) As Boolean

        ' True only when identifier_value is the numerically highest IPv4 address among the
        ' non-"UA" interface addresses of the device that owns it, and that device must be
        ' system_device. Otherwise "/router-id is not found" is added to cmd_status.
        localrouterid_checking = False
        Dim cmd, cmd2 As OleDbCommand
        Dim loadreader As OleDbDataReader
        Dim selected_ip As String = ""
        ' The subquery finds the device that owns the given address, and the join keeps that
        ' device only when its name is system_device.
        cmd = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name = ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        cmd.Parameters.AddWithValue("@interface_ip", identifier_value)
        loadreader = cmd.ExecuteReader
        ' The first returned address seeds the running maximum. With no rows it stays empty, no
        ' comparison succeeds and the check fails.
        If loadreader.HasRows Then
            loadreader.Read()
            selected_ip = loadreader.Item("interface_ip")


        End If

        loadreader.Close()

        ' The same query is run again so that every address can be compared with the seed.
        cmd = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name = ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd.Parameters.AddWithValue("@dev_name", system_device)
        cmd.Parameters.AddWithValue("@interface_ip", identifier_value)
        loadreader = cmd.ExecuteReader

        While loadreader.Read()
            Dim str1, str2 As String
            Dim ip1() As String = Split(selected_ip, ".")
            Dim ip2() As String = Split(loadreader("interface_ip"), ".")
            If UBound(ip1) = 3 And UBound(ip2) = 3 Then
                str1 = ip1(0).PadLeft(3, "0"c)
                str2 = ip2(0).PadLeft(3, "0"c)
                For i As Integer = 1 To 3
                    str1 += ip1(i).PadLeft(3, "0"c)
                    str2 += ip2(i).PadLeft(3, "0"c)
                Next
                If str1 < str2 Then
                    selected_ip = loadreader("interface_ip")
                End If
            End If
        End While
        loadreader.Close()
        ' Exact text comparison, so the router-id must be written the same way as the stored
        ' interface address.
        If selected_ip = identifier_value Then
            localrouterid_checking = True
        Else
            cmd_status += "/router-id is not found"
        End If
    End Function

End Class
