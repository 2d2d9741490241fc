' Checks whether a value typed for a placeholder in a command, such as "<address>" or "<vlan_id>",
' is acceptable for that placeholder, and returns True or False. A single Select Case maps each
' placeholder string to a rule. Some rules are written inline: fixed keyword lists compared
' case-insensitively, inclusive numeric ranges and length limits. Others call a checker on the
' same form, passing it both the placeholder and the value. A few placeholders also use form
' state: the commands array tells which command is being built, and cmd_status receives a message
' when a referenced VLAN, VLAN member or address name is not found.
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Matching is on the full placeholder text, angle brackets included, so the caller must pass
    ''' the placeholder exactly as written in one of the Case lists; any other text matches nothing.
    ''' </summary>
    Private Function identfier_syntax_validate(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        ' Starting from False means a placeholder that matches no Case, or a Case whose test
        ' fails, returns False. The Cases below only set True or explicitly reset to False.
        identfier_syntax_validate = False
        Select Case identifier
            ' All seven name-like placeholders share one format checker, which receives the
            ' placeholder as well as the value.
            Case Is = "<host-name>", "<domain-name>", "<policy-name>", "<term-name>", "<group-name>", "<prefixlist-name>", "<filter-name>"
                If check_hostname_format(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            ' Interface and neighbor names go to their own checker rather than the general name
            ' format above.
            Case Is = "<interface-name>", "<neighbor-name>"
                If check_intandneighname(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<protocol-family>"
                ' StrComp with vbTextCompare returns 0 for a case-insensitive match, so "INET" and
                ' "Inet" pass here. "inet6" does not, because it belongs to the separate
                ' "<protocol_family1>" case.
                If StrComp(identifier_value, "inet", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<protocol_family1>"
                If StrComp(identifier_value, "inet6", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<type-name>"
                If StrComp(identifier_value, "internal", vbTextCompare) = 0 Or StrComp(identifier_value, "external", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<Aut_Sysnum>"
                ' Numeric cases follow one pattern. number_check gates the value first, and only
                ' then is it converted with CDbl and compared against an inclusive range, so CDbl
                ' never runs on a value number_check rejected. Here 0 and 65535 pass, and 65536
                ' fails.
                If number_check(identifier_value) Then
                    If CDbl(identifier_value) >= 0 And CDbl(identifier_value) <= 65535 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<preference>"
                If number_check(identifier_value) Then
                    ' The upper bound 4294967295 is outside the Integer range, and the comparison
                    ' is made on Double values from CDbl. "4294967295" passes and "4294967296"
                    ' fails.
                    If CDbl(identifier_value) >= 0 And CDbl(identifier_value) <= 4294967295 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<bgp-holdtime>"
                If number_check(identifier_value) Then
                    ' Hold time has a lower bound of 20 rather than 0: "19" fails, while "20" and
                    ' "65535" pass.
                    If CDbl(identifier_value) >= 20 And CDbl(identifier_value) <= 65535 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<text>"
                ' Up to 50 characters inclusive are accepted, and an empty value also passes: a
                ' 50-character text passes, 51 characters fail.
                If Not Len(identifier_value) > 50 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<address>", "<destination-prefix>", "<nexthop_address>", "<name-server-address>", "<area-id>", "<neighbor_addr>", "<lowhigh_address>", _
                      "<addresspool_subnet>", "<router_address>", "<gateway-address>"
                ' All ten address-like placeholders share checkfor_ipaddress_format, which
                ' receives the placeholder along with the value.
                If checkfor_ipaddress_format(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<encrypted-password>"
                ' Both ends are enforced: an empty value (Len 0) fails, 1 to 10 characters pass,
                ' and 11 fail.
                If Len(identifier_value) > 0 And Len(identifier_value) <= 10 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<type>"
                ' Unlike the keyword cases, which use StrComp with vbTextCompare, this one uses
                ' the = operator. Whether "PPP" is accepted therefore depends on the Option
                ' Compare setting in effect for this file.
                If identifier_value = "ppp" Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<speed>"
                ' Speed, rate and keepalive interval each have a dedicated checker that receives
                ' the placeholder and value.
                If interface_speed_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<rate>"
                If interface_bandwidth_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<holdtime_milliseconds>"
                If number_check(identifier_value) Then
                    ' The upper limit here is 65534, one below the 65535 used by the neighbouring
                    ' numeric cases, so "65535" fails.
                    If CDbl(identifier_value) >= 0 And CDbl(identifier_value) <= 65534 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<interval>"
                If interface_keepaliveinterval_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<logical_unit_number>"
                If number_check(identifier_value) Then
                    ' Inclusive range 0 to 16384: "16384" passes and "16385" fails.
                    If CDbl(identifier_value) >= 0 And CDbl(identifier_value) <= 16384 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<vlan_id>"
                If vlanid_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<vlan_id_number>"
                If vlanidnumber_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<cost>"
                If number_check(identifier_value) Then
                    ' Cost starts at 1, so "0" fails while "1" and "65535" pass.
                    If CDbl(identifier_value) >= 1 And CDbl(identifier_value) <= 65535 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<vlanid-name-all>"
                If vlanidnameall_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<port_mode>"
                ' Two keywords are accepted, in any letter case. Or evaluates both StrComp calls,
                ' and either match is enough.
                If StrComp(identifier_value, "access", vbTextCompare) = 0 Or StrComp(identifier_value, "trunk", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<link_mode>"
                If StrComp(identifier_value, "automatic", vbTextCompare) = 0 Or StrComp(identifier_value, "full-duplex", vbTextCompare) = 0 _
                    Or StrComp(identifier_value, "half-duplex", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<family_name>"
                If StrComp(identifier_value, "ethernet-switching", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<management>"
                If StrComp(identifier_value, "static", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<poe_priority>"
                If StrComp(identifier_value, "low", vbTextCompare) = 0 Or StrComp(identifier_value, "high", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<stp-mode>"
                If StrComp(identifier_value, "point-to-point", vbTextCompare) = 0 Or StrComp(identifier_value, "shared", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<vlan-name>"
                If vlanname_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<vlan.logical-interface-number>"
                If vlanlogicalinterface_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<logical_unit_vlanid>"
                ' This case checks existence rather than format: the value must be a VLAN number
                ' that checkforvlanexists accepts. On failure, cmd_status is overwritten with a
                ' message, replacing any earlier text.
                If Not checkforvlanexists(identifier_value) Then
                    identfier_syntax_validate = False
                    cmd_status = "This vlan number doesn't exist"
                Else
                    identfier_syntax_validate = True
                End If
            Case Is = "<vlan-id-low-vlan-id-high>"
                If vlanidlowhigh_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<vlan_members>"
                ' Same pattern for VLAN member names through check_vlanname_exists. The failure
                ' message again replaces cmd_status instead of appending to it.
                If Not check_vlanname_exists(identifier_value) Then
                    identfier_syntax_validate = False
                    cmd_status = "This vlan member doesn't exist"
                Else
                    identfier_syntax_validate = True
                End If
            Case Is = "<watts>"
                If number_check(identifier_value) Then
                    ' Inclusive range 0 to 19: "19" passes and "20" fails.
                    If CDbl(identifier_value) >= 0 And CDbl(identifier_value) <= 19 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<maxpower_watts>"
                If maxpowerwatt_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<aging_time_seconds>"
                If number_check(identifier_value) Then
                    ' Aging time needs at least 60: "59" fails, "1000000" passes and "1000001"
                    ' fails.
                    If CDbl(identifier_value) >= 60 And CDbl(identifier_value) <= 1000000 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<hello_time>"
                If hellotime_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<max_age>"
                If maxage_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<forward_delay>"
                If number_check(identifier_value) Then
                    ' Inclusive range 4 to 30: "3" and "31" fail.
                    If CDbl(identifier_value) >= 4 And CDbl(identifier_value) <= 30 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<bridge_priority>"
                If bridgepriority_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<port_num>"
                If portnumber_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<stpinterface_priority>"
                If stpinterface_priority_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<down-count>", "<up-count>", "<seconds>", "<deadinterval_sec>"
                ' Four count and time placeholders share one checker, which receives the
                ' placeholder with the value.
                If downupsecdeadinterval_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<leasetime_seconds>"
                If number_check(identifier_value) Then
                    ' Same 4294967295 ceiling as "<preference>", but the floor is 60 instead of 0.
                    If CDbl(identifier_value) >= 60 And CDbl(identifier_value) <= 4294967295 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<clock-rate>"
                ' Only these eight exact strings are accepted, ignoring case. "4.096MHz" passes,
                ' while "4.096 mhz" fails because StrComp compares whole strings.
                If StrComp(identifier_value, "2.048mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "2.341mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "2.731mhz", vbTextCompare) = 0 _
                    Or StrComp(identifier_value, "3.277mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "4.096mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "5.461mhz", vbTextCompare) = 0 _
                    Or StrComp(identifier_value, "8.192mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "16.384mhz", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<host>"
                If ipaddress_format_checking_forhost(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<protocol>"
                ' Routing protocol keywords, case-insensitive. "RIPng" passes through the last
                ' comparison.
                If StrComp(identifier_value, "rip", vbTextCompare) = 0 Or StrComp(identifier_value, "ospf", vbTextCompare) = 0 Or StrComp(identifier_value, "bgp", vbTextCompare) = 0 _
                    Or StrComp(identifier_value, "ripng", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<protocol-name>"
                If StrComp(identifier_value, "tcp", vbTextCompare) = 0 Or StrComp(identifier_value, "icmp", vbTextCompare) = 0 Or StrComp(identifier_value, "udp", vbTextCompare) = 0 _
                    Or StrComp(identifier_value, "ip", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<port-type>"
                If StrComp(identifier_value, "telnet", vbTextCompare) = 0 Or StrComp(identifier_value, "ssh", vbTextCompare) = 0 Or StrComp(identifier_value, "http", vbTextCompare) = 0 _
                    Or StrComp(identifier_value, "https", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<policy-names>", "<gateway-name>", "<proposal-name>", "<vpn-name>", "<source-zone-name>", "<destination-zone-name>", "<ipsec-tunnelname>", "<source-address-name>", _
                      "<destination-address-name>"
                ' Nine policy, gateway, VPN, zone and address-name placeholders share
                ' policyname_checking_forhost.
                If policyname_checking_forhost(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<router-id>"
                If routerid_checking_forhost(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<local_router-id>"
                If localrouterid_checking(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<ipv6_address>"
                identfier_syntax_validate = False
                ' The return value of validate_ipv6addresses is not used here. Validity is read
                ' afterwards from the form field stripvaddr, with a non-empty value meaning valid.
                ' That field has to reflect this call, so the test must follow the call directly.
                validate_ipv6addresses(identifier_value)
                If Not stripvaddr = "" Then
                    identfier_syntax_validate = True
                Else
                    identfier_syntax_validate = False
                End If
            Case Is = "<prefix_length>"
                identfier_syntax_validate = False
                ' "<prefix_length>" goes through the same IPv6 routine and the same stripvaddr
                ' test as "<ipv6_address>".
                validate_ipv6addresses(identifier_value)
                If Not stripvaddr = "" Then
                    identfier_syntax_validate = True
                Else
                    identfier_syntax_validate = False
                End If
            Case Is = "<destination_ipv6prefix>"
                identfier_syntax_validate = False
                ' Destination prefixes and next-hop addresses use their own IPv6 checkers, whose
                ' Boolean results are used directly rather than through stripvaddr.
                If validate_ipv6_destinationprefix(identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<nexthop_ipv6address>"
                identfier_syntax_validate = False
                If validate_ipv6_nexthopaddress(identifier_value) Then
                    identfier_syntax_validate = True
                    ' When the command's second word (commands(1), counting from zero) is "bgp", a
                    ' syntactically valid next hop must also pass condfor_bgpipaddressexists. The
                    ' result is reset to False first, so a failed lookup rejects the value; for
                    ' other commands the syntax check alone decides.
                    If commands(1) = "bgp" Then
                        identfier_syntax_validate = False
                        If condfor_bgpipaddressexists(identifier_value) Then
                            identfier_syntax_validate = True
                        End If
                    End If
                End If
            Case Is = "<ruleset_name>", "<pool_name>", "<rule_name>", "<zone_name>"
                ' These four names use check_hostname_format1, a separate checker from the one
                ' used for the host and policy names at the top of the Select.
                If check_hostname_format1(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<address-set>"
                ' Accepts only the literal keyword address-set, in any letter case.
                If StrComp(identifier_value, "address-set", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<address-name1>"
                If addressbookname_checking_forhost(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                    ' In an address-set command (commands(3), the fourth word, equals
                    ' "address-set"), the name must also already exist according to
                    ' check_address_nameexists. On failure the message is appended to cmd_status,
                    ' unlike the VLAN cases, so any text already there is kept.
                    If commands(3) = "address-set" Then
                        identfier_syntax_validate = False
                        If check_address_nameexists(identifier_value) Then
                            identfier_syntax_validate = True
                        Else
                            identfier_syntax_validate = False
                            cmd_status = cmd_status & "Address-Name not exist in the address book"
                        End If
                    End If
                End If
            Case Is = "<dh-group>"
                ' Keyword lists for key exchange and IPsec settings follow; each accepts only the
                ' listed strings, ignoring case.
                If StrComp(identifier_value, "group1", vbTextCompare) = 0 Or StrComp(identifier_value, "group2", vbTextCompare) = 0 Or StrComp(identifier_value, "group5", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<authentication-algorithms>"
                If StrComp(identifier_value, "md5", vbTextCompare) = 0 Or StrComp(identifier_value, "sha-256", vbTextCompare) = 0 Or StrComp(identifier_value, "sha1", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<ipsec-authentication-algorithm>"
                If StrComp(identifier_value, "hmac-md5-96", vbTextCompare) = 0 Or StrComp(identifier_value, "hmac-sha1-96", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<encryption-algorithms>"
                If StrComp(identifier_value, "3des-cbc", vbTextCompare) = 0 Or StrComp(identifier_value, "aes-128-cbc", vbTextCompare) = 0 Or StrComp(identifier_value, "aes-192-cbc", vbTextCompare) = 0 _
                    Or StrComp(identifier_value, "aes-256-cbc", vbTextCompare) = 0 Or StrComp(identifier_value, "des-cbc", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<lifetimeseconds>"
                If number_check(identifier_value) Then
                    ' Lifetime is inclusive from 60 to 86400: "59" and "86401" fail.
                    If CDbl(identifier_value) >= 60 And CDbl(identifier_value) <= 86400 Then
                        identfier_syntax_validate = True
                    End If
                End If
            Case Is = "<mode>"
                If StrComp(identifier_value, "main", vbTextCompare) = 0 Or StrComp(identifier_value, "aggressive", vbTextCompare) = 0 Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<key>"
                If Asccivalue_checking_forhost(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<vitual-interface-name>"
                ' The placeholder spelling "<vitual-interface-name>" is matched exactly as
                ' written, so callers must pass it in that form.
                If check_virtual_interface(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If
            Case Is = "<book-name>", "<address-name>"
                ' "<book-name>" and "<address-name>" use the same name checker as
                ' "<address-name1>", but skip its address-set existence lookup.
                If addressbookname_checking_forhost(identifier, identifier_value) Then
                    identfier_syntax_validate = True
                End If

        End Select
        ' Returns the value set by the matched Case, or the False set at the start when no Case
        ' matched.
        Return identfier_syntax_validate
    End Function

End Class
