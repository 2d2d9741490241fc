' Builds the text reports for the device named by system_device: its PC IP configuration, its IKE
' security associations and its IPsec security associations. All settings come from OleDb tables
' read through the shared connection con. Each report resolves the current device first. It then
' finds a peer device by matching an address against interface_details_pmt.interface_ip. Chains of
' check functions compare the first rows the local and peer devices hold in the proposal, policy,
' gateway and tunnel tables. A pair counts as established only when every compared value on both
' ends is non-empty, not "UA" and equal.
Imports System.Data.OleDb
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the IP configuration block for system_device, or "" when pcipv4prop has no row for
    ''' that hostname; only the first matching row is used. Column 7 acts as a DHCP flag. When it is
    ''' true, the DNS, DHCP server and lease fields come from fetch_dhcpserverdet; otherwise those
    ''' three lines print empty.
    ''' </summary>
    Private Function functoret_pcipdet() As String
        Dim objcmd As OleDbCommand
        Dim objdr As OleDbDataReader
        Dim strintname, strinetAdd, strgatewayip, strvirutalmac As String
        Dim strdhcpserver, strlease, strdhcpsrvdet, strdnsadd As String
        Dim arrdhcpdet() As String
        Dim strpcipdet As String = ""
        strdhcpserver = ""
        strlease = ""
        strdnsadd = ""
        'pcip property command
        objcmd = New OleDbCommand("select * from pcipv4prop where hostname=?", con)
        ' Appending "" turns a Nothing system_device into an empty string, so the parameter always
        ' carries a value; the same idiom recurs in the other lookups.
        objcmd.Parameters.AddWithValue("?", system_device & "")
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strintname = CStr(objdr(1))
            strinetAdd = CStr(objdr(2) & "/" & objdr(3))
            strgatewayip = CStr(objdr(4))
            strvirutalmac = CStr(objdr(9))
            If CBool(objdr(7)) Then
                strdhcpsrvdet = fetch_dhcpserverdet(CStr(objdr(2)), CStr(objdr(3)), strintname)
                ' The DHCP details arrive as fields joined by "#". For "x#y#z" UBound is 2, giving
                ' server x, DNS y and lease z. A result with no "#" (UBound 0) leaves all three
                ' empty, and two fields leave only the lease empty.
                arrdhcpdet = Split(strdhcpsrvdet, "#")
                If UBound(arrdhcpdet) > 0 Then
                    strdhcpserver = arrdhcpdet(0)
                    strdnsadd = arrdhcpdet(1)
                    If UBound(arrdhcpdet) > 1 Then
                        strlease = arrdhcpdet(2)
                    End If
                End If
            End If

            'create the pc ip config format
            strpcipdet = "Name :" & strintname & vbCrLf & "IP/Mask     : " & strinetAdd & vbCrLf & "Gateway     : " & strgatewayip & vbCrLf & "DNS         : " & strdnsadd & vbCrLf & "DHCP Server : " & strdhcpserver & vbCrLf & "DHCP lease  : " & strlease & vbCrLf & "MAC         : " & strvirutalmac

        End If
        objdr.Close()
        Return strpcipdet
    End Function

    ''' <summary>
    ''' Builds the IKE SA table with one line per ike_gateway_pmt row of the current device whose
    ''' column 2, the remote address, is filled in and not "UA". Each line is marked up when
    ''' check_phase1_cond passes for that address and down otherwise. Skipped rows consume no index.
    ''' With no listed rows only the header line is returned.
    ''' </summary>
    Private Function functoret_ike_security_associations() As String
        Dim objcmd As OleDbCommand
        Dim objdr As OleDbDataReader
        Dim intdevid As Integer
        Dim strmode, strstatus As String
        Dim strindex As Integer = 1
        Dim str_InitiatorCookie, strResponderCookie As String
        Dim strstate As String = ""
        Dim intlen As Integer = 10
        ' Both cookies are drawn once per call, so every row of one report shows the same pair,
        ' each 10 characters long.
        str_InitiatorCookie = GenerateRandomString(intlen)
        intlen = 10
        strResponderCookie = GenerateRandomString(intlen)
        ' Header row; the Space padding below aligns each row's values under it at widths 8, 20,
        ' 7, 18 and 18.
        strmode = "Index   Remote Address      State  Initiator cookie  Responder cookie  Mode"
        'get the device number
        objcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ' intdevid stays 0 when dev_names has no matching name, and the gateway query then runs
        ' with ref 0.
        objcmd.Parameters.AddWithValue("?", system_device & "")
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            intdevid = CInt(objdr(0))
        End If
        objdr.Close()
        'check table command
        objcmd = New OleDbCommand("select * from ike_gateway_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", intdevid)
        objdr = objcmd.ExecuteReader
        While objdr.Read
            strstatus = CStr(objdr(2))
            If strstatus <> "" And strstatus <> "UA" Then
                'check phase 1 condition
                If check_phase1_cond(intdevid, strstatus) Then
                    ' Example of the padding: index 1 gets 7 spaces and a 12-character address
                    ' gets 8, so the state starts at column 29. A value longer than its width
                    ' makes Space receive a negative count, which raises ArgumentException.
                    strstate = "up"
                    ' Each row both starts and ends with vbCrLf, so consecutive rows in the
                    ' finished table are separated by a blank line.
                    strmode = strmode & vbCrLf & CStr(strindex) & Space(8 - Len(CStr(strindex))) & strstatus & Space(20 - Len(strstatus)) & strstate & Space(7 - Len(strstate)) & str_InitiatorCookie & Space(18 - Len(str_InitiatorCookie)) & strResponderCookie & Space(18 - Len(strResponderCookie)) & "Main" & vbCrLf

                    ' The index is incremented in both branches, so up and down rows share one
                    ' numbering sequence.
                    strindex = strindex + 1
                Else
                    strstate = "down"
                    strmode = strmode & vbCrLf & CStr(strindex) & Space(8 - Len(CStr(strindex))) & strstatus & Space(20 - Len(strstatus)) & strstate & Space(7 - Len(strstate)) & str_InitiatorCookie & Space(18 - Len(str_InitiatorCookie)) & strResponderCookie & Space(18 - Len(strResponderCookie)) & "Main" & vbCrLf

                    strindex = strindex + 1
                End If
            End If
        End While
        objdr.Close()
        Return strmode
    End Function
    ''' <summary>
    ''' Returns iLength characters, each picked at random from the 36 lowercase letters and digits.
    ''' Random.Next's upper bound is exclusive, so indexes 0 to 35 cover the whole set. An iLength
    ''' of 0 or less gives "", and iLength is not changed despite being ByRef.
    ''' </summary>
    Private Function GenerateRandomString(ByRef iLength As Integer) As String
        Static nChoice As Random
        Dim chars() As Char

        ' The Random is created once and kept between calls, so consecutive calls return
        ' different strings.
        If nChoice Is Nothing Then nChoice = New Random
        chars = "abcdefghijklmnopqrstuvwxyz0123456789".ToCharArray
        Dim strrandomstring As String = ""

        For i = 0 To iLength - 1
            strrandomstring = strrandomstring & chars(nChoice.Next(0, chars.Length))
        Next
        Return strrandomstring
    End Function
    ''' <summary>
    ''' Decides whether phase 1 holds between the current device and the peer that owns the
    ''' interface whose IP is strpeeradd. An address not found in interface_details_pmt returns
    ''' False at once. Otherwise every check below runs before the results are combined.
    ''' </summary>
    Private Function check_phase1_cond(ByVal intdevid As Integer, ByVal strpeeradd As String) As Boolean
        Dim objcmd As OleDbCommand = New OleDbCommand("select * from interface_details_pmt where interface_ip=?", con)
        objcmd.Parameters.AddWithValue("?", strpeeradd & "")
        Dim objdr As OleDbDataReader = objcmd.ExecuteReader
        Dim intpeerdevid As Integer
        If objdr.HasRows Then
            objdr.Read()
            intpeerdevid = CInt(objdr("dev_num"))
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()

        ' The proposal-policy and gateway-policy checks are applied to both the peer and the local
        ' device, so a gap on either end fails phase 1.
        Dim bolsrcike_pro As Boolean = check_ike_proposalandpolicy(intpeerdevid)
        Dim bol_desike_pro As Boolean = check_ike_proposalandpolicy(intdevid)
        Dim bolsrc_gate As Boolean = check_ike_gatewayandpolicy(intpeerdevid)
        Dim bol_desgate As Boolean = check_ike_gatewayandpolicy(intdevid)
        bolsrc_gate = check_ike_gatewayandpolicy(intpeerdevid)
        ' The peer is passed first and the local device second, matching check_ikeauthentication's
        ' (intdevid1, srcdevid) order.
        Dim bolauth As Boolean = check_ikeauthentication(intpeerdevid, intdevid)
        If bolsrcike_pro And bolsrc_gate And bolauth And bol_desike_pro And bol_desgate Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Passes only when both devices have an ike_proposal_pmt row whose authentication_method,
    ''' dh_group, authentication_algorithm and encryption_algorithm are all non-empty and not "UA".
    ''' All four pairs must also be equal, and check_ikepolicy must agree. Only the first row per
    ''' device is read. A NULL in any of these columns makes CStr raise InvalidCastException instead
    ''' of returning False.
    ''' </summary>
    Private Function check_ikeauthentication(ByVal intdevid1 As Integer, ByVal srcdevid As Integer) As Boolean

        Dim objcmd As OleDbCommand = New OleDbCommand("select * from ike_proposal_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", srcdevid)
        Dim objdr As OleDbDataReader = objcmd.ExecuteReader
        Dim strsrcauthmodel, strsrcauthmethod, strsrcproalgo, strsrcenca As String
        'get the source ike proposal details
        If objdr.HasRows Then
            objdr.Read()
            strsrcauthmodel = CStr(objdr("authentication_method"))
            strsrcauthmethod = CStr(objdr("dh_group"))
            strsrcproalgo = CStr(objdr("authentication_algorithm"))
            strsrcenca = CStr(objdr("encryption_algorithm"))
            ' Closing the reader before validating means the early Return False paths leave no
            ' reader open.
            objdr.Close()
            If strsrcproalgo <> "" And strsrcproalgo <> "UA" Then
            Else
                Return False
            End If
            If strsrcauthmethod <> "" And strsrcauthmethod <> "UA" Then
            Else
                Return False
            End If
            If strsrcauthmodel <> "" And strsrcauthmodel <> "UA" Then
            Else
                Return False
            End If
            If strsrcenca <> "" And strsrcenca <> "UA" Then
            Else
                Return False
            End If
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()

        'get the destb ike proposal details
        objcmd = New OleDbCommand("select * from ike_proposal_pmt where ref=?", con)
        ' The peer's proposal row is read with the same columns and the same rejection rules as
        ' the local one above.
        objcmd.Parameters.AddWithValue("?", intdevid1)
        objdr = objcmd.ExecuteReader
        Dim strdesauthmodel, strdesauthmethod, strdesproalgo, strdesenca As String
        If objdr.HasRows Then
            objdr.Read()
            strdesauthmodel = CStr(objdr("authentication_method"))
            strdesauthmethod = CStr(objdr("dh_group"))
            strdesproalgo = CStr(objdr("authentication_algorithm"))
            strdesenca = CStr(objdr("encryption_algorithm"))
            objdr.Close()
            If strdesproalgo <> "" And strdesproalgo <> "UA" Then
            Else
                Return False
            End If
            If strdesauthmethod <> "" And strdesauthmethod <> "UA" Then
            Else
                Return False
            End If
            If strdesauthmodel <> "" And strdesauthmodel <> "UA" Then
            Else
                Return False
            End If
            If strdesenca <> "" And strdesenca <> "UA" Then
            Else
                Return False
            End If
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()
        'check the ike availability
        Dim bolike As Boolean = check_ikepolicy(intdevid1, srcdevid)
        ' Example: local aes/sha1/group2 against peer aes/sha1/group5 fails on dh_group even
        ' though both rows are complete.
        If strsrcproalgo = strdesproalgo And strsrcauthmodel = strdesauthmodel And strsrcauthmethod = strdesauthmethod And strsrcenca = strdesenca And bolike Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Passes when both devices' first ike_policy_pmt rows have a mode and a pre_shared_key that
    ''' are non-empty and not "UA", and both values are equal on the two sides. A missing row or an
    ''' unset value returns False before any comparison.
    ''' </summary>
    Private Function check_ikepolicy(ByVal desdevid As Integer, ByVal srcdevid As Integer) As Boolean
        Dim objcmd As OleDbCommand
        Dim objdr As OleDbDataReader
        Dim strsrcmode As String = ""
        Dim strsrcPSK As String = ""
        Dim strdesmode As String = ""
        Dim strdesPSK As String = ""
        'get the stored source info
        objcmd = New OleDbCommand("select * from ike_policy_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", srcdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strsrcmode = CStr(objdr("mode"))
            strsrcPSK = CStr(objdr("pre_shared_key"))
            objdr.Close()
            If strsrcmode <> "" And strsrcmode <> "UA" Then
            Else
                Return False
            End If
            If strsrcPSK <> "" And strsrcPSK <> "UA" Then
            Else
                Return False
            End If
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()
        'get the stored destb info
        objcmd = New OleDbCommand("select * from ike_policy_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", desdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strdesmode = CStr(objdr("mode"))
            strdesPSK = CStr(objdr("pre_shared_key"))
            objdr.Close()
            If strdesmode <> "" And strdesmode <> "UA" Then
            Else
                Return False
            End If
            If strdesPSK <> "" And strdesPSK <> "UA" Then
            Else
                Return False
            End If
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()
        ' Example: modes "main" and "main" with keys "k1" and "k2" return False; both fields must
        ' match.
        If strsrcmode = strdesmode And strsrcPSK = strdesPSK Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Compares column 0 of the device's first ike_proposal_pmt row with column 2 of its first
    ''' ike_policy_pmt row. A missing row in either table returns False.
    ''' </summary>
    Private Function check_ike_proposalandpolicy(ByVal intdevid As Integer) As Boolean
        Dim objcmd As OleDbCommand
        Dim objdr As OleDbDataReader
        Dim strproposaladd, strpolicyadd As String
        objcmd = New OleDbCommand("select * from ike_proposal_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", intdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strproposaladd = CStr(objdr(0))
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()

        objcmd = New OleDbCommand("select * from ike_policy_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", intdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strpolicyadd = CStr(objdr(2))
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()
        If strproposaladd = strpolicyadd Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as check_ike_proposalandpolicy. It compares column 1 of the
    ''' device's first ike_gateway_pmt row with column 0 of its first ike_policy_pmt row.
    ''' </summary>
    Private Function check_ike_gatewayandpolicy(ByVal intdevid As Integer) As Boolean

        Dim objcmd As OleDbCommand = New OleDbCommand("select * from ike_gateway_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", intdevid)
        Dim objdr As OleDbDataReader = objcmd.ExecuteReader
        Dim strikegateadd, stripolicy As String
        If objdr.HasRows Then
            objdr.Read()
            strikegateadd = CStr(objdr(1))
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()

        objcmd = New OleDbCommand("select * from ike_policy_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", intdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            stripolicy = CStr(objdr(0))
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()
        If strikegateadd = stripolicy Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the IPsec SA table from the current device's ipsec_proposal_pmt rows. A row is listed
    ''' only when check_ipsec_phase2cond passes for the device's IKE gateway address. The index and
    ''' the tunnel count both grow only for listed rows. When no row passes, the result is "" with
    ''' no total or heading line.
    ''' </summary>
    Private Function functoret_ipsec_security_associations() As String
        Dim objcmd As OleDbCommand
        Dim objdr As OleDbDataReader
        Dim intdevid As Integer
        Dim strproposalname, strencua, strauthuat As String
        Dim stroutput As String = ""
        Dim strpfsgroup, strgateadd As String
        Dim intheadingwidth As String
        Dim intlifespan As Integer
        Dim strfinallifespan As String
        Dim intindexcntr, intactivetunnels As Integer
        Dim strtunneldet As String = ""
        intindexcntr = 1
        intactivetunnels = 0
        ' Heading text; the row padding below uses widths 5, 17, 7 (the fixed "500    "), 32 and
        ' 13 to line values up beneath it.
        intheadingwidth = "ID   Gateway          Port   Algorithm" & Space(23) & "SPI  Life:sec/kb  Mon  vsys"

        'retrieve the device number
        objcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        objcmd.Parameters.AddWithValue("?", system_device & "")
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            intdevid = CInt(objdr(0))
        End If
        objdr.Close()
        'check table condition
        objcmd = New OleDbCommand("select * from ipsec_proposal_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", intdevid)
        objdr = objcmd.ExecuteReader
        ' Each proposal row triggers its own gateway lookup and phase-2 check while this reader
        ' stays open.
        While objdr.Read
            strproposalname = CStr(objdr(1))
            strencua = CStr(objdr(2))
            strauthuat = CStr(objdr(3))
            intlifespan = CInt(objdr(4))
            ' Example: a column-4 lifetime of 3600 becomes "3600/unlim"; CInt raises an exception
            ' on a non-numeric value.
            strfinallifespan = CStr(intlifespan) & "/" & "unlim"
            ' Example: name p1, authentication sha1 and encryption aes give "p1 :sha1/aes", which
            ' must fit within 32 characters for the padding.
            strpfsgroup = strproposalname & " " & ":" & strauthuat & "/" & strencua
            ' The gateway depends only on intdevid, so every row gets the same address and repeats
            ' the same lookups. A device with no gateway row gets "", and the phase-2 lookup then
            ' runs with an empty address.
            strgateadd = fetch_ikegateway_add(intdevid)
            If check_ipsec_phase2cond(intdevid, strgateadd) Then
                strtunneldet = strtunneldet & vbCrLf & CStr(intindexcntr) & Space(5 - Len(CStr(intindexcntr))) & strgateadd & Space(17 - Len(strgateadd)) & "500    " & strpfsgroup & Space(32 - Len(strpfsgroup)) & "-    " & strfinallifespan & Space(13 - Len(strfinallifespan)) & "-    " & "0" & vbCrLf

                intindexcntr = intindexcntr + 1
                intactivetunnels = intactivetunnels + 1
            End If
        End While
        objdr.Close()
        ' The total and heading are added only when at least one tunnel passed.
        If intactivetunnels > 0 Then
            stroutput = "Total active tunnels " & CStr(intactivetunnels) & vbCrLf & intheadingwidth & vbCrLf & strtunneldet
        End If
        Return stroutput
    End Function
    ''' <summary>
    ''' Returns column 2 of the device's first ike_gateway_pmt row, the same column the IKE report
    ''' prints as the remote address, or "" when the device has none.
    ''' </summary>
    Private Function fetch_ikegateway_add(ByVal intdevid As Integer) As String
        Dim strikegateadd As String = ""
        Dim objcmd As OleDbCommand = New OleDbCommand("select * from ike_gateway_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", intdevid)
        Dim objdr As OleDbDataReader = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strikegateadd = CStr(objdr(2))
        End If
        objdr.Close()
        Return strikegateadd
    End Function
    ''' <summary>
    ''' Maps the gateway address to the peer device through interface_details_pmt and returns
    ''' check_ipsecauthentication for peer and local. An address with no interface row gives False.
    ''' </summary>
    Private Function check_ipsec_phase2cond(ByVal intdevid As Integer, ByVal strgatewayadd As String) As Boolean
        Dim objcmd As OleDbCommand = New OleDbCommand("select * from interface_details_pmt where interface_ip=?", con)
        objcmd.Parameters.AddWithValue("?", strgatewayadd & "")
        Dim objdr As OleDbDataReader = objcmd.ExecuteReader
        Dim int_peerdevid As Integer
        If objdr.HasRows Then
            objdr.Read()
            int_peerdevid = CInt(objdr("dev_num"))
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()
        Dim bolauth As Boolean = check_ipsecauthentication(int_peerdevid, intdevid)
        If bolauth Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Phase 2 holds when both devices' first ipsec_policy_pmt rows have a column-1 value that is
    ''' non-empty, not "UA" and equal. check_ipsec_proposals and check_ipsec_vpntunnel_established
    ''' must also both pass. Here desdevid is the peer and srcdevid the local device.
    ''' </summary>
    Private Function check_ipsecauthentication(ByVal desdevid As Integer, ByVal srcdevid As Integer) As Boolean
        Dim objcmd As OleDbCommand
        Dim objdr As OleDbDataReader
        Dim strsrcmode As String = ""
        Dim strdesmode As String = ""
        objcmd = New OleDbCommand("select * from ipsec_policy_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", srcdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strsrcmode = CStr(objdr(1))
            If strsrcmode <> "" And strsrcmode <> "UA" Then
            Else
                objdr.Close()
                Return False
            End If
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()

        objcmd = New OleDbCommand("select * from ipsec_policy_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", desdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strdesmode = CStr(objdr(1))
            If strdesmode <> "" And strdesmode <> "UA" Then
            Else
                objdr.Close()
                Return False
            End If
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()
        ' Both sub-checks run even when the first fails, because their results are combined only
        ' afterwards.
        Dim bolipsec_pro As Boolean = check_ipsec_proposals(desdevid, srcdevid)

        Dim bolvpntunnel_est As Boolean = check_ipsec_vpntunnel_established(desdevid, srcdevid)
        If bolipsec_pro And bolvpntunnel_est Then
            If strdesmode = strsrcmode Then
                Return True
            Else
                Return False

            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads columns 1 to 3 of each device's first ipsec_proposal_pmt row; these are the name,
    ''' encryption and authentication columns the IPsec report prints. All six values must be filled
    ''' in and not "UA", and each pair must be equal.
    ''' </summary>
    Private Function check_ipsec_proposals(ByVal desdevid As Integer, ByVal srcdevid As Integer) As Boolean
        Dim objcmd As OleDbCommand = New OleDbCommand("select * from ipsec_proposal_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", srcdevid)
        Dim objdr As OleDbDataReader = objcmd.ExecuteReader
        Dim strsrcproposalname, strsrcenua, strsrcauthuat As String
        Dim strdesproposalname, strdesenua, strdesauthuat As String
        If objdr.HasRows Then
            objdr.Read()
            strsrcproposalname = CStr(objdr(1))
            strsrcenua = CStr(objdr(2))
            strsrcauthuat = CStr(objdr(3))
            objdr.Close()
            If strsrcproposalname <> "" And strsrcproposalname <> "UA" Then
            Else
                Return False
            End If
            If strsrcenua <> "" And strsrcenua <> "UA" Then
            Else
                Return False
            End If
            If strsrcauthuat <> "" And strsrcauthuat <> "UA" Then
            Else
                Return False
            End If
        Else
            Return False
        End If
        objdr.Close()

        objcmd = New OleDbCommand("select * from ipsec_proposal_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", desdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strdesproposalname = CStr(objdr(1))
            strdesenua = CStr(objdr(2))
            strdesauthuat = CStr(objdr(3))
            objdr.Close()
            If strdesproposalname <> "" And strdesproposalname <> "UA" Then
            Else
                Return False
            End If
            If strdesenua <> "" And strdesenua <> "UA" Then
            Else
                Return False
            End If
            If strdesauthuat <> "" And strdesauthuat <> "UA" Then
            Else
                Return False
            End If
        Else
            Return False
        End If
        objdr.Close()

        ' Example: p1/aes/sha1 on both sides passes, while p1/aes/sha1 against p1/3des/sha1 fails
        ' on column 2.
        If strsrcenua = strdesenua And strsrcproposalname = strdesproposalname And strsrcauthuat = strdesauthuat Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Checks each side in turn, local then peer, and any missing row returns False. The first
    ''' ipsec_vpntunnel_pmt row must have a column-4 value that is non-empty and not "UA". Its
    ''' column 2 must equal column 0 of the same device's first ike_gateway_pmt row. Finally the two
    ''' column-4 values must match.
    ''' </summary>
    Private Function check_ipsec_vpntunnel_established(ByVal desdevid As Integer, ByVal srcdevid As Integer) As Boolean
        Dim objcmd As OleDbCommand
        Dim objdr As OleDbDataReader
        Dim strsrcmon, strdesmon As String
        Dim strgatenameofsrc, strgatenameofdes As String
        Dim strptr As String = ""
        objcmd = New OleDbCommand("select * from ipsec_vpntunnel_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", srcdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strsrcmon = CStr(objdr(4))
            ' Column 2 is kept to compare with column 0 of this device's ike_gateway_pmt row
            ' below.
            strgatenameofsrc = CStr(objdr(2))
            If strsrcmon <> "" And strsrcmon <> "UA" Then
            Else
                objdr.Close()
                Return False
            End If
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()

        'verify the src gate name with the gateway available in ikegateway table
        objcmd = New OleDbCommand("select * from ike_gateway_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", srcdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strptr = CStr(objdr(0))
        End If
        objdr.Close()
        ' An empty or "UA" value on either side fails just as a mismatch does, so a tunnel row
        ' naming anything other than the device's own gateway entry is rejected.
        If strptr <> "" And strptr <> "" Then
            If strgatenameofsrc <> "UA" And strptr <> "UA" Then
                If strgatenameofsrc = strptr Then
                    'proceed for des connection
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

        objcmd = New OleDbCommand("select * from ipsec_vpntunnel_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", desdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strdesmon = CStr(objdr(4))
            'connection for des end
            strgatenameofdes = CStr(objdr(2))
            If strdesmon <> "" And strdesmon <> "UA" Then
            Else
                objdr.Close()
                Return False
            End If
        Else
            objdr.Close()
            Return False
        End If
        objdr.Close()
        'verify the des gate name with the gateway available in ikegateway table
        strptr = ""
        objcmd = New OleDbCommand("select * from ike_gateway_pmt where ref=?", con)
        objcmd.Parameters.AddWithValue("?", desdevid)
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strptr = CStr(objdr(0))
        End If
        objdr.Close()
        If strptr <> "" And strptr <> "" Then
            If strgatenameofdes <> "UA" And strptr <> "UA" Then
                If strgatenameofdes = strptr Then
                    'proceed for des connection
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
        ' Example: column-4 values "A" and "A" pass, while "A" against "B" fails even when both
        ' gateway names match.
        If strsrcmon = strdesmon Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Finds the current device's interface with address stripadd and follows it to the next device
    ''' and interface. From that side's address and prefix it derives a subnet key, then looks up
    ''' DNS data for that key on the next device. Returns the next-side address, then "#", then
    ''' fetch_dnsdet's result.
    ''' </summary>
    Private Function fetch_dhcpserverdet(ByVal stripadd As String, ByVal strmaskadd As String, _
                                         ByVal strhname As String) As String
        Dim strdhcpdet As String
        Dim objcmd As OleDbCommand
        Dim objdr, objdr1 As OleDbDataReader
        Dim strmask As String = ""
        Dim strdhcpserveradd As String = ""
        Dim strdhcpsubnet, strdestnceofdhcpsubnet, strnextdev, strdnsdet As String
        Dim intindex As Integer
        ' The current device's number scopes the interface lookup, so stripadd must belong to
        ' system_device.
        Dim intdevicenum As Integer = function_toretdevicenumber(system_device)
        Dim inttmpdevicenum As Integer
        Dim strnextint As String = ""
        'retrieve the dhcp subnet from the interface table
        objcmd = New OleDbCommand("select next_dev,next_interface_name,next_interface_ip,next_interface_mask from interface_details_pmt where dev_num=? and interface_ip=?", con)
        objcmd.Parameters.AddWithValue("?", intdevicenum)
        objcmd.Parameters.AddWithValue("?", stripadd & "")
        objdr = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            strnextdev = CStr(objdr(0))
            strnextint = CStr(objdr(1))
            ' fetchdeviceindex's result picks the branch. A value of 1 takes the address and
            ' prefix straight from this interface row; any other value goes through the next
            ' device's VLAN.
            intindex = fetchdeviceindex(strnextdev)
            If intindex = 1 Then
                ' strmask receives next_interface_ip and strdhcpserveradd receives
                ' next_interface_mask, and they are used in those roles below. The first is
                ' returned ahead of "#"; the second feeds destntion_prefix_calculation and is
                ' written after "/".
                strmask = CStr(objdr(2))
                strdhcpserveradd = CStr(objdr(3))
            Else
                inttmpdevicenum = function_toretdevicenumber(strnextdev)
                Dim strvlanname As String = fetch_vlannameofthe_interface(inttmpdevicenum, strnextint)
                objcmd = New OleDbCommand("select * from vlan_details_pmt where dev_ref=? and vlan_name=?", con)
                objcmd.Parameters.AddWithValue("?", inttmpdevicenum)
                objcmd.Parameters.AddWithValue("?", strvlanname & "")
                objdr1 = objcmd.ExecuteReader
                If objdr1.HasRows Then
                    objdr1.Read()
                    ' In the VLAN branch the address comes from column 10 of the vlan_details_pmt
                    ' row and the prefix is fixed at "24". With no VLAN row both stay "".
                    strmask = CStr(objdr1(10))
                    strdhcpserveradd = "24"
                End If
                objdr1.Close()
            End If
            'fetch the dhcp subnet from the dhcp table
            strdestnceofdhcpsubnet = destntion_prefix_calculation(strdhcpserveradd)
            strdhcpsubnet = subnetanding(strmask, strdestnceofdhcpsubnet)
            strdhcpsubnet = strdhcpsubnet & "/" & strdhcpserveradd
            ' The DHCP lookup uses the next device's name, not the current device's.
            strdnsdet = fetch_dnsdet(strdhcpsubnet, strnextdev)
            ' With a DHCP row this yields three "#" fields, which functoret_pcipdet shows as DHCP
            ' server, DNS and lease. Without one, fetch_dnsdet gives Nothing, leaving "address#",
            ' so only the server field is filled.
            strdhcpdet = strmask & "#" & strdnsdet
        End If
        objdr.Close()
        Return strdhcpdet
    End Function
    ''' <summary>
    ''' Returns column 1 of the first vlan_interfacedet_temp row for that interface name and device,
    ''' or "" when there is none.
    ''' </summary>
    Private Function fetch_vlannameofthe_interface(ByVal intdevnum As Integer, ByVal strintname As String) As String
        Dim objcmd As OleDbCommand
        Dim objdr1 As OleDbDataReader
        Dim strvlanval As String = ""
        objcmd = New OleDbCommand("select * from vlan_interfacedet_temp where int_name=? and dev_ref=?", con)
        objcmd.Parameters.AddWithValue("?", strintname & "")
        objcmd.Parameters.AddWithValue("?", intdevnum)
        objdr1 = objcmd.ExecuteReader
        If objdr1.HasRows Then
            objdr1.Read()
            strvlanval = CStr(objdr1(1))
        End If
        ' The return value is set through the function name before the reader is closed, and the
        ' function then ends with that value.
        fetch_vlannameofthe_interface = strvlanval
        objdr1.Close()
    End Function
    ''' <summary>
    ''' Looks up DHCP_Details_pmt by device name and subnet string and returns columns 3 and 6
    ''' joined by "#". With no match the return value is never assigned, so the caller receives
    ''' Nothing, which VB's &amp; operator treats as an empty string.
    ''' </summary>
    Private Function fetch_dnsdet(ByVal strdhcpsubnet As String, ByVal strtmpdevname As String) As String

        Dim objcmd As OleDbCommand = New OleDbCommand("select * from DHCP_Details_pmt where devname=? and dhcp_subnet=?", con)
        objcmd.Parameters.AddWithValue("?", strtmpdevname & "")
        objcmd.Parameters.AddWithValue("?", strdhcpsubnet & "")
        Dim objdr As OleDbDataReader = objcmd.ExecuteReader
        If objdr.HasRows Then
            objdr.Read()
            fetch_dnsdet = CStr(objdr(3) & "#" & objdr(6))
        End If
        objdr.Close()
    End Function

End Class
