' Turns parsed command tokens into device configuration text, using the shared OleDb connection
' con and the form's commands array and system_device value. The address-book functions nest: the
' address-set reader calls the per-set address reader for each new set name and wraps the
' addresses in an indented brace block. Each update_* routine looks up the device number for
' system_device. It then inserts or updates one row in a per-device temp table, picking insert or
' update through a matching check_*_exists function. Each save_* routine renders the first temp
' row for the device and overwrites config_stmt.txt in the application folder, so the last save
' called determines the file's contents.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns every address set of one address book on device intdevnum as text, or an empty
    ''' string when the book has no rows.
    ''' </summary>
    Private Function fetch_addressset_details_foraddressbook(ByVal strbkname As String, ByVal intdevnum As Integer) As String
        Dim cmd As OleDbCommand
        Dim objreader As OleDbDataReader
        Dim straddress, ret_addresses, strsetname, strtmpsetname, ret_val As String
        straddress = ""
        ret_addresses = ""
        strsetname = ""
        strtmpsetname = ""
        ret_val = ""
        ' OleDb binds ? placeholders by position, not by name, so the single AddWithValue below
        ' fills add_bookname; the device number is concatenated as an integer literal.
        cmd = New OleDbCommand("select * from Address_Book_AddressSet where ref=" & intdevnum & " and add_bookname=? ", con)
        cmd.Parameters.AddWithValue("?", strbkname)
        objreader = cmd.ExecuteReader()
        While objreader.Read
            ' Column 0 is taken as the set name; the table may hold one row per set member, so the
            ' same name can repeat on consecutive rows.
            strsetname = objreader(0)
            ' Only a change from the previous row's name starts a new block, so consecutive
            ' duplicates collapse into one. With no ORDER BY, a name that reappears after a
            ' different one is emitted again.
            If strsetname <> strtmpsetname Then
                straddress = fetch_adddetails_for_addressset(strbkname, intdevnum, strsetname)
                ' Example: set web with addresses a1 and a2 gives 10 spaces + "address-set web {",
                ' then two 15-space "address …;" lines. Because straddress already ends in CRLF,
                ' the extra vbCrLf leaves a blank line before the 10-space closing brace.
                ret_addresses = ret_addresses & Space(10) & "address-set " & strsetname & " {" & vbCrLf & straddress & vbCrLf & Space(10) & "}" & vbCrLf
            End If
            strtmpsetname = strsetname
        End While
        objreader.Close()
        ' ret_val starts empty, so the result is exactly the concatenated blocks.
        ret_val = ret_val & ret_addresses
        Return ret_val
    End Function
    ''' <summary>
    ''' Lists the addresses of one set in one book on one device, as indented "address name;" lines,
    ''' each ending in CRLF; the result is empty if the set has no rows.
    ''' </summary>
    Private Function fetch_adddetails_for_addressset(ByVal strbkname As String, ByVal intdevnum As Integer, ByVal straddsetname As String) As String
        Dim objreadz As OleDbDataReader
        Dim cmdz As OleDbCommand
        Dim straddname, ret_addresses As String
        straddname = ""
        ret_addresses = ""
        ' The two ? placeholders are filled in the order added: book name first, then set name.
        cmdz = New OleDbCommand("select * from Address_Book_Address where ref=" & intdevnum & " and add_bookname=? and address_setname=?", con)
        cmdz.Parameters.AddWithValue("?", strbkname)
        cmdz.Parameters.AddWithValue("?", straddsetname)
        objreadz = cmdz.ExecuteReader()
        While objreadz.Read
            ' Column 1, not column 0, holds the address name in this table.
            straddname = objreadz(1)
            ret_addresses = ret_addresses & Space(15) & "address " & straddname & ";" & vbCrLf
        End While
        objreadz.Close()
        Return ret_addresses
    End Function
    ''' <summary>
    ''' Records one IKE proposal attribute. commands(3) is the proposal name, commands(4) the
    ''' attribute keyword and commands(5) its value. The first keyword seen for a name inserts a row
    ''' with only that column set; later keywords update the same row.
    ''' </summary>
    Private Sub update_ike_proposals_det()
        Dim ogl As OleDbCommand
        Dim dto As OleDbDataReader
        Dim intdevnum As Integer
        ' LIKE with a parameter lets system_device carry wildcards; the first matching row
        ' supplies the device number. A matching row is a precondition, because dto(0) is read
        ' right after Read without checking its result.
        ogl = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ogl.Parameters.AddWithValue("?", system_device)
        dto = ogl.ExecuteReader
        dto.Read()
        intdevnum = dto(0)
        dto.Close()
        ' An empty keyword, or one not listed below, leaves the table unchanged.
        If commands(4) <> "" Then
            If commands(4) = "authentication-method" Then

                ' The existence check reads commands(3) itself, so it tests the same name that the
                ' insert or update writes.
                If check_proposalname_exists(intdevnum) = False Then
                    ' Example: "p1 dh-group group2" followed by "p1 encryption-algorithm aes"
                    ' inserts (p1, dh_group = group2) and then updates encryption_algorithm on
                    ' that row.
                    ogl = New OleDbCommand("insert into ike_proposal_temp(proposal_name,authentication_method,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ' In the update the SET value comes before the WHERE name, so commands(5) must
                    ' be added before commands(3) to match the positional placeholders.
                    ogl = New OleDbCommand("update ike_proposal_temp set authentication_method=? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "dh-group" Then

                ' Same insert-or-update pattern, writing the dh_group column.
                If check_proposalname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_proposal_temp(proposal_name,dh_group,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else

                    ogl = New OleDbCommand("update ike_proposal_temp set dh_group=? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()

                End If
            ElseIf commands(4) = "authentication-algorithm" Then

                ' Same pattern for authentication_algorithm; the keyword text is also used by the
                ' IPsec routine but goes to a different table.
                If check_proposalname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_proposal_temp(proposal_name,authentication_algorithm,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else

                    ogl = New OleDbCommand("update ike_proposal_temp set authentication_algorithm=? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()

                End If
            ElseIf commands(4) = "encryption-algorithm" Then

                ' Same pattern for encryption_algorithm.
                If check_proposalname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_proposal_temp(proposal_name,encryption_algorithm,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ike_proposal_temp set encryption_algorithm =? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "lifetime-seconds" Then

                ' lifetime_seconds is passed as the raw token string, and the database does any
                ' conversion.
                If check_proposalname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_proposal_temp(proposal_name,lifetime_seconds,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ike_proposal_temp set lifetime_seconds =? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns True if any proposal row for the device has a column-0 name equal to commands(3),
    ''' ignoring case. It returns False when the device has no rows.
    ''' </summary>
    Private Function check_proposalname_exists(ByVal intdevnum As Integer) As Boolean
        Dim cmdz As OleDbCommand
        Dim objreadz As OleDbDataReader
        Dim stradname As String
        stradname = ""
        check_proposalname_exists = False
        cmdz = New OleDbCommand("select * from ike_proposal_temp where ref=" & intdevnum, con)
        objreadz = cmdz.ExecuteReader()
        While objreadz.Read
            stradname = objreadz(0)
            ' UCase on both sides makes P1 and p1 count as the same proposal, so the caller
            ' updates the row instead of inserting a second one.
            If UCase(stradname) = UCase(commands(3)) Then
                check_proposalname_exists = True
                Exit While
            End If
        End While
        objreadz.Close()

    End Function
    ''' <summary>
    ''' Writes the device's IKE proposal as a brace block to config_stmt.txt, replacing whatever the
    ''' file held.
    ''' </summary>
    Private Sub save_ike_proposal_dettofile()
        Dim fnum, intdevnum As Integer
        Dim ret_config As String
        Dim ogl As OleDbCommand
        Dim dto As OleDbDataReader
        ' FreeFile returns a file number not currently open, for the FileOpen/PrintLine/FileClose
        ' calls below.
        fnum = FreeFile()
        ret_config = ""
        ogl = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ogl.Parameters.AddWithValue("?", system_device)
        dto = ogl.ExecuteReader
        dto.Read()
        intdevnum = dto(0)
        dto.Close()
        ogl = New OleDbCommand("select * from ike_proposal_temp where ref=" & intdevnum, con)
        dto = ogl.ExecuteReader()
        ' Only the first row is read, so with several proposals stored for the device just one is
        ' written. With none, ret_config stays empty and the file gets a single blank line.
        If dto.HasRows Then
            dto.Read()
            ' Fields are taken by position from select *, so the labels are correct only if the
            ' table columns are ordered name, method, dh group, auth algorithm, encryption
            ' algorithm, lifetime. Example: "proposal p1 {" then five lines with 5-space indent
            ' such as "     dh-group group2;", then "}".
            ret_config = "proposal " & dto(0) & " {" & vbCrLf & Space(5) & "authentication-method " & dto(1) & ";" & vbCrLf & Space(5) & "dh-group " & dto(2) & ";" & vbCrLf & Space(5) & "authentication-algorithm " & dto(3) & ";" & vbCrLf & Space(5) & "encryption-algorithm " & dto(4) & ";" & vbCrLf & Space(5) & "lifetime-seconds " & dto(5) & ";" & vbCrLf & "}"
        End If
        dto.Close()
        ' OpenMode.Output truncates the file, so each save replaces the previous statement rather
        ' than appending to it.
        FileOpen(fnum, App_path() & "\config_stmt.txt", OpenMode.Output, OpenAccess.Default)
        PrintLine(fnum, ret_config)
        FileClose(fnum)
    End Sub
    ''' <summary>
    ''' Records one IKE policy attribute in ike_policy_temp, using the same insert-or-update scheme
    ''' and token positions as the proposal routine.
    ''' </summary>
    Private Sub update_ike_policy_det()
        Dim ogl As OleDbCommand
        Dim dto As OleDbDataReader
        Dim intdevnum As Integer
        ogl = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ogl.Parameters.AddWithValue("?", system_device)
        dto = ogl.ExecuteReader
        dto.Read()
        intdevnum = dto(0)
        dto.Close()
        If commands(4) <> "" Then
            If commands(4) = "mode" Then

                ' check_policyname_exists matches commands(3) without regard to case against the
                ' policy names already stored for this device.
                If check_policyname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_policy_temp(policy_name,mode,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ike_policy_temp set mode=? where ref=" & intdevnum & " and policy_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "proposals" Then

                If check_policyname_exists(intdevnum) = False Then
                    ' The proposals keyword stores its value in the proposal_name column of the
                    ' policy table.
                    ogl = New OleDbCommand("insert into ike_policy_temp(policy_name,proposal_name,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ike_policy_temp set proposal_name=? where ref=" & intdevnum & " and policy_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "pre-shared-key" Then

                ' The key is taken from commands(6), one token later than the other keywords use.
                ' The save routine writes the fixed words "ascii-text" before it, so commands(5)
                ' is expected to be that format word.
                If check_policyname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_policy_temp(policy_name,pre_shared_key,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(6))
                    ogl.ExecuteNonQuery()
                Else
                    ' The update binds commands(6) first and commands(3) second, matching the
                    ' order of the ? placeholders.
                    ogl = New OleDbCommand("update ike_policy_temp set pre_shared_key=? where ref=" & intdevnum & " and policy_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(6))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Same scan as check_proposalname_exists, but over ike_policy_temp; it returns False when the
    ''' device has no policy rows.
    ''' </summary>
    Private Function check_policyname_exists(ByVal intdevnum As Integer) As Boolean
        Dim cmdz As OleDbCommand
        Dim objreadz As OleDbDataReader
        Dim stradname As String
        stradname = ""
        check_policyname_exists = False
        cmdz = New OleDbCommand("select * from ike_policy_temp where ref=" & intdevnum, con)
        objreadz = cmdz.ExecuteReader()
        While objreadz.Read
            stradname = objreadz(0)
            If UCase(stradname) = UCase(commands(3)) Then
                check_policyname_exists = True
                Exit While
            End If
        End While
        objreadz.Close()
    End Function
    ''' <summary>
    ''' Renders the first IKE policy row for the device into config_stmt.txt, overwriting the file.
    ''' </summary>
    Private Sub save_ike_policy_dettofile()
        Dim fnum, intdevnum As Integer
        Dim ret_config As String
        Dim ogl As OleDbCommand
        Dim dto As OleDbDataReader
        fnum = FreeFile()
        ret_config = ""
        ogl = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ogl.Parameters.AddWithValue("?", system_device)
        dto = ogl.ExecuteReader
        dto.Read()
        intdevnum = dto(0)
        dto.Close()
        ogl = New OleDbCommand("select * from ike_policy_temp where ref=" & intdevnum, con)
        dto = ogl.ExecuteReader()
        If dto.HasRows Then

            dto.Read()
            ' Column positions 1 to 3 are labelled mode, proposals and pre-shared-key, and the key
            ' line always carries the literal "ascii-text" prefix.
            ret_config = "policy " & dto(0) & " {" & vbCrLf & Space(5) & "mode " & dto(1) & ";" & vbCrLf & Space(5) & "proposals " & dto(2) & ";" & vbCrLf & Space(5) & "pre-shared-key ascii-text " & dto(3) & ";" & vbCrLf & "}"

        End If
        dto.Close()
        FileOpen(fnum, App_path() & "\config_stmt.txt", OpenMode.Output, OpenAccess.Default)
        PrintLine(fnum, ret_config)
        FileClose(fnum)

    End Sub

    ''' <summary>
    ''' Records one IKE gateway attribute in ike_gateway_temp; commands(3) names the gateway and
    ''' commands(5) holds the value for each keyword.
    ''' </summary>
    Private Sub update_ike_gateway_det()
        Dim ogl As OleDbCommand
        Dim dto As OleDbDataReader
        Dim intdevnum As Integer
        ogl = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ogl.Parameters.AddWithValue("?", system_device)
        dto = ogl.ExecuteReader
        dto.Read()
        intdevnum = dto(0)
        dto.Close()
        If commands(4) <> "" Then
            ' external-interface is stored in the interface_name column.
            If commands(4) = "external-interface" Then

                If check_gatewayname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_gateway_temp(gateway_name,interface_name,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ike_gateway_temp set interface_name=? where ref=" & intdevnum & " and gateway_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "ike-policy" Then

                ' ike-policy is stored in policy_name, linking the gateway to a policy by name.
                If check_gatewayname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_gateway_temp(gateway_name,policy_name,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ike_gateway_temp set policy_name=? where ref=" & intdevnum & " and gateway_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "address" Then

                ' The address keyword is stored in gateway_address.
                If check_gatewayname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ike_gateway_temp(gateway_name,gateway_address,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ike_gateway_temp set gateway_address=? where ref=" & intdevnum & " and gateway_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If



            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns True as soon as a gateway row for the device has a column-0 name equal to
    ''' commands(3), ignoring case.
    ''' </summary>
    Private Function check_gatewayname_exists(ByVal intdevnum As Integer) As Boolean
        Dim cmdz As OleDbCommand
        Dim objreadz As OleDbDataReader
        Dim stradname As String
        stradname = ""
        check_gatewayname_exists = False
        cmdz = New OleDbCommand("select * from ike_gateway_temp where ref=" & intdevnum, con)
        objreadz = cmdz.ExecuteReader()
        While objreadz.Read
            stradname = objreadz(0)
            If UCase(stradname) = UCase(commands(3)) Then
                check_gatewayname_exists = True
                Exit While
            End If
        End While
        objreadz.Close()
    End Function
    ''' <summary>
    ''' Writes the first IKE gateway row for the device to config_stmt.txt, replacing any earlier
    ''' contents.
    ''' </summary>
    Private Sub save_ike_gateway_dettofile()
        Dim fnum, intdevnum As Integer
        Dim ret_config As String
        Dim ogl As OleDbCommand
        Dim dto As OleDbDataReader
        fnum = FreeFile()
        ret_config = ""
        ogl = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ogl.Parameters.AddWithValue("?", system_device)
        dto = ogl.ExecuteReader
        dto.Read()
        intdevnum = dto(0)
        dto.Close()
        ogl = New OleDbCommand("select * from ike_gateway_temp where ref=" & intdevnum, con)
        dto = ogl.ExecuteReader()
        If dto.HasRows Then
            dto.Read()
            ' The labels follow column position, not the column names used by the update routine.
            ' dto(1), dto(2) and dto(3) are printed as ike-policy, address and external-interface,
            ' so the table must keep that column order.
            ret_config = "gateway " & dto(0) & " {" & vbCrLf & Space(5) & "ike-policy " & dto(1) & ";" & vbCrLf & Space(5) & "address " & dto(2) & ";" & vbCrLf & Space(5) & "external-interface " & dto(3) & ";" & vbCrLf & "}"
        End If
        dto.Close()
        FileOpen(fnum, App_path() & "\config_stmt.txt", OpenMode.Output, OpenAccess.Default)
        PrintLine(fnum, ret_config)
        FileClose(fnum)

    End Sub
    ''' <summary>
    ''' Records one IPsec proposal attribute in ipsec_proposal_temp, using the same token positions
    ''' and insert-or-update scheme as the IKE proposal routine.
    ''' </summary>
    Private Sub update_ipsec_proposals_det()
        Dim ogl As OleDbCommand
        Dim dto As OleDbDataReader
        Dim intdevnum As Integer
        ogl = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ogl.Parameters.AddWithValue("?", system_device)
        dto = ogl.ExecuteReader
        dto.Read()
        intdevnum = dto(0)
        dto.Close()
        ' As in the other update routines, an empty or unrecognised keyword writes nothing.
        If commands(4) <> "" Then

            If commands(4) = "protocol" Then

                ' check_ipsec_proposalname_exists decides whether this name already has a row for
                ' the device, and so whether to insert or update.
                If check_ipsec_proposalname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ipsec_proposal_temp(proposal_name,protocol_name,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ipsec_proposal_temp set protocol_name=? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "authentication-algorithm" Then

                If check_ipsec_proposalname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ipsec_proposal_temp(proposal_name,authentication_algorithm,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ipsec_proposal_temp set authentication_algorithm=? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "encryption-algorithm" Then

                If check_ipsec_proposalname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ipsec_proposal_temp(proposal_name,encryption_algorithm,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ipsec_proposal_temp set encryption_algorithm=? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "lifetime-seconds" Then

                ' lifetime-seconds is accepted here too, but it is written to the IPsec table, not
                ' ike_proposal_temp.
                If check_ipsec_proposalname_exists(intdevnum) = False Then
                    ogl = New OleDbCommand("insert into ipsec_proposal_temp(proposal_name,lifetime_seconds,ref) values(?,?," & intdevnum & ")", con)
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.ExecuteNonQuery()
                Else
                    ogl = New OleDbCommand("update ipsec_proposal_temp set lifetime_seconds =? where ref=" & intdevnum & " and proposal_name=?", con)
                    ogl.Parameters.AddWithValue("?", commands(5))
                    ogl.Parameters.AddWithValue("?", commands(3))
                    ogl.ExecuteNonQuery()
                End If

            End If

        End If

    End Sub
End Class
