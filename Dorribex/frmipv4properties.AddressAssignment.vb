' Gives the host named by system_device an IPv4 address on its Ethernet0 interface. It either
' takes the first free address from a DHCP pool row or saves the address the user typed.
' butok_Click picks the path: automatic runs fetchipaddfromdhcpserver1, and manual runs
' validateipmaskdefgateway and then saveipaddmaskanddefgateway. Both paths write
' interface_details_temp and pcipv4prop through parameterised queries on the shared connection
' con, then call commit_check. Free-address checks compare a candidate against interface
' addresses, the first DHCP_Details_temp row and vlan_details_temp, and turn the host name into a
' dev_names device number.
Imports System.Data.OleDb

Partial Public Class frmipv4properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' OleDb binds "?" placeholders by position, not by name, so every caller must add its values
    ''' in the same order as the ? marks in its SQL text. A Nothing value is replaced by an empty
    ''' string, so a value is always supplied.
    ''' </summary>
    Private Sub addparameter(ByVal cmd As OleDbCommand, ByVal value As Object)
        If value Is Nothing Then value = ""
        cmd.Parameters.AddWithValue("?", value)
    End Sub

    ''' <summary>
    ''' Automatic path. It refuses a device that already holds an address, then reads this host's
    ''' pool row and checks the server address against that pool. It scans the pool's last octet for
    ''' a free address and writes the result, with a fresh MAC, to DHCP_Details_temp,
    ''' interface_details_temp (both sides of the link) and pcipv4prop. Every failure shows a
    ''' message and returns before any write.
    ''' </summary>
    Private Sub fetchipaddfromdhcpserver1()

        ' The interface name is fixed. It selects the peer rows and the pcipv4prop row that are
        ' rewritten below.
        Dim strint As String = "Ethernet0"

        'get device number
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)

        ' Only the first matching row is checked. A stored address other than "UA" or "NA" stops
        ' the assignment.
        Dim cmd As OleDbCommand = New OleDbCommand("select interface_ip from interface_details_temp where dev_num=? and " & _
                                                     "interface_ip<>'UA'", con)
        addparameter(cmd, intdevnum)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        If (dr.HasRows) Then
            dr.Read()
            Dim tmpadd As String = dr.Item(0)
            dr.Close()
            If (Not tmpadd = "UA") And (Not tmpadd = "NA") Then
                MsgBox("Address has already been assigned to this device")
                Exit Sub
            End If
        End If
        ' Runs when no row matched. When the reader was already closed above, this second Close
        ' has no further effect.
        dr.Close()

        ' Takes the first pool row that has both range ends set and names this host as
        ' next_hop_dev. The fields below are read by column position, so reordering the table's
        ' columns changes what each variable holds.
        cmd = New OleDbCommand("select * from DHCP_Details_temp where ipaddrange_low<>'UA' and ipaddrange_high<>'UA' and " & _
                               "next_hop_dev=?", con)
        addparameter(cmd, system_device)

        dr = cmd.ExecuteReader
        Dim strtempsubnet As String = ""
        Dim strtempstartipadd, strtempdefrouter, strtempdefgateway As String
        Dim strtempdnsaddr, strtempmaskadd, strtempservername, strivstartip, strivendip As String
        Dim intserverdevnum As Integer
        Dim blnivstartip As Boolean

        If (dr.HasRows) Then
            dr.Read()
            strtempsubnet = dr.Item(0)
            strtempstartipadd = dr.Item(3)
            strtempdefrouter = dr.Item(4)
            strtempdefgateway = dr.Item(5)
            strtempdnsaddr = dr.Item(13)
            blnivstartip = dr.Item(16)
            strtempmaskadd = dr.Item(17)
            ' Columns 1 and 2 give the range that the scan below walks through. Column 17 is the
            ' mask that is written to the interfaces.
            strivstartip = dr.Item(1)
            strivendip = dr.Item(2)

            intserverdevnum = dr.Item(11)
            dr.Close()
            ' The row's device number goes to a name through dev_names, then to the first Device
            ' column. When that value is 2 the server-address checks are skipped.
            strtempservername = fetch_servername(intserverdevnum)
            intserverdevnum = fetchdeviceindex(strtempservername)

            If Not intserverdevnum = 2 Then
                If strtempdnsaddr = "UA" Then
                    MsgBox("IP address for server is not configured")
                    Exit Sub
                Else
                    ' The server address must be set ("UA" means unset). Masked with the pool
                    ' mask, it must equal the subnet in column 0.
                    Dim blnvaliddhcpserver As Boolean = check_dhcpserveripin_samesubnet(strtempsubnet, strtempdnsaddr, strtempmaskadd)
                    If blnvaliddhcpserver = False Then
                        MsgBox("The IP address of the interface must be in the same network as the DHCP pool")
                        Exit Sub
                    End If
                End If

            End If

        Else
            dr.Close()
            MsgBox("There is no address in the pool,first configure dhcp pool or there is no proper connection between client and server to assign the address")
            Exit Sub
        End If

        'now assign the ip address
        Dim strtempip, retvalue1, retvalue2 As String
        Dim intstart, intappended, intend As Integer
        Dim v1() As String = Split(strivstartip, ".")
        retvalue1 = v1(3)
        Dim E1() As String = Split(strivendip, ".")
        retvalue2 = E1(3)
        intstart = CInt(retvalue1)
        intend = CInt(retvalue2)
        intappended = intstart

        ' If every address in the range is taken, or the start octet is above the end octet,
        ' intappended ends above intend and nothing is written.
        Do While (intappended <= intend)

            strtempip = v1(0) & "." & v1(1) & "." & v1(2) & "." & intappended

            ' checkiprepeatfunction returns True for a taken address. This device's own current
            ' address also counts as taken, so the first address that is not found in any checked
            ' table wins.
            If checkiprepeatfunction(strtempip) = False Then
                Exit Do
            End If

            intappended = intappended + 1
        Loop

        ' A full scan leaves intappended at intend + 1. For the 5..7 example it stops at 8.
        If intappended > intend Then
            MsgBox("There is no free address in the pool")
            Exit Sub
        End If

        ' A new MAC is built on every automatic assignment: a fixed prefix followed by
        ' CreateMacAddr's output.
        Dim strmacaddr As String = "00A0.c914."
        strmacaddr = strmacaddr & CreateMacAddr()

        ' Matches on ref equal to this host's device number, not on the key of the pool row read
        ' above.
        cmd = New OleDbCommand("update DHCP_Details_temp set ip_addr=?,mac_addr=? where ref=?", con)
        addparameter(cmd, strtempip)
        addparameter(cmd, strmacaddr)
        addparameter(cmd, intdevnum)
        cmd.ExecuteNonQuery()
        ' Has no interface_name filter, so every interface row of this device gets the address and
        ' mask. The next update copies them onto rows that name this host's Ethernet0 as their
        ' neighbour.
        cmd = New OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ? ," & _
            "interface_mask  = ? where  dev_num = ?", con)
        addparameter(cmd, strtempip)
        addparameter(cmd, strtempmaskadd)
        addparameter(cmd, intdevnum)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ," & _
            "next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", con)
        addparameter(cmd, strtempip)
        addparameter(cmd, strtempmaskadd)
        addparameter(cmd, strint)
        addparameter(cmd, system_device)
        cmd.ExecuteNonQuery()

        ' The Ethernet0 row for this host is removed once an address has been chosen, and is
        ' written again below.
        Dim cmdpcprop As OleDbCommand = New OleDbCommand("delete * from pcipv4prop where hostname=? and interfacetype=?", con)
        addparameter(cmdpcprop, system_device)
        addparameter(cmdpcprop, strint)
        cmdpcprop.ExecuteNonQuery()

        'insert into pc table
        Dim blnautomaticip As Boolean = True
        ' The matching rows were just deleted, so this select finds none and the insert branch
        ' writes the row.
        cmd = New OleDbCommand("select * from pcipv4prop where hostname=? and interfacetype=?", con)
        addparameter(cmd, system_device)
        addparameter(cmd, strint)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            cmd = New OleDbCommand("update pcipv4prop set ipadd=?,maskadd=?,defgateway=?,ipautomatic=?,macaddr=? where hostname=? and interfacetype=?", con)
            addparameter(cmd, strtempip)
            addparameter(cmd, strtempmaskadd)
            addparameter(cmd, strtempdefrouter)
            ' True records that the address came from the pool. The manual path stores False.
            addparameter(cmd, blnautomaticip)
            addparameter(cmd, strmacaddr)
            addparameter(cmd, system_device)
            addparameter(cmd, strint)
            cmd.ExecuteNonQuery()
        Else
            cmd = New OleDbCommand("insert into pcipv4prop(interfacetype,ipadd,maskadd,defgateway,hostname,ipautomatic,macaddr) values(?,?,?,?,?,?,?)", con)
            addparameter(cmd, strint)
            addparameter(cmd, strtempip)
            addparameter(cmd, strtempmaskadd)
            addparameter(cmd, strtempdefrouter)
            addparameter(cmd, system_device)
            addparameter(cmd, blnautomaticip)
            addparameter(cmd, strmacaddr)
            cmd.ExecuteNonQuery()
        End If
        dr.Close()

        ' Runs only after all the writes above have succeeded.
        commit_check()

    End Sub

    ''' <summary>
    ''' Returns the first column of the Device row with this name. When no row matches it returns 0,
    ''' because the Integer is never set.
    ''' </summary>
    Private Function fetchdeviceindex(ByVal strtempdevname As String) As Integer
        Dim cmd As OleDbCommand = New OleDbCommand("select * from Device where Device_Name = ?", con)
        addparameter(cmd, strtempdevname)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        Dim intcat As Integer

        If (dr.HasRows) Then
            dr.Read()
            intcat = dr.Item(0)
        End If
        dr.Close()

        Return intcat
    End Function

    ''' <summary>
    ''' Returns the second column of the dev_names row for the number, or "" when none exists.
    ''' </summary>
    Private Function fetch_servername(ByVal intdevnum As Integer) As String

        Dim strtempservername As String = ""

        Dim cmd As OleDbCommand = New OleDbCommand("select * from dev_names where dev_num=?", con)
        addparameter(cmd, intdevnum)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            strtempservername = dr.Item(1)
        End If
        dr.Close()

        Return strtempservername

    End Function

    ''' <summary>
    ''' Manual-entry check. It returns True when the address belongs to another device's interface.
    ''' It also returns True when the address equals column 3 or 4 of the first DHCP_Details_temp
    ''' row (any row, unfiltered) or appears in vlan_details_temp. The device's own interface rows
    ''' are excluded, so re-saving its current address passes.
    ''' </summary>
    Private Function checkiprepeatfunction1(ByVal stripadd As String) As Boolean

        Dim blnipinuse As Boolean

        Dim strtemppooladdlow, strtemppooladdhigh As String
        strtemppooladdlow = ""
        strtemppooladdhigh = ""
        Dim tmpaddress As String = ""
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)

        Dim cmd As OleDbCommand = New OleDbCommand("select interface_ip from interface_details_temp where interface_ip=? and dev_num<>?", con)
        addparameter(cmd, stripadd)
        addparameter(cmd, intdevnum)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows Then
            blnipinuse = True
        Else
            dr.Close()
            cmd = New OleDbCommand("select * from DHCP_Details_temp", con)
            dr = cmd.ExecuteReader
            If (dr.HasRows) Then
                dr.Read()
                strtemppooladdlow = dr.Item(3)
                strtemppooladdhigh = dr.Item(4)

            End If
            dr.Close()
            'check if the ip address already dynamically assigned to some other client
            If strtemppooladdhigh = stripadd Then
                blnipinuse = True
            Else
                'check if the pool address is 
                If strtemppooladdlow = stripadd Then
                    blnipinuse = True
                Else
                    'check in vlan details
                    cmd = New OleDbCommand("select * from vlan_details_temp where address=?", con)
                    addparameter(cmd, stripadd)
                    dr = cmd.ExecuteReader
                    If dr.HasRows Then
                        blnipinuse = True
                    Else
                        dr.Close()
                    End If

                End If
            End If
        End If
        ' Closes whichever reader is still open: the interface reader when it had rows, otherwise
        ' the VLAN reader.
        dr.Close()
        Return blnipinuse
    End Function

    ''' <summary>
    ''' Same checks as checkiprepeatfunction1, but any interface row counts, including this device's
    ''' own. The automatic scan therefore never hands a device the address it already has.
    ''' </summary>
    Private Function checkiprepeatfunction(ByVal stripadd As String) As Boolean
        Dim blnipinuse As Boolean
        Dim strtemppooladdlow, strtemppooladdhigh, tmpaddress As String
        strtemppooladdlow = ""
        strtemppooladdhigh = ""
        tmpaddress = ""
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)

        Dim cmd As OleDbCommand = New OleDbCommand("select interface_ip from interface_details_temp where interface_ip=?", con)
        addparameter(cmd, stripadd)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()

        If dr.HasRows Then
            blnipinuse = True
        Else
            dr.Close()

            cmd = New OleDbCommand("select * from DHCP_Details_temp", con)
            dr = cmd.ExecuteReader
            If (dr.HasRows) Then
                dr.Read()
                strtemppooladdlow = dr.Item(3)
                strtemppooladdhigh = dr.Item(4)

            End If
            dr.Close()
            'check if the ip address already dynamically assigned to some other client

            If strtemppooladdhigh = stripadd Then
                blnipinuse = True
            Else
                'check if the pool address is 
                If strtemppooladdlow = stripadd Then
                    blnipinuse = True
                Else
                    'check in vlan details
                    cmd = New OleDbCommand("select * from vlan_details_temp where address=?", con)
                    addparameter(cmd, stripadd)
                    dr = cmd.ExecuteReader
                    If dr.HasRows Then
                        blnipinuse = True
                    Else
                        dr.Close()
                    End If

                End If
            End If
        End If
        dr.Close()
        Return blnipinuse

    End Function

    Private Function check_dhcpserveripin_samesubnet(ByVal strdhcpsubnet As String, ByVal strdevipadd As String, ByVal strmaskaddr As String) As Boolean
        Dim v2() As String = Split(strdhcpsubnet, "/")
        strdhcpsubnet = v2(0)

        strmaskaddr = destntion_prefix_calculation(strmaskaddr)
        strdevipadd = subnetanding(strdevipadd, strmaskaddr)
        Dim result As Boolean
        ' StrComp's 0 becomes False in the Boolean and any other result becomes True. The test
        ' result = 0 therefore holds exactly when the two strings match.
        result = StrComp(strdevipadd, strdhcpsubnet, CompareMethod.Text)
        If result = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function subnetanding(ByVal ip As String, ByVal maskip As String) As String
        Dim tmpsubnet As String

        Dim v2() As String = Split(ip, ".")
        Dim v3() As String = Split(maskip, ".")

        tmpsubnet = CLng(v2(0)) And CLng(v3(0))
        For i = 1 To 3 Step 1
            tmpsubnet = tmpsubnet & "." & (CLng(v2(i)) And CLng(v3(i)))
        Next
        Return tmpsubnet
    End Function

    ''' <summary>
    ''' Only prefix lengths 24 through 32 are expanded. Anything else is returned unchanged, so a
    ''' dotted mask passes through, while a value like "16" reaches subnetanding as one part and
    ''' fails on v3(1).
    ''' </summary>
    Private Function destntion_prefix_calculation(ByVal strtmpdesmask As String) As String

        If (strtmpdesmask = "24") Then
            strtmpdesmask = "255.255.255.0"

        ElseIf (strtmpdesmask = "25") Then
            strtmpdesmask = "255.255.255.128"

        ElseIf (strtmpdesmask = "26") Then
            strtmpdesmask = "255.255.255.192"

        ElseIf (strtmpdesmask = "27") Then
            strtmpdesmask = "255.255.255.224"

        ElseIf (strtmpdesmask = "28") Then
            strtmpdesmask = "255.255.255.240"

        ElseIf (strtmpdesmask = "29") Then
            strtmpdesmask = "255.255.255.248"

        ElseIf (strtmpdesmask = "30") Then
            strtmpdesmask = "255.255.255.252"

        ElseIf (strtmpdesmask = "31") Then
            strtmpdesmask = "255.255.255.254"

        ElseIf (strtmpdesmask = "32") Then
            strtmpdesmask = "255.255.255.255"

        Else
            strtmpdesmask = strtmpdesmask
        End If

        Return strtmpdesmask

    End Function

    ''' <summary>
    ''' Walks the neighbours of all this device's interfaces. blncon becomes False as soon as one
    ''' neighbour's category is "PC" and the loop stops there; each non-PC neighbour sets it to
    ''' True. When the device has no interface rows, blncon keeps its previous value.
    ''' </summary>
    Private Sub condtoassignipaddtoclient_usingdhcpserver()

        Dim intdevnum As Integer = function_toretdevicenumber(system_device)
        Dim strplatform, strdevname As String
        Dim strtempdevname As String

        Dim cmd5 As OleDbCommand = New OleDbCommand("select next_dev from interface_details_temp where dev_num=?", con)
        addparameter(cmd5, intdevnum)
        Dim dr5 As OleDbDataReader = cmd5.ExecuteReader
        Do While dr5.Read()
            strtempdevname = dr5.Item(0)
            strplatform = fetchdevplatform(strtempdevname)
            If strplatform = "PC" Then
                blncon = False
                Exit Do
            Else
                strdevname = system_device
                blncon = True
            End If
        Loop
        dr5.Close()

    End Sub

    ''' <summary>
    ''' Returns the Dev_cat of the named device, or "" when the device is unknown.
    ''' </summary>
    Private Function fetchdevplatform(ByVal devname As String) As String

        Dim devcat As String = ""

        Dim cmd As OleDbCommand = New OleDbCommand("select Dev_cat from Device where Device_Name =?", con)
        addparameter(cmd, devname)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            devcat = dr.Item(0)
        End If
        dr.Close()

        Return devcat

    End Function

    ''' <summary>
    ''' Uses the first DHCP_Details_pmt row with a nonzero ref, reading fields by column position.
    ''' strdns1 and strdns2 are set before any check, so they change even when no address is
    ''' assigned.
    ''' </summary>
    Private Sub fetchdhcpparameters(ByVal int_type As String)

        Dim cmd As OleDbCommand = New OleDbCommand("select * from DHCP_Details_pmt where ref<>0", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()

        If dr.HasRows Then
            dr.Read()
            Dim strtempsubnet As String = dr.Item(0)
            Dim ivstartip As String = dr.Item(1)
            Dim strtempstartipadd As String = dr.Item(3)
            Dim strtempendipadd As String = dr.Item(4)
            Dim strtempmaskadd As String = dr.Item(5)
            Dim strtempdefgateway As String = dr.Item(6)
            Dim strservername As String = dr.Item(9)
            strdns1 = dr.Item(7)
            strdns2 = dr.Item(8)
            If (Not strtempsubnet = "UA") And (Not ivstartip = "UA") Then
                If (Not strtempstartipadd = "UA") And (Not strtempendipadd = "UA") Then

                    ' Compares the subnet masked by column 1 with the range start masked by column
                    ' 5. It assigns only when these match.
                    Dim blnsamesubnet As Boolean _
                        = samesubnetcheckforserveraddanddhcpscope(strtempsubnet, ivstartip, strtempstartipadd, strtempmaskadd)

                    If (blnsamesubnet = True) Then
                        'assign the ip address to client
                        Dim strclientip As String = _
                            assignipadd(strtempstartipadd, strtempendipadd)
                        insertupdatepcipv4table(strclientip, int_type, strtempdefgateway, strtempmaskadd)
                    End If

                End If
            End If
        End If
        dr.Close()
    End Sub

    ''' <summary>
    ''' Reuses this host's MAC from switch_macaddr when one exists, otherwise builds a new one. An
    ''' empty pcipadd writes nothing.
    ''' </summary>
    Private Sub insertupdatepcipv4table(ByVal pcipadd As String, ByVal in_type As String, ByVal defgate As String, ByVal maskadd As String)

        Dim blnautomaticip As Boolean

        'first check the exsistin gmacaddress 
        Dim macaddr As String = fetchmacaddr()
        If macaddr = "" Then
            macaddr = "00A0.c914."
            macaddr = macaddr & CreateMacAddr()
        End If

        'get device number
        Dim intdevnum As Integer = function_toretdevicenumber(system_device)

        'insert into main pc table based on junos golden template
        blnautomaticip = True
        If Not pcipadd = "" Then

            ' Matches on ref and interface name, unlike the dev_num match used by the other paths.
            Dim cmd As OleDbCommand = New OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ?, " & _
                "interface_mask = ? where ref =? and interface_name = ?", con)
            addparameter(cmd, pcipadd)
            addparameter(cmd, maskadd)
            addparameter(cmd, intdevnum)
            addparameter(cmd, in_type)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("select * from pcipv4prop where hostname=?", con)
            addparameter(cmd, system_device)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            ' Checks for any pcipv4prop row of the host, but the update also needs the interface
            ' type. If the host's only rows are for other interfaces, nothing is written for this
            ' one.
            If dr.HasRows Then
                cmd = New OleDbCommand("update pcipv4prop set ipadd=?,maskadd=?,defgateway=?,ipautomatic=?,macaddr=? where hostname=? and interfacetype=?", con)
                addparameter(cmd, pcipadd)
                addparameter(cmd, maskadd)
                addparameter(cmd, defgate)
                addparameter(cmd, blnautomaticip)
                addparameter(cmd, macaddr)
                addparameter(cmd, system_device)
                addparameter(cmd, in_type)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("insert into pcipv4prop(interfacetype,ipadd,maskadd,defgateway,hostname,ipautomatic,macaddr) values(?,?,?,?,?,?,?)", con)
                addparameter(cmd, in_type)
                addparameter(cmd, pcipadd)
                addparameter(cmd, maskadd)
                addparameter(cmd, defgate)
                addparameter(cmd, system_device)
                addparameter(cmd, blnautomaticip)
                addparameter(cmd, macaddr)
                cmd.ExecuteNonQuery()
            End If

            dr.Close()

        End If

    End Sub

    ''' <summary>
    ''' Returns the first column of this host's switch_macaddr row, or "" when none exists.
    ''' </summary>
    Private Function fetchmacaddr() As String

        Dim strmacaddr As String = ""

        Dim cmd As OleDbCommand = New OleDbCommand("select * from switch_macaddr where dev_name=?", con)
        addparameter(cmd, system_device)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            strmacaddr = dr.Item(0)
        End If
        dr.Close()

        Return strmacaddr
    End Function

    ''' <summary>
    ''' Same last-octet scan as the automatic path, but it uses checkforpcip. When every address is
    ''' taken, the last address tried (the range end) is still returned. When the start octet
    ''' exceeds the end octet, the loop never runs and "" is returned.
    ''' </summary>
    Private Function assignipadd(ByVal stadd As String, ByVal endadd As String) As String
        Dim strtempipadd As String = ""

        Dim v1() As String
        Dim v2() As String
        Dim retvalue1 As String
        Dim retvalue2 As String

        v1 = Split(stadd, ".")
        v2 = Split(endadd, ".")

        retvalue1 = v1(3)
        retvalue2 = v2(3)

        Dim intstart As Integer = CInt(retvalue1)
        Dim intend As Integer = CInt(retvalue2)
        Dim intappended As Integer = intstart

        Do While (intappended <= intend)
            strtempipadd = v1(0) & "." & v1(1) & "." & v1(2) & "." & intappended
            If checkforpcip(strtempipadd) = False Then
                Exit Do
            End If
            intappended = intappended + 1
        Loop

        Return strtempipadd
    End Function

    ''' <summary>
    ''' True only when another device's interface row already has this address. Pool bounds and VLAN
    ''' addresses are not consulted here.
    ''' </summary>
    Private Function checkforpcip(ByVal clientip As String) As Boolean

        Dim blncheck As Boolean

        Dim intdevnum As Integer = function_toretdevicenumber(system_device)

        Dim cmd As OleDbCommand = New OleDbCommand("select * from interface_details_temp where interface_ip=? and dev_num<>?", con)
        addparameter(cmd, clientip)
        addparameter(cmd, intdevnum)
        Dim dr As OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            blncheck = True
        Else
            blncheck = False
        End If

        dr.Close()

        Return blncheck

    End Function

    ''' <summary>
    ''' Masks each address octet by octet and compares the two results as text. A "UA" address
    ''' leaves its side as "". If both are "UA", "" equals "" and the result is True. If only one is
    ''' "UA", the result is False.
    ''' </summary>
    Private Function samesubnetcheckforserveraddanddhcpscope(ByVal dip As String, ByVal dmask As String, ByVal sip As String, ByVal smask As String) As Boolean

        Dim v2() As String
        Dim v3() As String
        Dim pooladdssub As String = ""
        Dim ifaddsub As String = ""
        Dim samesub As Boolean = False

        If Not sip = "UA" Then

            v2 = Split(sip, ".")
            v3 = Split(smask, ".")
            pooladdssub = (CLng(v2(0)) And CLng(v3(0)))
            For i = 1 To 3 Step 1
                pooladdssub = pooladdssub & "." & (CLng(v2(i)) And CLng(v3(i)))
            Next

        End If
        If Not dip = "UA" Then

            Dim v2_1() As String
            Dim v3_1() As String
            v2_1 = Split(dip, ".")
            v3_1 = Split(dmask, ".")
            ifaddsub = (CLng(v2_1(0)) And CLng(v3_1(0)))
            For i = 1 To 3 Step 1
                ifaddsub = ifaddsub & "." & (CLng(v2_1(i)) And CLng(v3_1(i)))
            Next

        End If

        Dim result As Integer
        result = StrComp(pooladdssub, ifaddsub, CompareMethod.Text)
        If result = 0 Then
            samesub = True
        End If

        Return samesub

    End Function

    ''' <summary>
    ''' Manual path. It always builds a new MAC and stores ipautomatic as False. The same address
    ''' and mask go to pcipv4prop, to this device's Ethernet0 row and to the peer rows that point at
    ''' it.
    ''' </summary>
    Private Sub saveipaddmaskanddefgateway()

        Dim strint, strip, strmask, strdefgate, strmacaddr As String
        Dim intdevnum As Integer
        Dim ipautodetect As Boolean = False


        strmacaddr = "00A0.c914."
        strmacaddr = strmacaddr & CreateMacAddr()

        'get the device number
        intdevnum = function_toretdevicenumber(system_device)

        strint = "Ethernet0"
        strip = txtstartipadd1.Text & "." & txtstartipadd2.Text & "." & txtstartipadd3.Text & "." & txtstartipadd4.Text
        ' The mask is saved as a prefix length, and as 24 when any mask box is empty.
        If txtsubnetmask1.Text = "" Or txtsubnetmask2.Text = "" Or txtsubnetmask3.Text = "" Or txtsubnetmask4.Text = "" Then
            strmask = "24"
        Else
            strmask = maskprefixlength(txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text)
        End If

        ' A default gateway is stored only when all four boxes are filled. Otherwise the stored
        ' value is "UA".
        If txtdefgate1.Text = "" Or txtdefgate2.Text = "" Or txtdefgate3.Text = "" Or txtdefgate4.Text = "" Then
            strdefgate = "UA"
        Else
            strdefgate = txtdefgate1.Text & "." & txtdefgate2.Text & "." & txtdefgate3.Text & "." & txtdefgate4.Text
        End If

        'first insert into main table pcipprop
        Dim cmdpc As OleDbCommand = New OleDbCommand("select * from pcipv4prop where hostname=?", con)
        addparameter(cmdpc, system_device)
        Dim drpc As OleDbDataReader = cmdpc.ExecuteReader
        ' This update has no interface filter, so every pcipv4prop row of the host is rewritten as
        ' Ethernet0 with the new values.
        If drpc.HasRows Then
            cmdpc = New OleDbCommand("update pcipv4prop set interfacetype=?,ipadd=?,maskadd=?,defgateway=?,macaddr=?,ipautomatic=? where hostname=?", con)
            addparameter(cmdpc, strint)
            addparameter(cmdpc, strip)
            addparameter(cmdpc, strmask)
            addparameter(cmdpc, strdefgate)
            addparameter(cmdpc, strmacaddr)
            addparameter(cmdpc, ipautodetect)
            addparameter(cmdpc, system_device)
            cmdpc.ExecuteNonQuery()
        Else
            cmdpc = New OleDbCommand("insert into pcipv4prop(interfacetype,ipadd,maskadd,defgateway,hostname,macaddr,ipautomatic) values(?,?,?,?,?,?,?)", con)
            addparameter(cmdpc, strint)
            addparameter(cmdpc, strip)
            addparameter(cmdpc, strmask)
            addparameter(cmdpc, strdefgate)
            addparameter(cmdpc, system_device)
            addparameter(cmdpc, strmacaddr)
            addparameter(cmdpc, ipautodetect)
            cmdpc.ExecuteNonQuery()
        End If
        drpc.Close()

        'edit in main junos table (edit the ip address)
        cmdpc = New OleDbCommand("UPDATE interface_details_temp SET  interface_ip  = ?, " & _
            "interface_mask = ? where dev_num =? and interface_name = ?", con)
        addparameter(cmdpc, strip)
        addparameter(cmdpc, strmask)
        addparameter(cmdpc, intdevnum)
        addparameter(cmdpc, strint)
        cmdpc.ExecuteNonQuery()

        cmdpc = New OleDbCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ," & _
           "next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", con)
        addparameter(cmdpc, strip)
        addparameter(cmdpc, strmask)
        addparameter(cmdpc, strint)
        addparameter(cmdpc, system_device)
        cmdpc.ExecuteNonQuery()

        commit_check()
    End Sub

    Private Function maskprefixlength(ByVal strmaskaddr As String) As String
        Dim intbits As Integer = 0
        For Each stroctet As String In Split(strmaskaddr, ".")
            Dim intoctet As Integer = CInt(stroctet)
            Do While intoctet > 0
                intbits = intbits + (intoctet And 1)
                intoctet = intoctet >> 1
            Loop
        Next
        Return CStr(intbits)
    End Function

    ''' <summary>
    ''' Returns dev_num for the name, or 0 when dev_names has no such row.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer

        Dim cmd As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", con)
        addparameter(cmd, strtmpdevname)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim intdevnum As Integer

        If (dr.HasRows) Then
            dr.Read()
            intdevnum = dr.Item(0)
        End If
        dr.Close()

        Return intdevnum
    End Function

    ''' <summary>
    ''' Runs the checks in order (address, mask, repeated address). Only the first failure shows its
    ''' message. A group of boxes is joined only if at least one of them is filled, so an all-empty
    ''' group reaches CheckValidate as "". A partly filled group is joined with its gaps, for
    ''' example "10..0.1".
    ''' </summary>
    Private Function validateipmaskdefgateway() As Boolean
        Dim blnvalidate As Boolean

        Dim txtip, txtmask As String
        txtip = ""
        txtmask = ""

        blnvalidate = True

        'check for ipaddress
        If (Not txtstartipadd1.Text = "") Or (Not txtstartipadd2.Text = "") Or (Not txtstartipadd3.Text = "") Or (Not txtstartipadd4.Text = "") Then
            txtip = txtstartipadd1.Text & "." & txtstartipadd2.Text & "." & txtstartipadd3.Text & "." & txtstartipadd4.Text
        End If

        'check for mask 
        If (Not txtsubnetmask1.Text = "") Or (Not txtsubnetmask2.Text = "") Or (Not txtsubnetmask3.Text = "") Or (Not txtsubnetmask4.Text = "") Then
            txtmask = txtsubnetmask1.Text & "." & txtsubnetmask2.Text & "." & txtsubnetmask3.Text & "." & txtsubnetmask4.Text
        End If

        If CheckValidate(txtip) = False Then
            blnvalidate = False
            MsgBox("Invalid ip address")
        Else
            'validate the mask address
            If CheckValidate(txtmask) = False Then
                blnvalidate = False
                MsgBox("Invalid subnet mask address")
            Else
                'check ip address repeatation
                If checkiprepeatfunction1(txtip) = True Then
                    blnvalidate = False
                    MsgBox("This address is already assigned to some other device choose some other address")
                End If

            End If
        End If

        Return blnvalidate

    End Function

    ''' <summary>
    ''' Only a close that reports UserClosing clears blnisfrunning. Other close reasons leave the
    ''' flag as it is.
    ''' </summary>
    Private Sub frmipv4properties_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select

    End Sub

    ''' <summary>
    ''' Closes without writing anything.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes an address from the DHCP pool, or saves the typed one once it passes the checks; a
    ''' typed address that fails them keeps the dialog open.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        If optipaddautomatically.Checked = True Then
            fetchipaddfromdhcpserver1()
        ElseIf validateipmaskdefgateway() = True Then
            saveipaddmaskanddefgateway()
        Else
            Exit Sub
        End If
        ' Also runs after fetchipaddfromdhcpserver1 has returned early with a message, so the
        ' automatic path closes the dialog even when no address was assigned.
        Me.Close()
    End Sub

    Private Sub frmipv4properties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Do the common initialization.
        fetchipv4prop()
    End Sub

End Class
