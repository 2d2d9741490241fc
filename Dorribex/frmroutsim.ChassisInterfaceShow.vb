' Builds the text replies of a simulated router's show commands for the device named in
' system_device. The replies cover VLAN membership, an OSPF database list, interface detail, PIC
' slot, hardware inventory, chassis environment and logged-in users. Each function runs its own
' queries on the form's shared OleDb connection con, which must already be open, and closes each
' data reader before it returns one formatted string. Several functions first look up the device's
' model name in devmodel_info and choose a fixed text block for that model, filling in only a few
' values from the database. Columns are lined up by Space padding against fixed widths.
Imports System.Data.OleDb
Imports System.Math
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces a VLAN table with two parts. First comes a Default row listing each interface of
    ''' the device that has no row in vlan_interfacedet_pmt. Then comes one row per VLAN in
    ''' vlan_details_pmt, with its tag and member interfaces. Names get a '.0' suffix and are
    ''' separated by commas. The list wraps after every fourth entry onto a line indented 30
    ''' columns, so it stays under the Interfaces heading.
    ''' </summary>
    Private Function functoret_vlan_det() As String
        Dim strvlanoutput As String
        Dim intdevnum As Integer
        Dim intvlanportcount As Integer
        Dim strvlanprintspace As String
        Dim strinterface As String
        Dim deviceVlanCommand As OleDbCommand
        Dim deviceVlanCommandread As OleDbDataReader
        Dim GetVlanIntDetCommand As OleDbCommand
        Dim GetVlanIntDetread As OleDbDataReader
        Dim deviceVlanDetCommand As OleDbCommand
        Dim deviceVlanDetRead As OleDbDataReader

        ' LIKE with a parameter that holds no wildcards acts as an exact match. The first matching
        ' row's dev_num is used. The device must exist in dev_names, because the field is read
        ' right after Read without testing its result.
        deviceVlanCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        deviceVlanCommand.Parameters.AddWithValue("@dev_name", system_device)
        deviceVlanCommandread = deviceVlanCommand.ExecuteReader
        deviceVlanCommandread.Read()
        ' The device number is needed later for the dev_ref filters and for the membership check
        ' in checkvlandetforinterface.
        intdevnum = deviceVlanCommandread("dev_num")
        deviceVlanCommandread.Close()

        ' Counts the entries listed so far. Starting at 1 makes entries 5, 9, 13 and so on the
        ' ones that begin a new line.
        intvlanportcount = 1
        ' The header columns are 20 wide for Name and 10 wide for Tag, so interface lists start at
        ' column 30.
        strvlanoutput = "Name                Tag       Interfaces" & vbCrLf
        deviceVlanCommand = New OleDbCommand("select interface_details_pmt.interface_name from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        deviceVlanCommand.Parameters.AddWithValue("@dev_name", system_device)
        deviceVlanCommandread = deviceVlanCommand.ExecuteReader
        ' The Default row has no tag, so ten spaces fill the Tag column, and 'Default' plus 13
        ' spaces fills the 20-wide Name column.
        strvlanprintspace = Space(10)
        Dim strintname As String
        While (deviceVlanCommandread.Read)
            strintname = deviceVlanCommandread.Item(0)
            ' The '.0' suffix is for display only; the membership check below passes the bare name
            ' as stored.
            strintname = deviceVlanCommandread.Item(0) & ".0"
            ' Only interfaces that belong to no VLAN of this device are listed under Default.
            If checkvlandetforinterface(intdevnum, deviceVlanCommandread.Item(0)) = False Then
                ' Trace: entries 1 to 4 are appended as 'name,'. At entry 5 the trailing comma is
                ' removed and put back before a line break, so the line ends in a comma and entry
                ' 5 starts the next line after 30 spaces. The same happens at entries 9, 13 and so
                ' on.
                If (intvlanportcount Mod 4 = 1 And intvlanportcount > 4) Then
                    strvlanprintspace = Strings.Left(strvlanprintspace, Len(strvlanprintspace) - 1)
                    strvlanprintspace = strvlanprintspace & "," & vbCrLf & Space(30) & strintname & ","
                Else
                    strvlanprintspace = strvlanprintspace & strintname & ","
                End If
                intvlanportcount = intvlanportcount + 1
            End If
        End While
        deviceVlanCommandread.Close()

        ' Drops the final trailing comma. When no interface was unassigned there is no comma, so
        ' this removes one of the ten padding spaces instead.
        strvlanprintspace = Strings.Left(strvlanprintspace, Len(strvlanprintspace) - 1)
        strvlanoutput = strvlanoutput & "Default             " & strvlanprintspace & vbCrLf & vbCrLf


        ' Each vlan_details_pmt row is read by position: column 0 is printed in the Tag column and
        ' column 1 is the VLAN name, so the table's column order matters.
        deviceVlanDetCommand = New OleDbCommand("select * from vlan_details_pmt where dev_ref=" & intdevnum, con)
        deviceVlanDetRead = deviceVlanDetCommand.ExecuteReader
        Dim strvlanname As String
        Dim strportcount As Integer

        While (deviceVlanDetRead.Read)
            ' The wrap counter starts again at 1 for each VLAN.
            intvlanportcount = 1
            strvlanname = deviceVlanDetRead.Item(1)
            strportcount = deviceVlanDetRead.Item(0)
            ' Pads the tag to 10 characters; for example, a 3-digit tag gets 7 spaces. The tag
            ' itself is written later, just before this padding and the interface list.
            strvlanprintspace = Space(10 - Len(CStr(strportcount)))
            ' Members come from vlan_interfacedet_pmt, matched on device and VLAN name. This is
            ' the same table that checkvlandetforinterface reads, so an interface is listed under
            ' Default or under VLANs, never both.
            GetVlanIntDetCommand = New OleDbCommand("select int_name from vlan_interfacedet_pmt where dev_ref=" & intdevnum & " and vlan_name=?", con)
            GetVlanIntDetCommand.Parameters.AddWithValue("@vlan_name", strvlanname)
            GetVlanIntDetread = GetVlanIntDetCommand.ExecuteReader
            While (GetVlanIntDetread.Read)
                strinterface = GetVlanIntDetread.Item(0) & ".0"
                If (intvlanportcount Mod 4 = 1 And intvlanportcount > 4) Then
                    strvlanprintspace = Strings.Left(strvlanprintspace, Len(strvlanprintspace) - 1)
                    strvlanprintspace = strvlanprintspace & "," & vbCrLf & Space(30) & strinterface & ","
                Else
                    strvlanprintspace = strvlanprintspace & strinterface & ","
                End If
                intvlanportcount = intvlanportcount + 1
            End While
            GetVlanIntDetread.Close()
            ' Removes the trailing comma. A VLAN with no members loses one padding space instead.
            strvlanprintspace = Strings.Left(strvlanprintspace, Len(strvlanprintspace) - 1)
            ' Row layout: the name padded to 20, then the tag, padding up to column 30, then the
            ' list. A name longer than 20 characters gives Space a negative count, and it raises
            ' an error.
            strvlanoutput = strvlanoutput & strvlanname & Space(20 - Len(strvlanname)) & deviceVlanDetRead.Item(0) & strvlanprintspace & vbCrLf
        End While
        deviceVlanDetRead.Close()
        Return strvlanoutput
    End Function

    ''' <summary>
    ''' Returns True when vlan_interfacedet_pmt has at least one row for this device number and this
    ''' exact interface name, meaning the interface is in some VLAN. Only HasRows is checked; no row
    ''' is read.
    ''' </summary>
    Private Function checkvlandetforinterface(ByVal intdevnum As Integer, ByVal devintname As String) As Boolean
        Dim GetVlanIntDetCommand As OleDbCommand
        Dim GetVlanIntDetread As OleDbDataReader

        GetVlanIntDetCommand = New OleDbCommand("select * from vlan_interfacedet_pmt where dev_ref=" & intdevnum & " and int_name=?", con)
        GetVlanIntDetCommand.Parameters.AddWithValue("@int_name", devintname)
        GetVlanIntDetread = GetVlanIntDetCommand.ExecuteReader
        If GetVlanIntDetread.HasRows = True Then
            checkvlandetforinterface = True
        Else
            checkvlandetforinterface = False
        End If
        GetVlanIntDetread.Close()
    End Function

    ''' <summary>
    ''' Produces an OSPF link-state list with one Router line per OSPF interface of the device that
    ''' has an address, grouped under area headers. Area numbers are loaded into reqarray first.
    ''' Then the interface rows are walked and matched to areas by position.
    ''' </summary>
    Private Function functoret_ospfdatabase_det() As String
        Dim areacommand As OleDbCommand
        Dim areareader As OleDbDataReader
        Dim intaddcnt As Integer
        Dim reqarray() As Integer
        Dim strinterface_ip As String
        Dim interfaceipcommand As OleDbCommand
        Dim interfaceipreader As OleDbDataReader

        Dim str_display As String
        Dim intarea_num_old As Integer

        str_display = ""
        strinterface_ip = "0.0.0.0"
        ' Starting at -1 puts a header before the first interface, as long as no stored area
        ' number is -1.
        intarea_num_old = -1
        areacommand = New OleDbCommand("select distinct area_num from area_pmt inner join dev_names on dev_names.dev_num =area_pmt.dev_num where dev_names.dev_name=?", con)
        areacommand.Parameters.AddWithValue("@dev_name", system_device)
        areareader = areacommand.ExecuteReader
        intaddcnt = 0
        ' The array keeps one spare slot at the end. Each read fills the last slot and then grows
        ' the array by one, so n areas leave UBound equal to n with a trailing 0. With no areas
        ' only slot 0 exists.
        ReDim reqarray(0)
        While areareader.Read
            ' The distinct in the query keeps each area once, so each area gets at most one slot.
            reqarray(intaddcnt) = areareader.Item(0)
            intaddcnt = intaddcnt + 1
            ReDim Preserve reqarray(UBound(reqarray) + 1)
        End While
        areareader.Close()
        ' Only interfaces whose protocol flag is 'o' and whose address is not 'UA' are listed.
        interfaceipcommand = New OleDbCommand("select interface_details_pmt.interface_ip,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_protocol = 'o' and interface_details_pmt.interface_ip<> 'UA' ", con)
        interfaceipcommand.Parameters.AddWithValue("@dev_name", system_device)
        interfaceipreader = interfaceipcommand.ExecuteReader()
        intaddcnt = 0
        While (interfaceipreader.Read)
            strinterface_ip = interfaceipreader.Item(0)
            ' Areas and OSPF interfaces are paired by position, so the nth interface row is
            ' reported under the nth area in reqarray. Interface rows past the area count stay
            ' under the last area; with no areas they are shown under area 0, the spare slot.
            If reqarray(intaddcnt) <> intarea_num_old Then
                ' A new area starts a fresh block: a blank line, the area label made by appending
                ' the area number to '0.0.0.', the column header, then the first Router line. In
                ' the ID column, the '*', the address and 22 - length - 1 spaces take 22
                ' characters in all; an 8-character address gets 13 spaces. The advertising-router
                ' column pads the same address to 22. The sequence, age, options, checksum and
                ' length are constant text.
                str_display = str_display & vbCrLf & "OSPF link state database, Area 0.0.0." & reqarray(intaddcnt) & vbCrLf & _
                "Type      ID                    Adv Rtr               Seq            Age   Opt   Cksum   Len" & vbCrLf & _
    "Router    *" & strinterface_ip & Space(22 - Len(strinterface_ip) - 1) & strinterface_ip & Space(22 - Len(strinterface_ip)) & "0x80000002     215   0x20  0xfeec  28" & vbCrLf
            Else
                str_display = str_display & "Router    *" & strinterface_ip & Space(22 - Len(strinterface_ip) - 1) & strinterface_ip & Space(22 - Len(strinterface_ip)) & "0x80000002     215   0x20  0xfeec  28" & vbCrLf
            End If
            intarea_num_old = reqarray(intaddcnt)
            ' The index moves forward only up to UBound - 1, the last filled area. Example: areas
            ' 0 and 1 give three slots and UBound 2, so the index goes from 0 to 1 and then stays
            ' at 1.
            If intaddcnt < UBound(reqarray) - 1 Then intaddcnt = intaddcnt + 1
        End While
        interfaceipreader.Close()

        Return str_display
    End Function

    ''' <summary>
    ''' Produces the detail text for the interface named in commands(2). The prefix before '-' picks
    ''' a fixed text template. The name, enabled state, link state, speed and the local and
    ''' destination addresses come from the database; all else is constant. An unknown prefix, or
    ''' 'ge' on a model other than M7i or M10i, returns an empty string.
    ''' </summary>
    Private Function functoret_interfaces_det() As String
        Dim str_display As String
        Dim strinterface_ip As String
        Dim strinterface_ip_dest As String
        Dim strintop_updown As String
        Dim strintop_status As String
        Dim strint_name As String
        Dim strspeed As String
        Dim strint_name_split() As String
        Dim interfaceDetailsCommand As OleDbCommand
        Dim interfaceDetailsdread As OleDbDataReader
        Dim strdevmodel_name As String

        str_display = ""
        strinterface_ip = ""
        strintop_status = ""
        strinterface_ip_dest = ""
        strintop_updown = ""
        strint_name = commands(2)
        ' With a hyphen, element 0 becomes the trimmed prefix, such as 'fe'. Without one, element
        ' 0 is the whole untrimmed name and is compared with the prefixes as it stands.
        strint_name_split = Split(strint_name, "-")
        If UBound(strint_name_split) > 0 Then strint_name_split(0) = Trim(strint_name_split(0))
        strspeed = fndspeedofinterfacetype(strint_name)
        ' The result of fndspeedofinterfacetype gets a 'bps' unit unless it is 'unassigned' or the
        ' prefix is 'so'.
        If strspeed <> "unassigned" And strint_name_split(0) <> "so" Then strspeed = strspeed & "bps"

        strdevmodel_name = ""
        Dim getdevnamecommand As OleDbCommand
        Dim getdevnamereader As OleDbDataReader
        ' The model name is column 2. If the device has no model row it stays empty, which rules
        ' out the 'ge' template.
        getdevnamecommand = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", con)
        getdevnamecommand.Parameters.AddWithValue("@dev_name", system_device)
        getdevnamereader = getdevnamecommand.ExecuteReader()
        If getdevnamereader.HasRows Then
            getdevnamereader.Read()
            strdevmodel_name = getdevnamereader.Item(2)
        End If
        getdevnamereader.Close()

        ' Fields stay empty strings when no row matches, so a missing interface still gets its
        ' template with blank status, link state and addresses.
        interfaceDetailsCommand = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.next_interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=? and interface_details_pmt.interface_name=?", con)
        interfaceDetailsCommand.Parameters.AddWithValue("@dev_name", system_device)
        interfaceDetailsCommand.Parameters.AddWithValue("@interface_name", strint_name)
        interfaceDetailsdread = interfaceDetailsCommand.ExecuteReader
        If interfaceDetailsdread.HasRows Then
            interfaceDetailsdread.Read()
            strinterface_ip = interfaceDetailsdread.Item(0)
            strinterface_ip_dest = interfaceDetailsdread.Item(2)

            ' int_status is read as a boolean: True maps to Enabled and up, False to Disabled and
            ' down.
            If interfaceDetailsdread.Item(1) = True Then
                strintop_status = "Enabled"
                strintop_updown = "up"
            ElseIf interfaceDetailsdread.Item(1) = False Then
                strintop_status = "Disabled"
                strintop_updown = "down"
            End If
        End If
        interfaceDetailsdread.Close()

        ' One template per prefix; only the 'ge' branch also depends on the device model.
        If strint_name_split(0) = "fe" Then
            str_display = "Physical interface: " & strint_name & ", " & strintop_status & ", Physical link is " & strintop_updown & vbCrLf & _
            "Interface index: 128, SNMP ifIndex: 22" & vbCrLf & _
            "Link-level type: Ethernet, MTU: 1514, Speed: " & strspeed & ", Loopback: Disabled, Source filtering: Disabled, Flow control: Enabled" & vbCrLf & _
            "Device flags   : Present Running" & vbCrLf & _
            "Interface flags: SNMP-Traps Internal: 0x4000" & vbCrLf & _
            "CoS queues     : 4 supported, 4 maximum usable queues" & vbCrLf & _
            "Current address: 00:05:85:02:38:00, Hardware address: 00:05:85:02:38:00" & vbCrLf & _
            "Last flapped   : 2006-01-20 14:50:58 PST (2w4d 00:44 ago)" & vbCrLf & _
            "Input rate     : 0 bps (0 pps)" & vbCrLf & _
            "Output rate    : 0 bps (0 pps)" & vbCrLf & _
            "Active alarms  : None" & vbCrLf & _
            "Active defects : None" & vbCrLf & _
            "Logical interface " & strint_name & ".0 (Index 66) (SNMP ifIndex 198)" & vbCrLf & _
            "Flags: SNMP-Traps Encapsulation: ENET2" & vbCrLf & _
            "Protocol inet, MTU: 1500" & vbCrLf & _
            "Flags: None" & vbCrLf & _
            "Addresses, Flags: Is-Preferred Is-Primary" & vbCrLf & _
            "Destination: " & strinterface_ip_dest & " , Local: " & strinterface_ip & " , Broadcast: 10.10.10.255"

        ElseIf strint_name_split(0) = "ge" And (strdevmodel_name = "M7i" Or strdevmodel_name = "M10i") Then
            str_display = "Physical interface:" & strint_name & ", " & strintop_status & ", Physical link is " & strintop_updown & vbCrLf & _
            "Interface index : 167, SNMP ifIndex: 35" & vbCrLf & _
            "Link-level type : 52, MTU: 1522, Speed: " & strspeed & ", Loopback: Disabled," & vbCrLf & _
            "Source filtering: Disabled, Flow control: Enabled, Auto-negotiation: Enabled" & vbCrLf & _
            "Remote fault    : Online" & vbCrLf & _
            "Device flags    : Present RunningInterface flags: SNMP-Traps Internal: 0x4000" & vbCrLf & _
            "CoS queues      : 4 supported, 4 maximum usable queues" & vbCrLf & _
            "Current address : 00:05:85:4a:e9:7c, Hardware address : 00:05:85:4a:e9:7c" & vbCrLf & _
            "Last flapped    : 2006-08-10 17:25:10 PDT (00:01:08 ago)" & vbCrLf & _
            "Input rate      : 0 bps (0 pps)" & vbCrLf & _
            "Output rate     : 0 bps (0 pps" & vbCrLf & _
            "Ingress rate at Packet Forwarding Engine      : 0 bps (0 pps)" & vbCrLf & _
            "Ingress drop rate at Packet Forwarding Engine : 0 bps (0 pps)" & vbCrLf & _
            "Active alarms  : None" & vbCrLf & _
            "Active defects : None" & vbCrLf & _
            "Logical interface " & strint_name & ".0 (Index 72) (SNMP ifIndex 69) " & vbCrLf & _
            "  Flags: SNMP-Traps 0x4000VLAN-Tag [ 0x8100.512 0x8100.513 ] In(pop-swap 0x8100.530) Out(swap-push 0x8100.512 0x8100.513)" & vbCrLf & _
            "Encapsulation : VLAN-CCC" & vbCrLf & _
            "Input packets : 0 " & vbCrLf & _
            "Output packets: 0 Protocol ccc, MTU: 1522 Flags: Is-Primary "

        ElseIf strint_name_split(0) = "so" Then
            ' For 'so' the speed is shown without an added unit, as decided by the speed check
            ' above.
            str_display = "Physical interface:" & strint_name & ", " & strintop_status & ", Physical link is " & strintop_updown & vbCrLf & _
            "  Interface index: xxx, SNMP ifIndex: xx" & vbCrLf & _
            "  Link-level type: PPP, MTU: 4474, Clocking: Internal, SDH mode, Speed: " & strspeed & "," & vbCrLf & _
            "  Loopback: None, FCS: 16, Payload scrambler: Enabled" & vbCrLf & _
            "  Device flags   : Present Running" & vbCrLf & _
            "  Interface flags: Point-To-Point " & vbCrLf & _
            "  Logical interface " & strint_name & ".0 (Index xx) (SNMP ifIndex xx) " & _
            " Flags: Point-To-Point SNMP-Traps 0x4000 Encapsulation: PPP" & vbCrLf & _
            "    Protocol inet, MTU: 4470" & vbCrLf & _
            "      Destination: " & strinterface_ip_dest & ", Local: " & strinterface_ip & ", " & _
            "Broadcast: 10.0.12.3" & vbCrLf & _
            "    Protocol iso, MTU: 4470" & vbCrLf & _
            Space(6) & "Flags: Protocol-Down" & vbCrLf & _
            "    Protocol mpls, MTU: 4458" & vbCrLf & _
            Space(6) & "Flags: Protocol-Down, Is-Primary" & vbCrLf & _
            vbCrLf & "Output omitted for brevity"

        ElseIf strint_name_split(0) = "se" Then
                ' Here the speed value appears as the maximum speed.
                str_display = "Physical interface: " & strint_name & ", " & strintop_status & ", Physical link is " & strintop_updown & vbCrLf & _
            "  Interface index: 144, SNMP ifIndex: 41  Type: Serial, Link-level type: PPP, MTU: 1504, Maximum speed: " & strspeed & vbCrLf & _
            "  Device flags   : Present Running" & vbCrLf & _
            "  Interface flags: Point-To-Point Internal: 0x4000" & vbCrLf & _
            "  Link flags     : Keepalives" & vbCrLf & _
            "  Logical interface " & strint_name & ".0 (Index 71) (SNMP ifIndex 45) " & vbCrLf & _
            "    Flags: Point-To-Point SNMP-Traps 0x4000 Encapsulation: PPP" & vbCrLf & _
            "    Protocol inet, MTU: 1500" & vbCrLf & _
            "        Destination: " & strinterface_ip_dest & ", Local: " & strinterface_ip & ", Broadcast: 12.0.0.3" & vbCrLf & vbCrLf & _
            "Output omitted for brevity"

        ElseIf strint_name_split(0) = "t1" Then
            ' The speed in this template is fixed text, and strspeed is not used.
            str_display = "Physical interface:" & strint_name & ", " & strintop_status & ", Physical link is " & strintop_updown & vbCrLf & _
                          "  Interface index: 149, SNMP ifIndex: 45" & vbCrLf & _
                          "  Link-level type: PPP, MTU: 1504, Clocking: Internal, Speed: T1," & vbCrLf & _
                          "  Loopback: None, FCS: 16, Framing: ESF" & vbCrLf & _
                          "  Device flags   : Present Running  " & _
                          "Interface flags: Point-To-Point " & vbCrLf & _
                          "  Logical interface " & strint_name & ".0 (Index 66) (SNMP ifIndex 51)" & vbCrLf & _
                          "    Flags: Hardware-Down Point-To-Point SNMP-Traps Encapsulation: PPP" & vbCrLf & _
                          "  Protocol inet, MTU: 1500" & vbCrLf & _
                          "    Destination: " & strinterface_ip_dest & ", Local: " & strinterface_ip & ", Broadcast: 1.1.1.255" & vbCrLf & vbCrLf & _
                          "Output omitted for brevity"

        ElseIf strint_name_split(0) = "e1" Then

            ' As with 't1', the speed here is fixed text rather than strspeed.
            str_display = "Physical interface:" & strint_name & ", " & strintop_status & ", Physical link is " & strintop_updown & vbCrLf & _
                         "  Interface index: 146, SNMP ifIndex: 37" & vbCrLf & _
                         "  Link-level type: Frame-Relay, MTU: 1504, Clocking: Internal, Speed: E1," & vbCrLf & _
                         "  Loopback: None, FCS: 16, Framing: G704" & vbCrLf & _
                         "  Device flags   : Present Running" & vbCrLf & _
                         "  Interface flags: Link-Layer-Down Point-To-Point SNMP-Traps 16384" & vbCrLf & _
                         "  Logical interface " & strint_name & ".0 (Index 72) (SNMP ifIndex 32) " & vbCrLf & _
                         "  Protocol inet, MTU: 1500" & vbCrLf & _
                         "    Destination: " & strinterface_ip_dest & ", Local: " & strinterface_ip & ", Broadcast: 10.1.3.255" & vbCrLf & vbCrLf & _
                         "Output omitted for brevity"
        End If

        ' Stays empty when no prefix branch matched.
        Return str_display

    End Function

    ''' <summary>
    ''' Returns PIC slot text only when the device model is 'M7i'. Any other model, or no model row,
    ''' gives an empty string.
    ''' </summary>
    Private Function functoret_chassis_picslotdet() As String
        Dim str_display As String

        Dim strdevmodel_name As String
        Dim getdevnamecommand As OleDbCommand
        Dim getdevnamereader As OleDbDataReader

        str_display = ""
        strdevmodel_name = ""

        getdevnamecommand = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", con)
        getdevnamecommand.Parameters.AddWithValue("@dev_name", system_device)
        getdevnamereader = getdevnamecommand.ExecuteReader()
        If getdevnamereader.HasRows Then
            getdevnamereader.Read()
            strdevmodel_name = getdevnamereader.Item(2)
        End If
        getdevnamereader.Close()
        If strdevmodel_name = "M7i" Then
            str_display = vbCrLf & "PIC fpc slot 1 pic slot 3 information:" & vbCrLf & _
               "Type                2x FE, 1000 BASE" & vbCrLf & _
               "ASIC type           QGE FPGA" & vbCrLf & _
               "State               Online" & vbCrLf & _
               "PIC version         NA" & vbCrLf & _
               "Uptime              12 hours, 11 minutes, 39 seconds" & vbCrLf & vbCrLf & _
               "PIC Port Information:" & vbCrLf & _
               "Port        Cable             SFP               SFP Vendor" & vbCrLf & _
               "Number      Type              Vendor Name       Part Number" & vbCrLf & _
               "0" & Space(11) & "UNKNOWN CABLE     Unknown vendor    Unknown" & vbCrLf & _
               "1" & Space(11) & "UNKNOWN CABLE     Unknown vendor    Unknown"

        End If
        Return str_display
    End Function

    ''' <summary>
    ''' Returns a hardware inventory for the models 'J6350' and 'M10i'. A device with no model row
    ''' is treated as 'M10i', while the PIC slot and interface functions leave the model empty in
    ''' that case. Any other model gives an empty string.
    ''' </summary>
    Private Function functoret_chassishardware() As String
        Dim str_display As String

        Dim strdevmodel_name As String
        Dim getdevnamecommand As OleDbCommand
        Dim getdevnamereader As OleDbDataReader

        str_display = ""
        strdevmodel_name = ""

        getdevnamecommand = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", con)
        getdevnamecommand.Parameters.AddWithValue("@dev_name", system_device)
        getdevnamereader = getdevnamecommand.ExecuteReader()
        If getdevnamereader.HasRows Then
            getdevnamereader.Read()
            strdevmodel_name = getdevnamereader.Item(2)
        Else
            strdevmodel_name = "M10i"
        End If
        getdevnamereader.Close()

        If strdevmodel_name = "J6350" Then
            str_display = vbCrLf & "Hardware inventory:" & vbCrLf & _
"Item                     Version  Part number  Serial number         Description" & vbCrLf & _
"Chassis                  " & Space(22) & "JN1090E07ADB          JSR6350" & vbCrLf & _
"Midplane                 REV 03   710-014593   NP1265                " & vbCrLf & _
"System IO                REV 01   710-016210   NN9950                JX350 System IO " & vbCrLf & _
"Crypto Module            " & Space(44) & "Crypto Acceleration" & vbCrLf & _
"Routing Engine           REV 08   710-015273   NM6509                RE-J6350-3400" & vbCrLf & _
" ad0 248 MB  256MB CKS   " & Space(22) & "00102006C24A00000039  Compact" & vbCrLf & _
"Flash" & vbCrLf & _
"FPC0" & Space(65) & "FPC" & vbCrLf & _
"   PIC 0                 " & Space(44) & " 4x GE Base PIC" & vbCrLf & _
"FPC 1                    " & Space(44) & "FPC" & vbCrLf & _
"   PIC 0                  " & Space(44) & " 2x T1" & vbCrLf & _
"FPC 3                    " & Space(44) & "FPC" & vbCrLf & _
"   PIC 0                  " & Space(44) & " 2x E1" & vbCrLf & _
"FPC 6" & Space(64) & "FPC" & vbCrLf & _
"   PIC 0" & Space(61) & " 4x FE" & vbCrLf & _
"Power Supply 0"

        ElseIf strdevmodel_name = "M10i" Then
            ' Space(18 - Len("Chassis")) pads the item name to the 18-wide Item column. The other
            ' rows use fixed Space counts to reach the same column positions.
            str_display = vbCrLf & "Hardware inventory:" & vbCrLf & _
            "Item              Version  Part number    Serial number   Description" & vbCrLf & _
            "Chassis" & Space(18 - Len("Chassis")) & Space(24) & "19152           M10i" & vbCrLf & _
            "Midplane" & vbCrLf & _
            "Power Supply 0" & Space(4) & "Rev 02   740-008985" & Space(5) & "PE10738         DC" & vbCrLf & _
            "Power Supply 1" & Space(4) & "Rev 02   740-008985" & Space(5) & "PE10745         DC" & vbCrLf & _
            "HCM slot 0" & Space(8) & "REV 02   710-008661" & Space(5) & "CA0374" & vbCrLf & _
            "HCM slot 1" & Space(8) & "REV 02   710-008661" & Space(5) & "CA0364" & vbCrLf & _
            "Routing Engine 0  REV 01   740-008846" & Space(5) & "1000413124      RE-5.0" & vbCrLf & _
            "Routing Engine 1  REV 01   740-008846" & Space(5) & "1000413128      RE-5.0" & vbCrLf & _
            "CFEB slot 0" & Space(7) & "REV 05   710-008599" & Space(5) & "CA0153          Internet Processor IIv1" & vbCrLf & _
            "CFEB slot 1       N/A      N/A            N/A             backup" & vbCrLf & _
            "FPC 0" & Space(53) & "E-FPC" & vbCrLf & _
            "  PIC 0" & Space(11) & "REV 03   750-005726" & Space(5) & "HK8844" & Space(10) & "1x OC-12 ATM-II, MM" & vbCrLf & _
            "  PIC 1" & Space(11) & "REV 03   750-000611" & Space(5) & "AB8861          4x OC-3 SONET, MM" & vbCrLf & _
            "  PIC 2" & Space(11) & "REV 02   750-002987" & Space(5) & "HB3841" & Space(10) & "1x OC-12 SONET, SMIR" & vbCrLf & _
            "  PIC 3" & Space(11) & "REV 02   750-003037" & Space(5) & "HD4550" & Space(10) & "4x T1, RJ48" & vbCrLf & _
            "FPC 1" & Space(53) & "E-FPC" & vbCrLf & _
            "  PIC 0" & Space(11) & "REV 04   750-003343" & Space(5) & "HA7349" & Space(10) & "4x T3 ATM" & vbCrLf & _
            "  PIC 1" & Space(11) & "REV 04   750-003036" & Space(5) & "HD0124" & Space(10) & "4x E1, RJ48" & vbCrLf & _
            "  PIC 2" & Space(11) & "REV 01   750-002982" & Space(5) & "HC7606" & Space(10) & "1x Tunnel" & vbCrLf & _
            "  PIC 3" & Space(11) & "REV 05   750-003845" & Space(5) & "HF7007" & Space(10) & "1x 800M Crypto"

        End If

        Return str_display
    End Function

    ''' <summary>
    ''' Produces the environment table for 'J2320' or 'J2350' and for 'M10i'. It falls back to
    ''' 'M10i' when the device has no model row, and other models give an empty string.
    ''' </summary>
    Private Function functoret_chassisenvdet() As String
        Dim str_display As String
        Dim strdevmodel_name As String
        Dim getdevnamecommand As OleDbCommand
        Dim getdevnamereader As OleDbDataReader

        str_display = ""

        getdevnamecommand = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name from devmodel_info inner join dev_names on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", con)
        getdevnamecommand.Parameters.AddWithValue("@dev_name", system_device)
        getdevnamereader = getdevnamecommand.ExecuteReader()
        If getdevnamereader.HasRows Then
            getdevnamereader.Read()
            strdevmodel_name = getdevnamereader.Item(2)
        Else
            strdevmodel_name = "M10i"
        End If
        getdevnamereader.Close()

        If strdevmodel_name = "J2320" Or strdevmodel_name = "J2350" Then
            str_display = vbCrLf & "Class    Item              Status  Measurement" & vbCrLf & _
"Temp     Routing Engine    OK      40 degrees C / 104 degrees F" & vbCrLf & _
"Fan      Fan               OK      "

        ElseIf strdevmodel_name = "M10i" Then

            ' Continuation rows are indented by Len("Power    "), which is 9, the width of the
            ' Class column. This matches the Space(9) used for the Temp and Fans rows.
            str_display = vbCrLf & "Class    Item                   Status  Measurement" & vbCrLf & _
"Power    Power Supply 0         OK      " & vbCrLf & _
Space(Len("Power    ")) & "Power Supply 1         OK      " & vbCrLf & _
Space(Len("Power    ")) & "Power Supply 2         Absent   " & vbCrLf & _
Space(Len("Power    ")) & "Power Supply 3         Absent   " & vbCrLf & _
"Temp     Intake                 OK      26 degrees C / 78 degrees F" & vbCrLf & _
Space(9) & "FPC 0                  OK      27 degrees C / 80 degrees F" & vbCrLf & _
Space(9) & "FPC 1                  OK      28 degrees C / 82 degrees F" & vbCrLf & _
Space(9) & "Lower Power Supplies   OK      29 degrees C / 84 degrees F" & vbCrLf & _
Space(9) & "Upper Power Supplies   OK      28 degrees C / 82 degrees F" & vbCrLf & _
Space(9) & "CFEB Intake            OK      27 degrees C / 80 degrees F" & vbCrLf & _
Space(9) & "CFEB Exhaust           OK      36 degrees C / 96 degrees F" & vbCrLf & _
Space(9) & "Routing Engine 0       OK      31 degrees C / 87 degrees F" & vbCrLf & _
Space(9) & "Routing Engine 1       OK      27 degrees C / 80 degrees F" & vbCrLf & _
"Fans     Fan Tray 0 Fan 1       OK      Spinning at normal speed" & vbCrLf & _
Space(9) & "Fan Tray 0 Fan 2       OK      Spinning at normal speed" & vbCrLf & _
Space(9) & "Fan Tray 0 Fan 3       OK      Spinning at normal speed" & vbCrLf & _
Space(9) & "Fan Tray 0 Fan 4       OK      Spinning at normal speed" & vbCrLf & _
Space(9) & "Fan Tray 0 Fan 5       OK      Spinning at normal speed" & vbCrLf & _
Space(9) & "Fan Tray 0 Fan 6       OK      Spinning at normal speed" & vbCrLf & _
Space(9) & "Fan Tray 0 Fan 7       OK      Spinning at normal speed" & vbCrLf & _
Space(9) & "Fan Tray 0 Fan 8       OK      Spinning at normal speed" & vbCrLf & _
Space(9) & "Fan Tray 1 Fan 1       Absent   " & vbCrLf & _
Space(9) & "Fan Tray 1 Fan 2       Absent   " & vbCrLf & _
Space(9) & "Fan Tray 1 Fan 3       Absent   " & vbCrLf & _
Space(9) & "Fan Tray 1 Fan 4       Absent   " & vbCrLf & _
Space(9) & "Fan Tray 1 Fan 5       Absent   " & vbCrLf & _
Space(9) & "Fan Tray 1 Fan 6       Absent   " & vbCrLf & _
Space(9) & "Fan Tray 1 Fan 7       Absent   " & vbCrLf & _
Space(9) & "Fan Tray 1 Fan 8       Absent   "

        End If
        Return str_display
    End Function

    ''' <summary>
    ''' Builds an uptime and users report. The header holds the current local time, the number of
    ''' login rows for the device and fixed load averages. Then comes one line per userlogin_info
    ''' row joined to the device through its ref column.
    ''' </summary>
    Private Function functoret_system_usersdet() As String
        Dim user_name As String
        Dim str_display As String
        Dim time_info As String
        Dim tty_from As String
        Dim dev_num As Integer
        Dim cntcommand As OleDbCommand
        Dim cntreader As OleDbDataReader
        Dim deviceUserCommand As OleDbCommand
        Dim deviceUserCommandread As OleDbDataReader
        Dim intusercnt As Integer

        str_display = ""

        ' count(user_name) uses the same join and filter as the listing below. The header number
        ' therefore matches the listed lines, except that rows with a null user_name are not
        ' counted.
        cntcommand = New OleDbCommand("select count(user_name) from userlogin_info inner join dev_names on dev_names.dev_num=userlogin_info.ref where dev_names.dev_name =?", con)
        cntcommand.Parameters.AddWithValue("@dev_name", system_device)
        cntreader = cntcommand.ExecuteReader()
        cntreader.Read()
        intusercnt = cntreader.Item(0)
        ' Date.Now is turned into text with the current culture's date and time format.
        str_display = Date.Now & " up, " & intusercnt & " users, load averages: 0.07, 0.02, 0.01 " & vbCrLf & _
        "USER      TTY FROM          LOGIN@         IDLE    WHAT"

        deviceUserCommand = New OleDbCommand("select userlogin_info.user_name,userlogin_info.time_info,userlogin_info.tty_from,dev_names.dev_num  from userlogin_info inner join dev_names on dev_names.dev_num = userlogin_info.ref where dev_names.dev_name=?", con)
        deviceUserCommand.Parameters.AddWithValue("@dev_name", system_device)
        deviceUserCommandread = deviceUserCommand.ExecuteReader
        While (deviceUserCommandread.Read)
            user_name = deviceUserCommandread.Item(0)
            time_info = deviceUserCommandread.Item(1)
            tty_from = deviceUserCommandread.Item(2)
            dev_num = deviceUserCommandread.Item(3)
            ' Values are padded to 10, 18 and 15 characters to line up under USER, TTY FROM and
            ' LOGIN@, and the IDLE and WHAT fields are fixed text. Each value must fit its width,
            ' because Space rejects a negative count.
            str_display = str_display & vbCrLf & _
            user_name & Space(10 - Len(user_name)) & tty_from & Space(18 - Len(tty_from)) & time_info & Space(15 - Len(time_info)) & " -      cli"

        End While
        deviceUserCommandread.Close()

        Return str_display
    End Function

End Class
