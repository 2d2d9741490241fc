' Turns parsed IPsec VPN configuration commands for the current simulated device into rows in four
' temp tables, and writes stored settings back out as a text block. Each update method first gets
' the device number from dev_names using system_device. It then tests whether a row keyed by
' commands(3) already exists for that device, and either inserts a row or updates one column, so
' repeated commands fill a row field by field. The save methods get the same device number, format
' the first stored row into a brace-delimited block and overwrite config_stmt.txt under
' App_path(). All queries share the form's open connection con.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' OleDb binds parameters by position, not by name, so values must be passed in the same order
    ''' as the ? placeholders in the SQL. A Nothing value is bound as an empty string instead of
    ''' being dropped, which keeps the count aligned with the placeholders.
    ''' </summary>
    Private Sub add_query_params(ByVal cmd As OleDbCommand, ByVal ParamArray values() As String)
        For Each value As String In values
            cmd.Parameters.AddWithValue("?", If(value, ""))
        Next
    End Sub

    ''' <summary>
    ''' Scans every proposal row of the device and compares column 0 with commands(3) after
    ''' upper-casing both, so "P1" and "p1" count as the same name. With no rows, or no match, the
    ''' loop ends without setting the result, and the function returns the default False.
    ''' </summary>
    Private Function check_ipsec_proposalname_exists(ByVal intdevnum As Integer) As Boolean
        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim str_proposalname As String = ""

        command = New OleDbCommand("select * from ipsec_proposal_temp where ref=" & intdevnum, con)
        rs = command.ExecuteReader

        While rs.Read
            str_proposalname = rs.Item(0)
            If UCase(str_proposalname) = UCase(commands(3)) Then
                check_ipsec_proposalname_exists = True
                Exit While
            End If

        End While
        rs.Close()

    End Function
    ''' <summary>
    ''' Only the first row returned for the device is written, whichever proposal that is. With no
    ''' rows, strdetail stays empty and the file is still overwritten with one blank line. Columns
    ''' are read by position as name, protocol, authentication, encryption and lifetime.
    ''' </summary>
    Private Sub save_ipsec_proposal_dettofile()
        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intfiletosave As Integer
        Dim intdevnum As Integer
        Dim strdetail As String = ""
        intfiletosave = FreeFile()

        ' The device name goes in as a LIKE parameter, so without wildcard characters it acts as
        ' an exact match. Only the first row read is used, and the code expects at least one.
        command = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        add_query_params(command, system_device)
        rs = command.ExecuteReader
        rs.Read()
        intdevnum = rs.Item(0)
        rs.Close()

        command = New OleDbCommand("select * from ipsec_proposal_temp where ref=" & intdevnum, con)
        rs = command.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            ' For a row (p1, esp, hmac-sha1-96, aes-128-cbc, 3600) this yields "proposal p1 {",
            ' then four lines indented by five spaces such as "protocol esp;" and
            ' "lifetime-seconds 3600;", then a closing brace.
            strdetail = "proposal " & rs.Item(0) & " {" & vbNewLine & Space(5) & "protocol " & rs.Item(1) & ";" & vbNewLine & Space(5) & "authentication-algorithm " & rs.Item(2) & ";" & vbNewLine & Space(5) & "encryption-algorithm " & rs.Item(3) & ";" & vbNewLine & Space(5) & "lifetime-seconds " & rs.Item(4) & ";" & vbNewLine & "}"

        End If
        rs.Close()
        ' OpenMode.Output truncates the file, so each save replaces whatever statement an earlier
        ' save wrote. The handle came from FreeFile, so it does not collide with other open file
        ' numbers.
        FileOpen(intfiletosave, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intfiletosave, strdetail)
        FileClose(intfiletosave)
    End Sub

    ''' <summary>
    ''' Upserts one field of an IPsec policy keyed by the name in commands(3), with commands(4)
    ''' choosing the field. For example, with commands(3)="pol1", commands(4)="proposals",
    ''' commands(5)="prop1" and no pol1 row yet, the row (pol1, prop1, device number) is inserted. A
    ''' later perfect-forward-secrecy command for pol1 then updates only secret_key on that same
    ''' row.
    ''' </summary>
    Private Sub update_ipsec_policy_det()

        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intdevnum As Integer

        command = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        add_query_params(command, system_device)
        rs = command.ExecuteReader
        rs.Read()
        intdevnum = rs.Item(0)
        rs.Close()
        If commands(4) <> "" Then
            ' For perfect-forward-secrecy the value is taken from commands(6), one token further
            ' on than for proposals, so commands(5) is not stored.
            If commands(4) = "perfect-forward-secrecy" Then
                If check_ipsec_policyname_exists(intdevnum) = False Then
                    ' The device number is joined into the SQL as an integer, while the typed
                    ' names go through parameters. The insert gives no value to the policy's other
                    ' columns.
                    command = New OleDbCommand("insert into ipsec_policy_temp(policy_name,secret_key,ref) values(?,?," & intdevnum & ")", con)
                    add_query_params(command, commands(3), commands(6))
                    command.ExecuteNonQuery()
                Else
                    ' Here the value placeholder comes before the name placeholder, so the
                    ' parameters are passed value first and name second.
                    command = New OleDbCommand("update ipsec_policy_temp set secret_key=? where ref=" & intdevnum & " and policy_name=?", con)
                    add_query_params(command, commands(6), commands(3))
                    command.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "proposals" Then
                If check_ipsec_policyname_exists(intdevnum) = False Then
                    command = New OleDbCommand("insert into ipsec_policy_temp(policy_name,proposal_name,ref) values(?,?," & intdevnum & ")", con)
                    add_query_params(command, commands(3), commands(5))
                    command.ExecuteNonQuery()
                Else
                    command = New OleDbCommand("update ipsec_policy_temp set proposal_name=? where ref=" & intdevnum & " and policy_name=?", con)
                    add_query_params(command, commands(5), commands(3))
                    command.ExecuteNonQuery()
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Same case-insensitive scan as the proposal check, run against column 0 of the policy table,
    ''' with the False result set up front.
    ''' </summary>
    Private Function check_ipsec_policyname_exists(ByVal intdevnum As Integer) As Boolean
        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim str_proposalname As String = ""
        check_ipsec_policyname_exists = False
        command = New OleDbCommand("select * from ipsec_policy_temp where ref=" & intdevnum, con)
        rs = command.ExecuteReader

        While rs.Read
            str_proposalname = rs.Item(0)
            If UCase(str_proposalname) = UCase(commands(3)) Then
                check_ipsec_policyname_exists = True
                Exit While
            End If

        End While
        rs.Close()

    End Function

    ''' <summary>
    ''' Columns are read as policy name, secret key and proposal name. The key line sits inside a
    ''' nested perfect-forward-secrecy block, and only the first row for the device is written.
    ''' </summary>
    Private Sub save_ipsec_policy_dettofile()
        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intfiletosave As Integer
        Dim intdevnum As Integer
        Dim strdetail As String = ""
        intfiletosave = FreeFile()

        command = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        add_query_params(command, system_device)
        rs = command.ExecuteReader
        rs.Read()
        intdevnum = rs.Item(0)
        rs.Close()

        command = New OleDbCommand("select * from ipsec_policy_temp where ref=" & intdevnum, con)
        rs = command.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            strdetail = "policy " & rs.Item(0) & " {" & vbNewLine & Space(5) & "perfect-forward-secrecy { " & vbNewLine & Space(5) & "keys " & rs.Item(1) & vbNewLine & Space(5) & "}" & vbNewLine & Space(5) & "proposals " & rs.Item(2) & ";" & vbNewLine & "}"
        End If
        rs.Close()
        FileOpen(intfiletosave, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intfiletosave, strdetail)
        FileClose(intfiletosave)
    End Sub

    ''' <summary>
    ''' Upserts one field of a VPN tunnel row keyed by commands(3). bind-interface and
    ''' establish-tunnels take their value from commands(5). ike uses commands(5) as a sub-keyword
    ''' (gateway or ipsec-policy) and commands(6) as the value. Any other keyword, or any other ike
    ''' sub-keyword, changes nothing.
    ''' </summary>
    Private Sub update_ipsec_vpn_det()

        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intdevnum As Integer

        command = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        add_query_params(command, system_device)
        rs = command.ExecuteReader
        rs.Read()
        intdevnum = rs.Item(0)
        rs.Close()
        If commands(4) <> "" Then
            If commands(4) = "bind-interface" Then
                If check_ipsec_vpnname_exists(intdevnum) = False Then
                    command = New OleDbCommand("insert into ipsec_vpntunnel_temp(vpn_name,bind_interface_name,ref) values(?,?," & intdevnum & ")", con)
                    add_query_params(command, commands(3), commands(5))
                    command.ExecuteNonQuery()
                Else
                    command = New OleDbCommand("update ipsec_vpntunnel_temp set bind_interface_name=? where ref=" & intdevnum & " and vpn_name=?", con)
                    add_query_params(command, commands(5), commands(3))
                    command.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "ike" Then

                If commands(5) = "gateway" Then
                    If check_ipsec_vpnname_exists(intdevnum) = False Then
                        command = New OleDbCommand("insert into ipsec_vpntunnel_temp(vpn_name,gateway_name,ref) values(?,?," & intdevnum & ")", con)
                        add_query_params(command, commands(3), commands(6))
                        command.ExecuteNonQuery()
                    Else
                        command = New OleDbCommand("update ipsec_vpntunnel_temp set gateway_name=? where ref=" & intdevnum & " and vpn_name=?", con)
                        add_query_params(command, commands(6), commands(3))
                        command.ExecuteNonQuery()
                    End If
                ElseIf commands(5) = "ipsec-policy" Then
                    If check_ipsec_vpnname_exists(intdevnum) = False Then
                        command = New OleDbCommand("insert into ipsec_vpntunnel_temp(vpn_name,policy_name,ref) values(?,?," & intdevnum & ")", con)
                        add_query_params(command, commands(3), commands(6))
                        command.ExecuteNonQuery()
                    Else
                        command = New OleDbCommand("update ipsec_vpntunnel_temp set policy_name=? where ref=" & intdevnum & " and vpn_name=?", con)
                        add_query_params(command, commands(6), commands(3))
                        command.ExecuteNonQuery()
                    End If
                End If

            ElseIf commands(4) = "establish-tunnels" Then
                If check_ipsec_vpnname_exists(intdevnum) = False Then
                    command = New OleDbCommand("insert into ipsec_vpntunnel_temp(vpn_name,established_tunnels,ref) values(?,?," & intdevnum & ")", con)
                    add_query_params(command, commands(3), commands(5))
                    command.ExecuteNonQuery()
                Else
                    command = New OleDbCommand("update ipsec_vpntunnel_temp set established_tunnels=? where ref=" & intdevnum & " and vpn_name=?", con)
                    add_query_params(command, commands(5), commands(3))
                    command.ExecuteNonQuery()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same case-insensitive lookup as the other name checks, against column 0 of the tunnel table.
    ''' It returns the default False when nothing matches.
    ''' </summary>
    Private Function check_ipsec_vpnname_exists(ByVal intdevnum As Integer) As Boolean
        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim str_proposalname As String = ""

        command = New OleDbCommand("select * from ipsec_vpntunnel_temp where ref=" & intdevnum, con)
        rs = command.ExecuteReader

        While rs.Read
            str_proposalname = rs.Item(0)
            If UCase(str_proposalname) = UCase(commands(3)) Then
                check_ipsec_vpnname_exists = True
                Exit While
            End If

        End While
        rs.Close()

    End Function

    ''' <summary>
    ''' Columns 0 to 4 are read as name, bind interface, gateway, IPsec policy and established
    ''' tunnels. Gateway and ipsec-policy are placed inside an ike block.
    ''' </summary>
    Private Sub save_ipsec_vpn_dettofile()
        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intfiletosave As Integer
        Dim intdevnum As Integer
        Dim strdetail As String = ""
        intfiletosave = FreeFile()

        command = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        add_query_params(command, system_device)
        rs = command.ExecuteReader
        rs.Read()
        intdevnum = rs.Item(0)
        rs.Close()

        command = New OleDbCommand("select * from ipsec_vpntunnel_temp where ref=" & intdevnum, con)
        rs = command.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            strdetail = "vpn " & rs.Item(0) & " {" & vbNewLine & Space(5) & "bind-interface " & rs.Item(1) & ";" & vbNewLine & Space(5) & "ike {" & vbNewLine & Space(5) & "gateway " & rs.Item(2) & vbNewLine & Space(5) & "ipsec-policy " & rs.Item(3) & vbNewLine & Space(5) & "}" & vbNewLine & Space(5) & "establish-tunnels " & rs.Item(4) & ";" & vbNewLine & "}"

        End If
        rs.Close()
        FileOpen(intfiletosave, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intfiletosave, strdetail)
        FileClose(intfiletosave)
    End Sub

    ''' <summary>
    ''' Handles a zone-pair policy command in two stages, which can both run on one call. The tokens
    ''' are: commands(3) from zone, commands(5) to zone, commands(7) policy name, commands(8) match
    ''' or then, commands(9) the match field or the action, commands(10) the match value or the word
    ''' tunnel, and commands(11) and commands(12) the tunnel kind and name.
    ''' </summary>
    Private Sub update_ipsec_policybased_det()
        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim intdevnum As Integer

        command = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        add_query_params(command, system_device)
        rs = command.ExecuteReader
        rs.Read()
        intdevnum = rs.Item(0)
        rs.Close()
        If commands(2) <> "" Then
            'Update the 'from_zone_name ,to_zone_name ' fields only
            If (commands(2) = "from-zone") And (commands(4) = "to-zone") Then
                ' Rows are keyed by from_zone_name alone. The update rewrites to_zone_name on the
                ' existing row for commands(3), so a second to-zone for the same from-zone
                ' replaces the first instead of adding a row. from_zone_name is set to the same
                ' value it is matched on, so it stays unchanged.
                If check_zone_name_exists(intdevnum) = True Then
                    command = New OleDbCommand("update ipsec_policybasedvpn_temp set from_zone_name=?, to_zone_name=? where ref=" & intdevnum & " and from_zone_name=?", con)
                    add_query_params(command, commands(3), commands(5), commands(3))
                    command.ExecuteNonQuery()
                ElseIf check_zone_name_exists(intdevnum) = False Then
                    command = New OleDbCommand("insert into ipsec_policybasedvpn_temp(from_zone_name,to_zone_name,ref) values(?,?," & intdevnum & ")", con)
                    add_query_params(command, commands(3), commands(5))
                    command.ExecuteNonQuery()
                End If
            End If
            ' If the zone stage just inserted a row, the existence check below finds it, as long
            ' as column 0 holds the from-zone name as the check assumes. A command carrying both
            ' zone keywords therefore reaches the update branch. The insert branch is reached when
            ' the zone keywords were not in positions 2 and 4.
            If commands(6) <> "" Then
                If check_zone_name_exists(intdevnum) = True Then
                    ' For example, "from-zone trust to-zone untrust policy p1 match source-address
                    ' any" in positions 2 to 10 gives commands(7)=p1, commands(9)=source-address
                    ' and commands(10)=any. It sets policy_name and source_address on the trust
                    ' row.
                    If commands(8) = "match" Then
                        If commands(9) = "source-address" Then
                            command = New OleDbCommand("update ipsec_policybasedvpn_temp set policy_name=? , source_address=? where ref=" & intdevnum & " and from_zone_name=?", con)
                            add_query_params(command, commands(7), commands(10), commands(3))
                            command.ExecuteNonQuery()
                        ElseIf commands(9) = "destination-address" Then
                            command = New OleDbCommand("update ipsec_policybasedvpn_temp set policy_name=? , destination_address=? where ref=" & intdevnum & " and from_zone_name=?", con)
                            add_query_params(command, commands(7), commands(10), commands(3))
                            command.ExecuteNonQuery()
                        ElseIf commands(9) = "application" Then
                            command = New OleDbCommand("update ipsec_policybasedvpn_temp set policy_name=? , match_application=? where ref=" & intdevnum & " and from_zone_name=?", con)
                            add_query_params(command, commands(7), commands(10), commands(3))
                            command.ExecuteNonQuery()
                        End If
                    ElseIf commands(8) = "then" Then
                        ' For then, commands(9) is the action itself and commands(10) is checked
                        ' for the word tunnel. "permit tunnel ipsec-vpn vpn1" stores then_action
                        ' permit and ipsec_vpn_name vpn1. When the action is not followed by
                        ' tunnel, only the action is stored. A tunnel kind other than the two
                        ' listed changes nothing.
                        If commands(10) = "tunnel" Then
                            If commands(11) = "ipsec-vpn" Then
                                command = New OleDbCommand("update ipsec_policybasedvpn_temp set policy_name=? , then_action=?,ipsec_vpn_name=? where ref=" & intdevnum & " and from_zone_name=?", con)
                                add_query_params(command, commands(7), commands(9), commands(12), commands(3))
                                command.ExecuteNonQuery()
                            ElseIf commands(11) = "pair-policy" Then
                                command = New OleDbCommand("update ipsec_policybasedvpn_temp set policy_name=? , then_action=?,ipsec_tunnel_name=? where ref=" & intdevnum & " and from_zone_name=?", con)
                                add_query_params(command, commands(7), commands(9), commands(12), commands(3))
                                command.ExecuteNonQuery()
                            End If
                        Else
                            command = New OleDbCommand("update ipsec_policybasedvpn_temp set policy_name=? , then_action=? where ref=" & intdevnum & " and from_zone_name=?", con)
                            add_query_params(command, commands(7), commands(9), commands(3))
                            command.ExecuteNonQuery()
                        End If
                    End If
                ElseIf check_zone_name_exists(intdevnum) = False Then
                    ' Each insert writes the zone pair together with the policy fields in one row,
                    ' since no row exists yet for the from-zone in commands(3).
                    If commands(8) = "match" Then
                        If commands(9) = "source-address" Then
                            command = New OleDbCommand("insert into ipsec_policybasedvpn_temp(from_zone_name,to_zone_name,policy_name,source_address,ref) values(?,?,?,?," & intdevnum & ")", con)
                            add_query_params(command, commands(3), commands(5), commands(7), commands(10))
                            command.ExecuteNonQuery()
                        ElseIf commands(9) = "destination-address" Then
                            command = New OleDbCommand("insert into ipsec_policybasedvpn_temp(from_zone_name,to_zone_name,policy_name,destination_address,ref) values(?,?,?,?," & intdevnum & ")", con)
                            add_query_params(command, commands(3), commands(5), commands(7), commands(10))
                            command.ExecuteNonQuery()
                        ElseIf commands(9) = "application" Then
                            command = New OleDbCommand("insert into ipsec_policybasedvpn_temp(from_zone_name,to_zone_name,policy_name,match_application,ref) values(?,?,?,?," & intdevnum & ")", con)
                            add_query_params(command, commands(3), commands(5), commands(7), commands(10))
                            command.ExecuteNonQuery()
                        End If
                    End If

                    ' This is a separate If, not an ElseIf, but match and then are different
                    ' values of commands(8), so at most one of the two insert groups runs.
                    If commands(8) = "then" Then
                        If commands(10) = "tunnel" Then
                            If commands(11) = "ipsec-vpn" Then
                                command = New OleDbCommand("insert into ipsec_policybasedvpn_temp(from_zone_name,to_zone_name,policy_name,then_action,ipsec_vpn_name,ref) values(?,?,?,?,?," & intdevnum & ")", con)
                                add_query_params(command, commands(3), commands(5), commands(7), commands(9), commands(12))
                                command.ExecuteNonQuery()
                            ElseIf commands(11) = "pair-policy" Then
                                command = New OleDbCommand("insert into ipsec_policybasedvpn_temp(from_zone_name,to_zone_name,policy_name,then_action,ipsec_tunnel_name,ref) values(?,?,?,?,?," & intdevnum & ")", con)
                                add_query_params(command, commands(3), commands(5), commands(7), commands(9), commands(12))
                                command.ExecuteNonQuery()
                            End If
                        Else
                            command = New OleDbCommand("insert into ipsec_policybasedvpn_temp(from_zone_name,to_zone_name,policy_name,then_action,ref) values(?,?,?,?," & intdevnum & ")", con)
                            add_query_params(command, commands(3), commands(5), commands(7), commands(9))
                            command.ExecuteNonQuery()
                        End If
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' The zone name is read from commands(3) once, before the query. Unlike the other name checks,
    ''' this comparison does not upper-case either side. It assumes column 0 of
    ''' ipsec_policybasedvpn_temp holds the from-zone name and returns False when nothing matches.
    ''' </summary>
    Private Function check_zone_name_exists(ByVal intdevnum As Integer) As Boolean
        Dim command As OleDbCommand
        Dim rs As OleDbDataReader
        Dim str_zone_name As String = commands(3)
        Dim str_zonename_exists As String = ""
        check_zone_name_exists = False

        command = New OleDbCommand("select * from ipsec_policybasedvpn_temp where ref=" & intdevnum, con)
        rs = command.ExecuteReader

        While rs.Read

            str_zonename_exists = rs.Item(0)
            If (str_zone_name = str_zonename_exists) Then
                check_zone_name_exists = True
                Exit While
            End If

        End While
        rs.Close()

    End Function

End Class
