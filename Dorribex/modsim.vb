' Holds shared state and database routines for lab exercises built on stored device
' configurations. Each kind of setting lives in a _temp table holding the working edits, a _pmt
' table holding the committed state and a _roll table (_rol for the ACL tables) holding the state
' before the last commit. load_tables1 reads a saved .tbl text file into the tables and mirrors
' _pmt into _temp. The commit routines copy _pmt to _roll and _temp to _pmt, and rotate the
' jconfig .jcf files the same way. save_tables writes the _pmt tables back out in the format
' load_tables1 reads, and save_labcompleted scores the selected lab, commits and saves the attempt
' under user_conf. Every query runs on the one shared connection con, so procto_accdatabase must
' have opened it before any other routine here is used.
Imports VB = Microsoft.VisualBasic

Module modsim
    Public mnulabmanual As Boolean = False
    ''' <summary>
    ''' The single OLE DB connection that every command in this module runs on; procto_accdatabase
    ''' creates and opens it, and nothing in this module closes it.
    ''' </summary>
    Public con As System.Data.OleDb.OleDbConnection
    Public frm_load_labs As Boolean = False
    Public mode As String, strparentnode As String = ""
    ''' <summary>
    ''' Set by fetch_deviceused_index from column 0 of the Device row whose Device_Name equals
    ''' user_device; it keeps its earlier value when no row matches.
    ''' </summary>
    Public dev_used_ind As Integer
    ''' <summary>
    ''' device_cat takes column 1 of that same Device row. user_System_devices_map is a two-row
    ''' array filled by fetch_devicenames with one column per dev_names device, and system_device is
    ''' set from its first column.
    ''' </summary>
    Public device_cat, system_device, user_System_devices_map(,) As String
    ''' <summary>
    ''' The device name that fetch_deviceused_index looks up; fetch_devicenames sets it to the first
    ''' dev_names name, and a Nothing value is sent to the query as an empty string.
    ''' </summary>
    Public user_device As String
    Public telnet_session As Boolean
    Public cli_prompt As String
    Public prompt As String
    Public user_host As String
    Public config_modified As Boolean
    ''' <summary>
    ''' guard_band and poemanage are reset to 0 and an empty string by delete_tableentry, at the
    ''' same time as the configuration tables are emptied.
    ''' </summary>
    Public guard_band As Integer
    Public poemanage As String
    Public gstrVLinkPair() As String
    Public cmd_banner As String
    ''' <summary>
    ''' True when the hostnames table had rows at the end of load_tables1, as set by
    ''' checkdevcoordinates; save_device_coordinatesto_file writes hostnames records only while it
    ''' is True.
    ''' </summary>
    Public gblnopenexp As Boolean
    Public DownloadedFileLink As String = ""
    Public DwLink As String = ""
    ''' <summary>
    ''' ndgmpath holds the image path read after the &lt;netpath&gt; tag of a .tbl file, and
    ''' strjfilepath holds the matching .tbl path; save_labcompleted does nothing while strjfilepath
    ''' is empty. net_des collects the description text, which save_tables writes back out.
    ''' </summary>
    Public ndgmpath, strjfilepath, net_des As String
    Public not_bkspace, from_exlabs As Boolean
    ''' <summary>
    ''' Set from column 1 of the selected Lab_DemoExercises row by functocheck_labattempted, and
    ''' only when that row exists.
    ''' </summary>
    Public lab_name As String
    Public not_first_cmd As Boolean
    Public uparrow_cmd As Integer
    Public tel_from_sys_dev, tel_from_use_dev As String
    Public gblnnetdgmclose As Boolean
    Public gblnnetdes As Boolean
    Public gintprevlabind As Integer = 0
    Public gstrprevlabname As String = ""
    Public prev_strjfilepath As String = ""
    Public blnisfrunning As Boolean
    ''' <summary>
    ''' gintlabind is the labind key into Lab_DemoExercises, Lab_DemoAnswers and
    ''' LabDemoConsole_Answers; 0 means no lab is selected, and save_labcompleted then does nothing.
    ''' </summary>
    Public gintlabind As Integer
    Public gblnlabsuccess As Boolean
    Public gintlabcomplete As Integer
    ''' <summary>
    ''' Console command text with one command per CRLF-ended line. load_usertypedcommands fills it
    ''' from a file, and save_userconsolecommandsdetails rebuilds it from LabDemoConsole_Answers
    ''' before writing it out.
    ''' </summary>
    Public strtmpuserconsolecommands As String
    Public intlabattemptedcnt As Integer
    ''' <summary>
    ''' Folder of the running executable. The database, the three jconfig .jcf files and the
    ''' user_conf folder are all resolved against it.
    ''' </summary>
    Public Function App_path()
        App_path = My.Application.Info.DirectoryPath
    End Function

    ''' <summary>
    ''' Builds a path from the machine-wide common application data folder plus a fixed subfolder
    ''' name, so unlike App_path it does not point into the program folder.
    ''' </summary>
    Public Function app_path1()
        app_path1 = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\netsimwdesforjuniper"
    End Function
    ''' <summary>
    ''' Returns True only when the whole string is a dotted IPv4 address made of four decimal octets
    ''' from 0 to 255. An octet may carry leading zeros up to three digits, so 007 passes, while
    ''' 256, a fifth group, or any leading or trailing space fails because the pattern is anchored
    ''' at both ends.
    ''' </summary>
    Public Function CheckValidate(ByVal strFindin As String) As Boolean
        ' The octet alternatives cover 0-199 with an optional leading 0 or 1, then 200-249 and
        ' 250-255; the last octet lists the same three ranges in another order, which accepts the
        ' same set.
        Dim expression As New System.Text.RegularExpressions.Regex("^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|25[0-5]|2[0-4]\d)$")

        CheckValidate = True
        If expression.IsMatch(strFindin) Then
            Exit Function
        Else
            CheckValidate = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Creates the shared connection con to the .mdb file in the program folder through the Jet 4.0
    ''' OLE DB provider, with a database password, and opens it. Any exception from building or
    ''' opening the connection is caught and discarded. A missing or locked database therefore shows
    ''' up only later, when the first command run on con throws.
    ''' </summary>
    Public Sub procto_accdatabase()

        'Accessing Database: Autheticating Password
        Try
            con = New System.Data.OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_cmds.mdb;" _
            & "Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
            con.Open()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Empties both the _temp and _pmt copies of the spanning tree, VSTP, VLAN, MPLS, IPv6, ACL,
    ''' NAT, DHCP and VPN tables, plus pcipv4prop and Router_macaddr. It also resets guard_band and
    ''' poemanage. The _roll tables, and tables such as interface_details, static_routes and the
    ''' match-condition tables, are left as they are. Each DELETE runs as its own statement with no
    ''' transaction, so an exception part way leaves the earlier tables already empty.
    ''' </summary>
    Public Sub delete_tableentry()
        Dim cmd As System.Data.OleDb.OleDbCommand

        ' Jet SQL accepts DELETE * FROM; the star is ignored and every row of the table is
        ' removed.
        cmd = New OleDb.OleDbCommand("delete * from stp_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from vlan_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from IPV6_Info_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from IPV6_Info_pmt", con)
        cmd.ExecuteNonQuery()

        ' The ACL and NAT tables are cleared through helpers, and the VPN and address book tables
        ' are cleared at the end through delete_vpn_tables.
        delete_acltableentries()


        delete_nattables()

        ' These two globals are cleared between the NAT and DHCP deletes; none of the statements
        ' around them read them.
        guard_band = 0
        poemanage = ""
        cmd = New OleDb.OleDbCommand("delete * from DHCP_Details_temp", con)
        cmd.ExecuteNonQuery()
        ' Jet parses delete *from without the space the same way as the other deletes.
        cmd = New OleDb.OleDbCommand("delete *from DHCP_Details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from DHCP_intDetails_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from DHCP_intDetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from pcipv4prop", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from Router_macaddr", con)
        cmd.ExecuteNonQuery()

        delete_vpn_tables()

    End Sub
    ''' <summary>
    ''' Clears the three address book tables, and both the _temp and _pmt tables of the IKE
    ''' proposal, policy and gateway sets and of the IPsec proposal, policy, vpntunnel and
    ''' policy-based VPN sets. It then clears host_inbound_services. The address book tables have no
    ''' _temp/_pmt pair and are emptied nowhere else in this module.
    ''' </summary>
    Private Sub delete_vpn_tables()
        Dim cmd As System.Data.OleDb.OleDbCommand

        cmd = New OleDb.OleDbCommand("delete * from Address_Book", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from Address_Book_Address", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from Address_Book_AddressSet", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ike_proposal_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ike_proposal_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ike_policy_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ike_policy_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ike_gateway_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ike_gateway_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ipsec_policy_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ipsec_policy_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ipsec_proposal_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ipsec_proposal_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ipsec_vpntunnel_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ipsec_vpntunnel_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ipsec_policybasedvpn_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ipsec_policybasedvpn_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from host_inbound_services", con)
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Removes the ACL rows and the ACLfilterinout rows from both their _temp and _pmt tables; the
    ''' _rol copies kept by the commit routines stay as they were.
    ''' </summary>
    Private Sub delete_acltableentries()
        Dim cmd As System.Data.OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("delete * from ACL_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACL_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACLfilterinout_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACLfilterinout_temp", con)
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Empties the _temp and _pmt tables of source NAT rules and pools, destination NAT rules and
    ''' pools, and static NAT; the _roll copies kept by insert_update_nattables are not touched.
    ''' </summary>
    Private Sub delete_nattables()
        Dim cmd As System.Data.OleDb.OleDbCommand

        cmd = New OleDb.OleDbCommand("delete * from sourcenat_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from sourcenat_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from sourcenatpool_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from sourcenatpool_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from destnatpool_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from destnatpool_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from destnat_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from destnat_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from staticnat_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from staticnat_pmt", con)
        cmd.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Derives an image path by swapping the last extension of the given file for jpg, and stores
    ''' it in ndgmpath. The name after the last backslash is split on dots and every piece except
    ''' the last is rejoined. So d\net.v2.tbl gives d\net.v2.jpg, and a name with no dot at all,
    ''' d\net, gives d\net.jpg.
    ''' </summary>
    Public Sub fetch_netdgmpath_fromfile(ByVal strfname As String)
        Dim strLeft As String
        Dim txt As String
        Dim strRight, strext As String
        Dim intstr As String
        ' InStrRev returns 0 when there is no backslash, so strLeft is empty and strRight is the
        ' whole name.
        intstr = InStrRev(strfname, "\")
        strLeft = VB.Left(strfname, intstr)
        strRight = VB.Right(strfname, VB.Len(strfname) - intstr)
        Dim strarr() As String = Split(strRight, ".")

        txt = strarr(0)
        ' Stopping at UBound - 1 drops the last piece, which is the old extension; with a single
        ' piece the loop does not run.
        For i As Integer = 1 To UBound(strarr) - 1
            txt = txt & "." & strarr(i)
        Next
        txt = txt & "."
        ndgmpath = strLeft & txt & "jpg"

    End Sub
    ''' <summary>
    ''' Returns the .tbl path that belongs with a file by replacing the text after its last dot with
    ''' tbl, and also stores that path in strjfilepath. The split runs over the whole path string,
    ''' so d\net.v2.jpg becomes d\net.v2.tbl.
    ''' </summary>
    Public Function fetch_tableentriesfrom_file(ByVal strfname As String) As String
        Dim intstr As Integer
        Dim strLeft As String
        Dim txt As String
        Dim strRight, strext As String
        Dim functoulink As String
        'Fetching Table File Path;using this tale file path
        intstr = InStrRev(strfname, "\")
        strLeft = VB.Left(strfname, intstr)
        strRight = VB.Right(strfname, VB.Len(strfname) - intstr)
        Dim strarr() As String = Split(strfname, ".")

        txt = strarr(0)
        For i As Integer = 1 To UBound(strarr) - 1
            txt = txt & "." & strarr(i)
        Next
        txt = txt & "."

        txt = txt & "tbl"
        functoulink = txt
        strjfilepath = txt
        fetch_tableentriesfrom_file = functoulink

    End Function
    ''' <summary>
    ''' Restores a saved .tbl file into the database and then rebuilds the working tables from it. A
    ''' line of the form &lt;name&gt; starts a table section: the table's columns and their .NET
    ''' types are read, and every row of that table is deleted. Each following name : value line
    ''' adds one value, converted by configstr in column order, and an [EOR] line inserts the
    ''' collected values as one row. A &lt;description&gt; line ends the table parsing. Afterwards
    ''' the listed _pmt tables are copied over their _temp twins, Device is rebuilt and gblnopenexp
    ''' is refreshed.
    ''' </summary>
    Public Sub load_tables1(ByVal strFileName As String)
        Dim i, intnumofflds As Integer
        Dim tblname, tblflds As String
        Dim strsavedata, strinp, flddata As String
        Dim colcnt As Integer
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader
        Dim fldtype() As String
        Dim intfileindex As Integer
        intfileindex = FreeFile()
        Dim splitstr() As String
        ReDim fldtype(0)
        tblflds = ""
        Dim elementvalues As String
        Dim savetblentry As String = ""

        ' The file is read line by line with the VB runtime file functions; the format is the one
        ' save_tables writes.
        FileOpen(intfileindex, strFileName, OpenMode.Input)

        While Not EOF(intfileindex)
            strinp = LineInput(intfileindex)
            ' save_tables writes this section last, which is why the outer loop exits after it:
            ' lines after the description are never read.
            If strinp = "<description>" Then
                Do While Not EOF(intfileindex)
                    strinp = LineInput(intfileindex)
                    ' The line after <netpath> is taken whole as the image path, and strjfilepath
                    ' is derived from it with its extension changed to .tbl. A <dev_coordinates>
                    ' line ends the description without setting either path.
                    If strinp = "<netpath>" Then
                        strinp = LineInput(intfileindex)
                        ndgmpath = strinp
                        strjfilepath = functo_rettablefilepath(ndgmpath)
                        Exit Do
                    End If
                    If strinp = "<dev_coordinates>" Then
                        Exit Do
                    End If
                    ' Description lines are joined with no separator, so line breaks in the
                    ' original text are lost; net_des is appended to here and is not reset first.
                    net_des = net_des & strinp
                Loop
                Exit While

            End If
            ' A line with no < anywhere is data. Any line that contains < is taken as a table tag,
            ' so a stored value holding that character would be read as the start of a new
            ' section.
            If InStr(strinp, "<") = 0 Then
                ' An [EOR] line closes a record. The trailing comma is cut from the value list,
                ' one INSERT is built from the table's column list, and colcnt restarts at 0 for
                ' the next record. Example: columns dev_num,dev_name with values 1 and 'R1' give
                ' insert into [dev_names](dev_num,dev_name) values(1,'R1').
                If StrComp(strinp, "[EOR]") = 0 Then
                    savetblentry = VB.Left(savetblentry, Len(savetblentry) - 1)
                    ' tblflds names every column of the table, so each record must supply one
                    ' value per column, in the order the database reports the columns.
                    cmd = New OleDb.OleDbCommand("insert into " & tblname & "(" & tblflds & ") values(" & savetblentry & ")", con)
                    cmd.ExecuteNonQuery()
                    savetblentry = ""
                    colcnt = 0
                Else
                    ' Values are split on colons, so only the text between the first and second
                    ' colon survives unless the field is one of the address fields rejoined below.
                    ' Example: ip_fulladd : a:b:c:d:e:f:g:h splits into nine pieces, and the
                    ' rejoin rebuilds a:b:c:d:e:f:g:h from pieces 1 to 8, each trimmed.
                    splitstr = Split(strinp, ":")
                    splitstr(0) = Trim(splitstr(0))
                    splitstr(1) = Trim(splitstr(1))
                    ' A value of UA skips the rejoin and is stored as the literal text UA.
                    If (splitstr(0) = "ip_fulladd") And splitstr(1) <> "UA" Then
                        splitstr(1) = Trim(splitstr(1)) & ":" & Trim(splitstr(2)) & ":" & Trim(splitstr(3)) & ":" & Trim(splitstr(4)) & ":" & Trim(splitstr(5)) & ":" & Trim(splitstr(6)) & ":" & Trim(splitstr(7)) & ":" & Trim(splitstr(8))

                    ElseIf (splitstr(0) = "link_localaddr") And splitstr(1) <> "UA" Then
                        splitstr(1) = Trim(splitstr(1)) & ":" & Trim(splitstr(2)) & ":" & Trim(splitstr(3)) & ":" & Trim(splitstr(4)) & ":" & Trim(splitstr(5)) & ":" & Trim(splitstr(6)) & ":" & Trim(splitstr(7)) & ":" & Trim(splitstr(8))
                    ElseIf (splitstr(0) = "ip_entadd") And splitstr(1) <> "UA" Then

                        ' ip_entadd holds either eight groups or four. More than five pieces
                        ' (UBound above 4) means eight groups; otherwise pieces 1 to 4 are joined,
                        ' so ip_entadd : a:b:c:d gives a:b:c:d.
                        If UBound(splitstr) > 4 Then
                            splitstr(1) = Trim(splitstr(1)) & ":" & Trim(splitstr(2)) & ":" & Trim(splitstr(3)) & ":" & Trim(splitstr(4)) & ":" & Trim(splitstr(5)) & ":" & Trim(splitstr(6)) & ":" & Trim(splitstr(7)) & ":" & Trim(splitstr(8))
                        Else
                            splitstr(1) = Trim(splitstr(1)) & ":" & Trim(splitstr(2)) & ":" & Trim(splitstr(3)) & ":" & Trim(splitstr(4))
                        End If
                    End If

                    ' fldtype(colcnt) pairs this value with its column's type, so the value lines
                    ' must follow the column order reported by the database. configstr quotes
                    ' strings and converts numbers and booleans for the SQL text.
                    elementvalues = configstr(splitstr(1), fldtype(colcnt))
                    savetblentry = savetblentry & elementvalues & ","
                    colcnt = colcnt + 1
                End If
            Else
                ' Strips the angle brackets, so <static_routes_pmt> becomes static_routes_pmt.
                ' That name is then matched against the database's table list and wrapped in
                ' brackets; an unknown name throws ArgumentException and stops the load with the
                ' file still open.
                tblname = VB.Left(strinp, Len(strinp) - 1)
                tblname = VB.Right(tblname, Len(tblname) - 1)
                tblname = functo_retdbtablename(tblname)
                ' The SELECT is run only to learn the column names and types; its rows are not
                ' used.
                cmd = New OleDb.OleDbCommand("select * from " & tblname, con)
                da = cmd.ExecuteReader()
                da.Read()
                tblflds = "" ' need to initialize here
                ' fldtype gets one slot per column, matching the colcnt index used by the value
                ' lines.
                ReDim fldtype(da.FieldCount - 1)
                For intnumofflds = 0 To da.FieldCount - 1
                    tblflds = tblflds & da.GetName(intnumofflds) & ","
                    fldtype(intnumofflds) = da.GetFieldType(intnumofflds).ToString
                Next
                tblflds = VB.Left(tblflds, Len(tblflds) - 1)
                colcnt = 0
                ' Every existing row of the section's table is deleted before its records are
                ' inserted, so a section with a tag and no records leaves that table empty.
                cmd = New OleDb.OleDbCommand("delete *  from " & tblname, con)
                cmd.ExecuteNonQuery()
                da.Close()
            End If
        End While

        ' From here each listed _temp table is replaced by a copy of its _pmt table, so editing
        ' starts from the loaded state. Each pair is a DELETE followed by INSERT ... SELECT *,
        ' which needs the two tables to have the same columns in the same order.
        FileClose(intfileindex)
        'Adding Static routes
        cmd = New OleDb.OleDbCommand("delete * from static_routes_temp ", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into static_routes_temp select * from static_routes_pmt", con)

        cmd.ExecuteNonQuery()
        'Adding Interface_Details Information
        cmd = New OleDb.OleDbCommand("delete * from interface_details_temp ", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into interface_details_temp select * from interface_details_pmt", con)
        cmd.ExecuteNonQuery()
        'Adding from_matchconditions Information
        cmd = New OleDb.OleDbCommand("delete * from from_matchconditions_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into from_matchconditions_temp select * from from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        'Adding to_matchconditions Information
        cmd = New OleDb.OleDbCommand("delete * from to_matchconditions_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into to_matchconditions_temp select * from to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        'Adding Then_Actions Information
        cmd = New OleDb.OleDbCommand("delete  from then_actions_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into then_actions_temp select * from then_actions_pmt", con)
        cmd.ExecuteNonQuery()
        ' Adding Groups Information
        cmd = New OleDb.OleDbCommand("delete * from gropus_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into gropus_temp select * from gropus_pmt", con)
        cmd.ExecuteNonQuery()
        'Adding Neighbors Information
        cmd = New OleDb.OleDbCommand("delete * from neighbors_temp ", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into neighbors_temp select * from neighbors_pmt", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from area_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into area_temp select * from area_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from vlan_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into vlan_details_temp select * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_temp", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("insert into vlan_interfacedet_temp select * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from OSPF_interfaces_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into OSPF_interfaces_temp select * from OSPF_interfaces_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from OSPF_neighbors_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into OSPF_neighbors_temp select * from OSPF_neighbors_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from poe_intdetails_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into poe_intdetails_temp select * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from poe_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_details_temp select * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from BGP_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into BGP_details_temp select * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from BGP_negdetails_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into BGP_negdetails_temp select * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into MPLS_det_temp select * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from interface_holdtime_temp ", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into interface_holdtime_temp select * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from IPV6_Info_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into IPV6_Info_temp select * from IPV6_Info_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ACL_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into ACL_temp select * from ACL_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACLfilterinout_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into ACLfilterinout_temp select * from ACLfilterinout_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from DHCP_Details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("insert into DHCP_Details_temp select * from DHCP_Details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from DHCP_intdetails_temp", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("insert into DHCP_intdetails_temp select * from DHCP_intdetails_pmt", con)
        cmd.ExecuteNonQuery()

        ' The NAT and VPN _temp tables get the same copy through these helpers; the address book
        ' and host inbound tables have no _temp twin and were loaded directly from their own
        ' sections.
        load_nattables()
        load_vpntables()
        ' Device is emptied and rebuilt from devmodel_info, which the file has just restored, and
        ' gblnopenexp is then set from the restored hostnames rows.
        cmd = New OleDb.OleDbCommand("delete * from Device", con)
        cmd.ExecuteNonQuery()

        fetchdevmodel_det()

        checkdevcoordinates()

    End Sub
    ''' <summary>
    ''' Reads a console command file into strtmpuserconsolecommands, ending every line with CRLF. A
    ''' missing file leaves the text empty instead of raising an error, and any earlier content is
    ''' replaced in both cases.
    ''' </summary>
    Public Sub load_usertypedcommands(ByVal strFileName As String)
        Dim strsavedata As String
        Dim fp, intfileindex As Integer
        intfileindex = FreeFile()
        strsavedata = ""
        If IO.File.Exists(strFileName) Then
            Dim sr As New IO.StreamReader(strFileName)
            While sr.Peek <> -1
                strsavedata = strsavedata & sr.ReadLine() & vbCrLf
            End While
            sr.Close()
        End If
        strtmpuserconsolecommands = strsavedata

    End Sub
    ''' <summary>
    ''' Copies each NAT _pmt table over its _temp twin, deleting the _temp rows first, for source
    ''' NAT rules and pools, destination NAT rules and pools, and static NAT. It is called by
    ''' load_tables1 after the main copy block.
    ''' </summary>
    Private Sub load_nattables()
        Dim cmd As System.Data.OleDb.OleDbCommand

        cmd = New OleDb.OleDbCommand("delete * from sourcenatpool_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into sourcenatpool_temp select * from sourcenatpool_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from sourcenat_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into sourcenat_temp select * from sourcenat_pmt", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from destnatpool_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into destnatpool_temp select * from destnatpool_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from destnat_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into destnat_temp select * from destnat_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from staticnat_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into staticnat_temp select * from staticnat_pmt", con)
        cmd.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Makes the same _pmt to _temp copy for the IKE gateway, policy and proposal tables and the
    ''' IPsec policy-based VPN, policy, proposal and vpntunnel tables. Each INSERT ... SELECT *
    ''' needs the _temp and _pmt tables to share their column order.
    ''' </summary>
    Private Sub load_vpntables()
        Dim cmd As System.Data.OleDb.OleDbCommand

        cmd = New OleDb.OleDbCommand("delete * from ike_gateway_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ike_gateway_temp select * from ike_gateway_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ike_policy_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ike_policy_temp select * from ike_policy_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ike_proposal_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ike_proposal_temp select * from ike_proposal_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ipsec_policybasedvpn_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ipsec_policybasedvpn_temp select * from ipsec_policybasedvpn_pmt", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from ipsec_policy_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ipsec_policy_temp select * from ipsec_policy_pmt", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from ipsec_proposal_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ipsec_proposal_temp select * from ipsec_proposal_pmt", con)
        cmd.ExecuteNonQuery()


        cmd = New OleDb.OleDbCommand("delete * from ipsec_vpntunnel_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ipsec_vpntunnel_temp select * from ipsec_vpntunnel_pmt", con)
        cmd.ExecuteNonQuery()


    End Sub

    ''' <summary>
    ''' Maps a section name from a .tbl file to the exact table name in the database. The schema
    ''' query lists user tables only (the TABLE restriction), the comparison ignores case, and the
    ''' result is bracketed: dhcp_intdetails_pmt matching DHCP_intdetails_pmt returns
    ''' [DHCP_intdetails_pmt]. A name that matches no table throws ArgumentException, so
    ''' load_tables1 builds its SQL only from names that exist in the database.
    ''' </summary>
    Private Function functo_retdbtablename(ByVal strname As String) As String
        Dim schema As System.Data.DataTable = con.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        For Each row As System.Data.DataRow In schema.Rows
            Dim dbname As String = CStr(row("TABLE_NAME"))
            If String.Equals(dbname, strname, StringComparison.OrdinalIgnoreCase) Then
                Return "[" & dbname & "]"
            End If
        Next
        Throw New ArgumentException("Unknown table name: " & strname)
    End Function

    ''' <summary>
    ''' Keeps everything before the last dot and adds .tbl, so d\net.v2.jpg becomes d\net.v2.tbl.
    ''' The path must contain a dot: with none, InStrRev returns 0 and Mid is asked for a length of
    ''' -1, which throws.
    ''' </summary>
    Private Function functo_rettablefilepath(ByVal netdgmpath As String) As String

        Dim intstr As Integer
        Dim strleft As String
        intstr = InStrRev(netdgmpath, ".")
        strleft = Mid(netdgmpath, 1, intstr - 1)
        strleft = strleft & ".tbl"
        functo_rettablefilepath = strleft

    End Function
    ''' <summary>
    ''' Turns a text value from a .tbl file into a SQL literal for its column's type. Strings are
    ''' wrapped in single quotes with each quote doubled, so it's becomes 'it''s'. Int32 uses Val,
    ''' which reads leading digits and gives 0 for text with none, so 12abc becomes 12. Boolean and
    ''' Decimal go through CBool and CDec, which throw on text they cannot convert. Any other type
    ''' name returns Nothing, which joins the value list as an empty item.
    ''' </summary>
    Public Function configstr(fldval As String, fldtype As String) As String
        Select Case fldtype
            Case "System.String"
                configstr = "'" & Replace(fldval, "'", "''") & "'"
            Case "System.Int32"
                configstr = Val(fldval)
            Case "System.Boolean"
                configstr = CBool(fldval)
            Case "System.Decimal"
                configstr = CDec(fldval)
        End Select

    End Function
    ''' <summary>
    ''' Sets gblnopenexp to whether the hostnames table has any rows. load_tables1 calls it last,
    ''' and save_device_coordinatesto_file reads the flag.
    ''' </summary>
    Private Sub checkdevcoordinates()
        Dim cmd As New OleDb.OleDbCommand("select * from hostnames", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        If da.HasRows = False Then
            gblnopenexp = False
        Else
            gblnopenexp = True
        End If

    End Sub
    ''' <summary>
    ''' Adds one Device row per devmodel_info row: column 1 becomes Device_Name, the model text from
    ''' column 2 goes into Dev_Cat, and Dev_Index gets a category number chosen from the model.
    ''' load_tables1 empties Device before calling it, and fetch_deviceused_index reads the result.
    ''' </summary>
    Public Sub fetchdevmodel_det()
        Dim cmd As OleDb.OleDbCommand
        Dim da As OleDb.OleDbDataReader
        Dim Hostname, Hwmodel As String
        Dim devtype As Integer
        cmd = New OleDb.OleDbCommand("select * from devmodel_info", con)
        da = cmd.ExecuteReader()
        While (da.Read())

            Hostname = da(1)
            Hwmodel = da(2)
            ' Category 1 is used for the first list of models, 3 for PC and 2 for the second list.
            ' A model in none of them keeps the number from the previous row, or 0 on the first
            ' row, because devtype is declared outside the loop and is not reset.
            If Hwmodel = "J2320" Or Hwmodel = "J2350" Or Hwmodel = "J4350" Or Hwmodel = "J6350" Or Hwmodel = "M7i" Or Hwmodel = "M10i" Or Hwmodel = "SRX100" Or Hwmodel = "SRX110" Or Hwmodel = "SRX210" Or Hwmodel = "SRX220" Or Hwmodel = "SRX240" Or Hwmodel = "SRX550" Or Hwmodel = "SRX650" Then
                devtype = 1
            ElseIf Hwmodel = "PC" Then
                devtype = 3
            ElseIf Hwmodel = "EX2200-24T-4G" Or Hwmodel = "EX2200-24P-4G" Or Hwmodel = "EX3200-24T" Or Hwmodel = "EX3200-24P" Or Hwmodel = "EX8200-48T" Or Hwmodel = "EX8200-48T-ES" Or Hwmodel = "EX8200-48F" Or Hwmodel = "EX8200-48F-ES" Or Hwmodel = "EX8200-48PL" Or Hwmodel = "EX8200-48TL" Then
                devtype = 2
            End If

            ' OLE DB parameters here are positional ? markers, so the AddWithValue calls must
            ' follow the order of the column list.
            cmd = New OleDb.OleDbCommand("insert into Device(Dev_Index,Dev_Cat,Device_Name) values(?,?,?)", con)
            cmd.Parameters.AddWithValue("?", devtype)
            cmd.Parameters.AddWithValue("?", Hwmodel)
            cmd.Parameters.AddWithValue("?", Hostname)
            cmd.ExecuteNonQuery()
        End While
        da.Close()



    End Sub

    ''' <summary>
    ''' Appends one stp_details_temp row per dev_names row, with the device number from column 0 and
    ''' the name from column 1. Existing rows are not removed, so a second call adds the same rows
    ''' again. The INSERTs run on con while the dev_names reader is still open.
    ''' </summary>
    Public Sub insert_deviceinfo_tostptable()
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader

        cmd = New OleDb.OleDbCommand("select * from dev_names", con)
        da = cmd.ExecuteReader()
        While (da.Read())
            cmd = New OleDb.OleDbCommand("insert into stp_details_temp(dev_num,dev_name)values(?,?)", con)
            cmd.Parameters.AddWithValue("?", da(0))
            cmd.Parameters.AddWithValue("?", da(1).ToString())
            cmd.ExecuteNonQuery()
        End While
        da.Close()
    End Sub
    ''' <summary>
    ''' Looks up user_device in Device and copies columns 0 and 1 of the first match into
    ''' dev_used_ind and device_cat; when nothing matches, both keep their earlier values.
    ''' </summary>
    Public Sub fetch_deviceused_index()
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader
        cmd = New OleDb.OleDbCommand("select * from Device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", If(user_device, ""))
        da = cmd.ExecuteReader()
        If da.HasRows = True Then
            da.Read()
            dev_used_ind = da(0)
            device_cat = da(1)
        End If
        da.Close()

    End Sub
    ''' <summary>
    ''' Fills user_System_devices_map with the dev_names names, one column per device, with the same
    ''' name in row 0 and row 1, and sets system_device and user_device to the first name. The array
    ''' must already be allocated before the call, since its bounds are read and its first column
    ''' written straight away.
    ''' </summary>
    Public Sub fetch_devicenames()
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader
        Dim i, upper_bound As Integer
        upper_bound = user_System_devices_map.GetUpperBound(1)
        ' Only column 0 is cleared, so with no dev_names rows both names end up as empty strings.
        For i = 0 To 0
            user_System_devices_map(0, i) = ""
            user_System_devices_map(1, i) = ""
        Next

        cmd = New OleDb.OleDbCommand("select * from dev_names", con)
        da = cmd.ExecuteReader()
        i = 0
        While (da.Read())
            user_System_devices_map(0, i) = da(1)
            user_System_devices_map(1, i) = da(1)  ' Network Device file Name
            i = i + 1
            ' ReDim Preserve can only grow the last dimension. It adds the next column before the
            ' next read, so after three devices the array has four columns and the last one holds
            ' Nothing.
            ReDim Preserve user_System_devices_map(1, i)
        End While
        da.Close()
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(1, 0)

    End Sub
    ''' <summary>
    ''' For every device in dev_names, appends one IPV6_Info_temp row per interface found in
    ''' interface_details_temp, copying the interface name, next device and next interface and
    ''' storing the device number in ref. Nothing here clears IPV6_Info_temp first;
    ''' delete_tableentry is the method in this module that empties it. The next device and next
    ''' interface fields must not be null, since they are read into String variables.
    ''' </summary>
    Public Sub add_interfaceinfo_ipv6table()
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader
        Dim ref As Integer
        Dim intname, next_hop_dev, next_hop_int As String
        cmd = New OleDb.OleDbCommand("select * from dev_names", con)
        da = cmd.ExecuteReader()
        While (da.Read())
            ref = da(0)
            ' ref is an Integer, so concatenating it into the WHERE clause puts only digits into
            ' the SQL.
            cmd = New OleDb.OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_temp where dev_num=" & ref, con)
            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader
            While (dr.Read())
                intname = dr(0)
                next_hop_dev = dr(1)
                next_hop_int = dr(2)
                'Insert Information into Temp Table
                cmd = New OleDb.OleDbCommand("insert into IPV6_Info_temp(int_name,next_hop_dev,next_hop_intname,ref) values(?,?,?,?)", con)
                cmd.Parameters.AddWithValue("?", intname)
                cmd.Parameters.AddWithValue("?", next_hop_dev)
                cmd.Parameters.AddWithValue("?", next_hop_int)
                cmd.Parameters.AddWithValue("?", ref)
                cmd.ExecuteNonQuery()
            End While
            dr.Close()
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Rebuilds DHCP_intDetails_temp with one row per device interface, holding the device number,
    ''' device name and interface name, after emptying it and DHCP_Details_temp. The same three
    ''' values are also appended to Router_macaddr, which is not emptied here, so calling this twice
    ''' without delete_tableentry in between adds the same Router_macaddr rows twice.
    ''' </summary>
    Public Sub add_interfaceinfo_dhcptable()
        Dim cmd, cmd1, cmd2 As System.Data.OleDb.OleDbCommand
        Dim da, da1 As System.Data.OleDb.OleDbDataReader
        Dim ref As Integer
        Dim intname, hostname As String
        'Delete Entires in the DHCP_Details_temp,DHCP_intDetails_temp table
        cmd = New OleDb.OleDbCommand("delete * from DHCP_Details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from DHCP_intDetails_temp", con)
        cmd.ExecuteNonQuery()

        'Information read from dev_names table
        cmd = New OleDb.OleDbCommand("SELECT * from dev_names", con)
        da = cmd.ExecuteReader()

        'Reading Device name and dev ref/number type information from DEV_names table
        While (da.Read())
            ref = da(0)
            hostname = da(1)
            'Fetching Interface_name details from interface_details_temp for corresponding device
            cmd = New OleDb.OleDbCommand("select interface_name from interface_details_temp where dev_num=" & ref, con)
            ' A second reader is opened for each device while the dev_names reader stays open, and
            ' it is closed before the next device is read.
            da1 = cmd.ExecuteReader


            While (da1.Read())
                intname = da1(0)
                'Insert Information into Temp Table
                cmd = New OleDb.OleDbCommand("insert into DHCP_intDetails_temp(devnum,devname,int_name) values(?,?,?)", con)
                cmd.Parameters.AddWithValue("?", ref)
                cmd.Parameters.AddWithValue("?", hostname)
                cmd.Parameters.AddWithValue("?", intname)
                cmd.ExecuteNonQuery()


                cmd = New OleDb.OleDbCommand("insert into Router_macaddr(devnum,devname,int_name) values(?,?,?)", con)
                cmd.Parameters.AddWithValue("?", ref)
                cmd.Parameters.AddWithValue("?", hostname)
                cmd.Parameters.AddWithValue("?", intname)
                cmd.ExecuteNonQuery()


            End While
            da1.Close()


        End While

        'Close Readder Object
        da.Close()


    End Sub
    ''' <summary>
    ''' Resets host_inbound_services to one row per dev_names device, filling only the device number
    ''' and name and leaving every other column unset.
    ''' </summary>
    Private Sub add_interfaceinfo_hostinboundtable()
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader
        Dim devnum As Integer
        Dim devname As String

        cmd = New OleDb.OleDbCommand("delete * from host_inbound_services", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("SELECT * from dev_names", con)
        da = cmd.ExecuteReader()
        While (da.Read())
            devnum = da(0)
            devname = da(1)

            cmd = New OleDb.OleDbCommand("insert into host_inbound_services(devnum,devname) values(?,?)", con)
            cmd.Parameters.AddWithValue("?", devnum)
            cmd.Parameters.AddWithValue("?", devname)
            cmd.ExecuteNonQuery()

        End While
        da.Close()

    End Sub

    ''' <summary>
    ''' Commits the working configuration. First jconfig_pmt.jcf is copied to jconfig_roolback.jcf.
    ''' Then, for each table group, the _roll table (_rol for ACL) takes the current _pmt rows and
    ''' the _pmt table takes the _temp rows. Last, jconfig_tmp.jcf is copied over jconfig_pmt.jcf.
    ''' The order matters: copying _temp into _pmt before saving _pmt to _roll would lose the
    ''' previous state. No transaction is used, so a failure part way leaves some groups committed
    ''' and others not.
    ''' </summary>
    Public Sub pcipv4_commit_check()
        Dim Fileinp, Fileout, FileIndex1, FileIndex2, cnt As Integer
        Dim strbuff As String
        Fileinp = FreeFile()

        ' The .jcf files are copied with LineInput and PrintLine, so the copy gets CRLF line ends
        ' whatever the source used.
        FileOpen(Fileinp, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)
        Fileout = FreeFile()
        FileOpen(Fileout, App_path() & "\jconfig_roolback.jcf", OpenMode.Output)

        While Not EOF(Fileinp)
            strbuff = LineInput(Fileinp)
            PrintLine(Fileout, strbuff)
        End While
    
        FileClose(Fileinp)
        FileClose(Fileout)

        Dim cmd As System.Data.OleDb.OleDbCommand


        'Send Interface Details information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from interface_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO interface_details_roll SELECT * FROM interface_details_pmt", con)
        cmd.ExecuteNonQuery()
        'Send Interface Details information from temp  table to permanenet table
        cmd = New OleDb.OleDbCommand("DELETE * from interface_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_temp", con)
        cmd.ExecuteNonQuery()

        'Send Static_routes Details information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from static_routes_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO static_routes_roll SELECT * FROM static_routes_pmt", con)
        cmd.ExecuteNonQuery()
        'Send Static_routes Details information from temp  table to permanenet table
        cmd = New OleDb.OleDbCommand("DELETE * from static_routes_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO static_routes_pmt SELECT * FROM static_routes_temp", con)
        cmd.ExecuteNonQuery()
        'Send from_matchcondtions Details information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from from_matchconditions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_roll SELECT * FROM from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_pmt SELECT * FROM from_matchconditions_temp", con)
        cmd.ExecuteNonQuery()
        'Send to_matchcondtions Details information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from to_matchconditions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_roll SELECT * FROM to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_pmt SELECT * FROM to_matchconditions_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from then_actions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO then_actions_roll SELECT * FROM then_actions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from then_actions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO then_actions_pmt SELECT * FROM then_actions_temp", con)
        cmd.ExecuteNonQuery()


        'Send gropus information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from gropus_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO gropus_roll SELECT * FROM gropus_pmt", con)
        cmd.ExecuteNonQuery()
        'Send gropus information from temp  table to permanenet table
        cmd = New OleDb.OleDbCommand("DELETE * from gropus_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO gropus_pmt SELECT * FROM gropus_temp", con)
        cmd.ExecuteNonQuery()

        'Send neighbors information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from neighbors_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO neighbors_roll SELECT * FROM neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO neighbors_pmt SELECT * FROM neighbors_temp", con)
        cmd.ExecuteNonQuery()
        'Send area information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from area_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO area_roll SELECT * FROM area_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from area_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO area_pmt SELECT * FROM area_temp", con)
        cmd.ExecuteNonQuery()

        'Send ospf_interfaces information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_roll SELECT * FROM ospf_interfaces_pmt", con)
        cmd.ExecuteNonQuery()
        'Send ospf_interfaces information from temp  table to permanenet table
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_pmt SELECT * FROM ospf_interfaces_temp", con)
        cmd.ExecuteNonQuery()

        'Send neighbors information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_roll SELECT * FROM ospf_neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_pmt SELECT * FROM ospf_neighbors_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from vlan_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_details_roll select * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_details_pmt select * from vlan_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_interfacedet_roll select * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_interfacedet_pmt select * from vlan_interfacedet_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from poe_intdetails_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_intdetails_roll select * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_intdetails_pmt select * from poe_intdetails_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from poe_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_details_roll select * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_details_pmt select * from poe_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from stp_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into stp_details_roll select * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into stp_details_pmt select * from stp_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_interfacedet_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into stp_interfacedet_roll select * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into stp_interfacedet_pmt select * from stp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from vstp_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vstp_details_roll select * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vstp_details_pmt select * from vstp_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_interfacedet_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vstp_interfacedet_roll select * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vstp_interfacedet_pmt select * from vstp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from BGP_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into BGP_details_roll select * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into BGP_details_pmt select * from BGP_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from BGP_negdetails_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into BGP_negdetails_roll select * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into BGP_negdetails_pmt select * from BGP_negdetails_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from interface_holdtime_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into interface_holdtime_roll select * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into interface_holdtime_pmt select * from interface_holdtime_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into MPLS_det_roll select * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into MPLS_det_pmt select * from MPLS_det_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from IPV6_Info_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into IPV6_Info_roll select * from IPV6_Info_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from IPV6_Info_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into IPV6_Info_pmt select * from IPV6_Info_temp", con)
        cmd.ExecuteNonQuery()

        ' The ACL backup tables use the _rol suffix instead of _roll.
        cmd = New OleDb.OleDbCommand("delete * from ACL_rol", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ACL_rol select * from ACL_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACL_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ACL_pmt select * from ACL_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACLfilterinout_rol", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ACLfilterinout_rol select * from ACLfilterinout_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACLfilterinout_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ACLfilterinout_pmt select * from ACLfilterinout_temp", con)
        cmd.ExecuteNonQuery()


        ' The NAT tables and DHCP_Details rotate through helpers, with their _roll copies replaced
        ' in the same way.
        insert_update_nattables()
        insert_update_dhcptable()

        ' The .jcf text is promoted only after every table step above has run, since any database
        ' exception stops the method before this point.
        FileIndex1 = FreeFile()

        FileOpen(FileIndex1, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        FileIndex2 = FreeFile()

        FileOpen(FileIndex2, App_path() & "\jconfig_pmt.jcf", OpenMode.Output)
        While Not EOF(FileIndex1)
            strbuff = LineInput(FileIndex1)
            PrintLine(FileIndex2, strbuff)
        End While

        FileClose(FileIndex1)
        FileClose(FileIndex2)

    End Sub
    ''' <summary>
    ''' Rotates only the DHCP_Details tables: DHCP_Details_roll gets the committed rows, then
    ''' DHCP_Details_pmt gets the working rows from DHCP_Details_temp.
    ''' </summary>
    Private Sub insert_update_dhcptable()
        Dim cmd As System.Data.OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("delete * from DHCP_Details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into DHCP_Details_roll select * from DHCP_Details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from DHCP_Details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into DHCP_Details_pmt select * from DHCP_Details_temp", con)
        cmd.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Applies the same roll-then-commit rotation to the source NAT, source pool, destination NAT,
    ''' destination pool and static NAT tables. Each _roll copy is taken before its _pmt table is
    ''' overwritten.
    ''' </summary>
    Private Sub insert_update_nattables()
        Dim cmd As System.Data.OleDb.OleDbCommand

        cmd = New OleDb.OleDbCommand("delete * from sourcenat_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into sourcenat_roll select * from sourcenat_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from sourcenat_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into sourcenat_pmt select * from sourcenat_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from sourcenatpool_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into sourcenatpool_roll select * from sourcenatpool_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from sourcenatpool_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into sourcenatpool_pmt select * from sourcenatpool_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from destnat_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into destnat_roll select * from destnat_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from destnat_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into destnat_pmt select * from destnat_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from destnatpool_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into destnatpool_roll select * from destnatpool_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from destnatpool_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into destnatpool_pmt select * from destnatpool_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from staticnat_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into staticnat_roll select * from staticnat_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from staticnat_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into staticnat_pmt select * from staticnat_temp", con)
        cmd.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Performs the same commit as pcipv4_commit_check, statement for statement: jconfig_pmt.jcf
    ''' goes to jconfig_roolback.jcf, _pmt goes to _roll and _temp to _pmt for every table group,
    ''' and jconfig_tmp.jcf goes to jconfig_pmt.jcf. save_labcompleted calls it, so the files
    ''' written afterwards by save_labattempted_configurationfile hold the latest working state.
    ''' </summary>
    Private Sub procto_commit()
        Dim Fileinp, Fileout, FileIndex1, FileIndex2, tmp, cnt As Integer
        Dim strbuff As String
        Fileinp = FreeFile()

        ' The current committed .jcf is backed up first, before jconfig_pmt.jcf is overwritten at
        ' the end of this method.
        FileOpen(Fileinp, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)
        Fileout = FreeFile()
        FileOpen(Fileout, App_path() & "\jconfig_roolback.jcf", OpenMode.Output)

        While Not EOF(Fileinp)
            strbuff = LineInput(Fileinp)
            PrintLine(Fileout, strbuff)
        End While

        FileClose(Fileinp)
        FileClose(Fileout)

        Dim cmd As System.Data.OleDb.OleDbCommand


        'Send Interface Details information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from interface_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO interface_details_roll SELECT * FROM interface_details_pmt", con)
        cmd.ExecuteNonQuery()
        'Send Interface Details information from temp  table to permanenet table
        cmd = New OleDb.OleDbCommand("DELETE * from interface_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_temp", con)
        cmd.ExecuteNonQuery()

        'Send Static_routes Details information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from static_routes_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO static_routes_roll SELECT * FROM static_routes_pmt", con)
        cmd.ExecuteNonQuery()
        'Send Static_routes Details information from temp  table to permanenet table
        cmd = New OleDb.OleDbCommand("DELETE * from static_routes_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO static_routes_pmt SELECT * FROM static_routes_temp", con)
        cmd.ExecuteNonQuery()
        'Send from_matchcondtions Details information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from from_matchconditions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_roll SELECT * FROM from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from from_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_pmt SELECT * FROM from_matchconditions_temp", con)
        cmd.ExecuteNonQuery()
        'Send to_matchcondtions Details information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from to_matchconditions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_roll SELECT * FROM to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from to_matchconditions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_pmt SELECT * FROM to_matchconditions_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("DELETE * from then_actions_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO then_actions_roll SELECT * FROM then_actions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from then_actions_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO then_actions_pmt SELECT * FROM then_actions_temp", con)
        cmd.ExecuteNonQuery()


        'Send gropus information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from gropus_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO gropus_roll SELECT * FROM gropus_pmt", con)
        cmd.ExecuteNonQuery()
        'Send gropus information from temp  table to permanenet table
        cmd = New OleDb.OleDbCommand("DELETE * from gropus_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO gropus_pmt SELECT * FROM gropus_temp", con)
        cmd.ExecuteNonQuery()

        'Send neighbors information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from neighbors_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO neighbors_roll SELECT * FROM neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO neighbors_pmt SELECT * FROM neighbors_temp", con)
        cmd.ExecuteNonQuery()

        'Send area information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from area_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO area_roll SELECT * FROM area_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from area_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO area_pmt SELECT * FROM area_temp", con)
        cmd.ExecuteNonQuery()


        'Send ospf_interfaces information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_roll SELECT * FROM ospf_interfaces_pmt", con)
        cmd.ExecuteNonQuery()
        'Send ospf_interfaces information from temp  table to permanenet table
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_interfaces_pmt SELECT * FROM ospf_interfaces_temp", con)
        cmd.ExecuteNonQuery()

        'Send neighbors information to  Roll back Table
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_roll SELECT * FROM ospf_neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("INSERT INTO ospf_neighbors_pmt SELECT * FROM ospf_neighbors_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from vlan_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_details_roll select * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_details_pmt select * from vlan_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_interfacedet_roll select * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vlan_interfacedet_pmt select * from vlan_interfacedet_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from poe_intdetails_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_intdetails_roll select * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from poe_intdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_intdetails_pmt select * from poe_intdetails_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from poe_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_details_roll select * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from poe_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into poe_details_pmt select * from poe_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from stp_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into stp_details_roll select * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into stp_details_pmt select * from stp_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_interfacedet_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into stp_interfacedet_roll select * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from stp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into stp_interfacedet_pmt select * from stp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from vstp_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vstp_details_roll select * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vstp_details_pmt select * from vstp_details_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_interfacedet_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vstp_interfacedet_roll select * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into vstp_interfacedet_pmt select * from vstp_interfacedet_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from BGP_details_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into BGP_details_roll select * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from BGP_details_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into BGP_details_pmt select * from BGP_details_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from BGP_negdetails_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into BGP_negdetails_roll select * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from BGP_negdetails_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into BGP_negdetails_pmt select * from BGP_negdetails_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from interface_holdtime_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into interface_holdtime_roll select * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from interface_holdtime_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into interface_holdtime_pmt select * from interface_holdtime_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into MPLS_det_roll select * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from MPLS_det_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into MPLS_det_pmt select * from MPLS_det_temp", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDb.OleDbCommand("delete * from IPV6_Info_roll", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into IPV6_Info_roll select * from IPV6_Info_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from IPV6_Info_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into IPV6_Info_pmt select * from IPV6_Info_temp", con)
        cmd.ExecuteNonQuery()

        ' As in the other commit routine, the ACL backups go to the _rol tables.
        cmd = New OleDb.OleDbCommand("delete * from ACL_rol", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ACL_rol select * from ACL_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACL_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ACL_pmt select * from ACL_temp", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACLfilterinout_rol", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ACLfilterinout_rol select * from ACLfilterinout_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("delete * from ACLfilterinout_pmt", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDb.OleDbCommand("insert into ACLfilterinout_pmt select * from ACLfilterinout_temp", con)
        cmd.ExecuteNonQuery()

        insert_update_nattables()
        insert_update_dhcptable()

        ' The working .jcf is copied over the committed one last, after all table rotations have
        ' succeeded.
        FileIndex1 = FreeFile()

        FileOpen(FileIndex1, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        FileIndex2 = FreeFile()

        FileOpen(FileIndex2, App_path() & "\jconfig_pmt.jcf", OpenMode.Output)
        While Not EOF(FileIndex1)
            strbuff = LineInput(FileIndex1)
            PrintLine(FileIndex2, strbuff)
        End While

        FileClose(FileIndex1)
        FileClose(FileIndex2)

    End Sub
    ''' <summary>
    ''' Records the outcome of the selected lab and saves the attempt. A lab already marked complete
    ''' only has its reset flag cleared. Otherwise the lab counts as complete when it has at least
    ''' one Lab_DemoAnswers row and every one of them has labsuccess set. The flags are then
    ''' written, the working state is committed by procto_commit, and the files are saved by
    ''' save_labattempted_configurationfile.
    ''' </summary>
    Public Sub save_labcompleted()
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader
        Dim strlabcomp As Boolean = False
        Dim intcnt, intsucnt As Integer
        Dim lab_completed As Boolean

        If gintlabind = 0 Then
            Exit Sub
        End If

        ' strjfilepath supplies the base name of the saved files, so nothing is scored or saved
        ' without it.
        If strjfilepath = "" Then
            Exit Sub
        End If

        cmd = New OleDb.OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, con)
        da = cmd.ExecuteReader()
        If da.HasRows Then
            da.Read()
            ' Column 6 of the Lab_DemoExercises row is read as the completed flag; with no row it
            ' stays False.
            lab_completed = da(6)

        End If
        da.Close()
        ' This update has no labind filter, so it sets lab_reset to no on every Lab_DemoExercises
        ' row. A completed lab is neither committed nor saved again.
        If lab_completed = True Then
            cmd = New OleDb.OleDbCommand("update Lab_DemoExercises set lab_reset=no", con)
            cmd.ExecuteNonQuery()
            Exit Sub
        End If

        ' Two counts decide completion. Example: 4 answers with 4 successes gives complete, while
        ' 4 with 3 does not. 0 with 0 does not count either, because a zero success count is ruled
        ' out first.
        cmd = New OleDb.OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind, con)
        da = cmd.ExecuteReader()
        If da.HasRows Then
            da.Read()
            intcnt = da(0)
        End If
        da.Close()
        cmd = New OleDb.OleDbCommand("select count(*) from Lab_DemoAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
        da = cmd.ExecuteReader()
        If da.HasRows Then
            da.Read()
            intsucnt = da(0)
        End If
        da.Close()

        If intsucnt <> 0 Then
            If intcnt = intsucnt Then
                strlabcomp = True
            End If
        End If
        If strlabcomp = True Then
            cmd = New OleDb.OleDbCommand("update Lab_DemoExercises set last_attempted=yes,lab_completed=yes where labind=" & gintlabind, con)
            cmd.ExecuteNonQuery()
        Else
            cmd = New OleDb.OleDbCommand("update Lab_DemoExercises set last_attempted=yes,lab_completed=No where labind=" & gintlabind, con)
            cmd.ExecuteNonQuery()
        End If
        ' The commit runs before the save because save_labattempted_configurationfile copies
        ' jconfig_pmt.jcf and the _pmt tables, which hold the latest working state only after
        ' procto_commit.
        procto_commit()
        save_labattempted_configurationfile()

    End Sub
    ''' <summary>
    ''' Saves three files for the current lab in the user_conf folder under the program folder: a
    ''' copy of jconfig_pmt.jcf, a .tbl dump of the _pmt tables from save_tables, and a .txt of the
    ''' console answers. All three are named after the .tbl file in strjfilepath, plus _temp_ and
    ''' the lab number. It also stores the .jcf name in lab_conf_filename, which
    ''' functocheck_labattempted reads back. Example: d\lab3.tbl with lab 7 gives lab3_temp_7.jcf,
    ''' lab3_temp_7.tbl and lab3_temp_7.txt.
    ''' </summary>
    Private Sub save_labattempted_configurationfile()
        Dim i, strlen As Integer
        Dim tmparrstr(), strfronttext, strname As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim strbuff, strfilename, strleft, strright As String
        Dim FileIndex1, FileIndex2, cnt As Integer
        Dim jcfarrstr() As String
        Dim txtname, txt As String
        Dim jcntcnt As Integer

        strfilename = ""
        If strjfilepath <> "" Then
            'get the file name of questions files to save the configuration file with the same file name
            strlen = InStrRev(strjfilepath, "\")
            strfilename = Mid(strjfilepath, strlen + 1)
            ' Only the text before the first dot is kept, so a file named ospf.basic.tbl yields
            ' the base ospf.
            tmparrstr = Split(strfilename, ".")
            strfilename = tmparrstr(0)
            strfilename = strfilename & "_temp_" & gintlabind & ".jcf"

            cmd = New OleDb.OleDbCommand("update Lab_DemoExercises set lab_conf_filename=? where labind=" & gintlabind, con)
            cmd.Parameters.AddWithValue("?", strfilename)
            cmd.ExecuteNonQuery()
            strfilename = App_path() & "\user_conf\" & strfilename

            ''Save Temparory jcfconfiguration file
            FileIndex1 = FreeFile()

            FileOpen(FileIndex1, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)
            FileIndex2 = FreeFile()

            ' The user_conf folder must already exist; opening a file for output creates the file
            ' but not its folder.
            FileOpen(FileIndex2, strfilename, OpenMode.Output)
            While Not EOF(FileIndex1)
                strbuff = LineInput(FileIndex1)
                PrintLine(FileIndex2, strbuff)
            End While

            FileClose(FileIndex1)
            FileClose(FileIndex2)

            ' The .tbl name is rebuilt from the .jcf name: lab3_temp_7.jcf splits into lab3_temp_7
            ' and jcf, the loop adds nothing, and tbl takes the place of jcf.
            strlen = InStrRev(strfilename, "\")
            strleft = VB.Left(strfilename, strlen)
            strfilename = VB.Right(strfilename, Len(strfilename) - strlen)
            jcfarrstr = Split(strfilename, ".")
            strfilename = jcfarrstr(0)
            Dim strlpname As String

            strlpname = jcfarrstr(0)
            For i = 1 To UBound(jcfarrstr) - 1
                strfilename = strfilename & "." & jcfarrstr(i)
            Next
            strfilename = strfilename & "."
            strfilename = strleft & strfilename & "tbl"
            strlpname = strleft & strlpname & ".txt"
            ' save_tables may empty strjfilepath while writing device coordinates; the names
            ' computed above are already fixed by then.
            save_tables(strfilename)
            save_userconsolecommandsdetails(strlpname)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds strtmpuserconsolecommands from the selected lab's LabDemoConsole_Answers rows
    ''' flagged userans, then writes it to the given file. Each line is user@ followed by columns 2,
    ''' 3 and 1, so values R1, &gt; and cmd give user@R1&gt;cmd. PrintLine adds one more line break
    ''' after the text, so the file ends with an empty line; load_usertypedcommands reads this
    ''' format back.
    ''' </summary>
    Private Sub save_userconsolecommandsdetails(ByVal strfilename As String)
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader
        Dim strsavedata, strcommand, strprompt As String
        Dim intfileindex As Integer
        strtmpuserconsolecommands = ""
        cmd = New OleDb.OleDbCommand("select * from LabDemoConsole_Answers where labind=" & gintlabind & " and userans=yes", con)
        da = cmd.ExecuteReader()
        While da.Read
            strcommand = da(1)
            strsavedata = da(2)
            strsavedata = "user@" & strsavedata
            strprompt = da(3)
            strcommand = strsavedata & strprompt & strcommand
            strtmpuserconsolecommands = strtmpuserconsolecommands & strcommand & vbCrLf
        End While
        da.Close()
        intfileindex = FreeFile()
        FileOpen(intfileindex, strfilename, OpenMode.Output)
        PrintLine(intfileindex, strtmpuserconsolecommands)
        FileClose(intfileindex)


    End Sub
    ''' <summary>
    ''' Writes the committed configuration tables to a .tbl file in the section format load_tables1
    ''' reads: a &lt;table&gt; tag, then one name : value line per column and an [EOR] line after
    ''' each row. The description and the network image path go last because load_tables1 stops
    ''' reading at &lt;description&gt;. The order of the other sections does not matter to the
    ''' loader, since each section names its own table.
    ''' </summary>
    Public Sub save_tables(ByVal strFileName As String)
        Dim filenum As Integer
        filenum = FreeFile()
        FileOpen(filenum, strFileName, OpenMode.Output)
        'Save Device Names to save again (to avoid storing printer name )
        save_devnames_tofile(filenum)
        save_dev_modelinfotofile(filenum)
        save_static_routes_pmt_tofile(filenum)
        save_interface_details_pmt_tofile(filenum)
        save_from_matchconditions_pmt_tofile(filenum)
        save_to_matchconditions_pmt_tofile(filenum)
        save_then_actions_pmt_tofile(filenum)
        save_groups_pmt_tofile(filenum)
        save_neighbors_pmt_tofile(filenum)
        save_area_pmt_tofile(filenum)
        save_vlan_details_tofile(filenum)
        save_vlan_interfacedetails_tofile(filenum)
        save_stpdetails_tofile(filenum)
        save_stpinterfacedetails_tofile(filenum)
        save_vstpdetails_tofile(filenum)
        save_vstpinterfacedetails_tofile(filenum)
        save_ospf_interfaces_pmt_tofile(filenum)
        save_ospf_neighbors_pmt_tofile(filenum)
        save_poe_intdetails_tofile(filenum)
        save_poe_details_tofile(filenum)
        save_bgp_details_tofile(filenum)
        save_BGP_negdetails_tofile(filenum)
        save_mpls_details_tofile(filenum)
        save_ipv6_details_tofile(filenum)
        save_acl_details_tofile(filenum)
        save_acl_interfaceto_file(filenum)
        save_sourcenat_detailstofile(filenum)
        save_sourcenatpool_dettofile(filenum)
        save_destinationnat_detailstofile(filenum)
        save_destinationpool_tofile(filenum)
        save_staticnat_detailstofile(filenum)

        save_dhcp_detailstofile(filenum)
        save_device_coordinatesto_file(filenum)
        save_holdtime_tofile(filenum)
        save_pcipv4_tofile(filenum)
        save_dhcp_intdetailstofile(filenum)
        save_vpn_details_tofile(filenum)

        ' net_des is written as a single line, which matches load_tables1 joining the description
        ' lines without separators.
        PrintLine(filenum, "<description>")
        PrintLine(filenum, net_des)
        PrintLine(filenum, "<netpath>")
        PrintLine(filenum, ndgmpath)


        FileClose(filenum)


    End Sub

    ''' <summary>
    ''' Writes the sourcenatpool_pmt section. Like every table writer below, it opens one reader
    ''' just to learn the column count, writes the tag, then reopens the table and prints each
    ''' column as name : value with an [EOR] line after each row. The tag is printed even for an
    ''' empty table, so on reload load_tables1 still empties sourcenatpool_pmt.
    ''' </summary>
    Private Sub save_sourcenatpool_dettofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  sourcenatpool_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<sourcenatpool_pmt>")

        ' FieldCount comes from the result's schema, so xx is correct even when the Read above
        ' found no row.
        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM sourcenatpool_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                ' Values are written in their default string form. load_tables1 splits on colons,
                ' so a value with a colon of its own is cut there on reload unless its field is
                ' one of the rejoined address fields.
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes the destnat_pmt section, the committed destination NAT rules. On reload, load_tables1
    ''' restores it and load_nattables copies it into destnat_temp.
    ''' </summary>
    Private Sub save_destinationnat_detailstofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  destnat_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<destnat_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM destnat_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes destnatpool_pmt in the same record format; save_tables calls it right after the
    ''' destination NAT rules.
    ''' </summary>
    Private Sub save_destinationpool_tofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  destnatpool_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<destnatpool_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM destnatpool_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes staticnat_pmt, the last of the NAT sections; load_nattables later copies the restored
    ''' rows into staticnat_temp.
    ''' </summary>
    Private Sub save_staticnat_detailstofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  staticnat_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<staticnat_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM staticnat_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes DHCP_Details_pmt, the table that insert_update_dhcptable fills from DHCP_Details_temp
    ''' at commit time.
    ''' </summary>
    Private Sub save_dhcp_detailstofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  DHCP_Details_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<DHCP_Details_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM DHCP_Details_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")

        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes DHCP_intdetails_pmt under the tag &lt;DHCP_intDetails_pmt&gt;. The difference in
    ''' letter case still loads, because functo_retdbtablename compares names without regard to
    ''' case.
    ''' </summary>
    Private Sub save_dhcp_intdetailstofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  DHCP_intdetails_pmt", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<DHCP_intDetails_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM DHCP_intdetails_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ACLfilterinout_pmt; save_tables places it right after ACL_pmt, and the commit
    ''' routines back it up to ACLfilterinout_rol.
    ''' </summary>
    Private Sub save_acl_interfaceto_file(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ACLfilterinout_pmt", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ACLfilterinout_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ACLfilterinout_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes BGP_details_pmt. On reload it is copied into BGP_details_temp, and at commit time it
    ''' is saved to BGP_details_roll before being replaced.
    ''' </summary>
    Private Sub save_bgp_details_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM BGP_details_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<BGP_details_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM BGP_details_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes poe_details_pmt; save_tables calls it right after the interface-level PoE table.
    ''' </summary>
    Private Sub save_poe_details_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM poe_details_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<poe_details_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM poe_details_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes poe_intdetails_pmt, which load_tables1 mirrors into poe_intdetails_temp after
    ''' loading.
    ''' </summary>
    Private Sub save_poe_intdetails_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM poe_intdetails_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<poe_intdetails_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM poe_intdetails_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ospf_neighbors_pmt. The loader copies it into OSPF_neighbors_temp under a different
    ''' letter case, which Jet treats as the same table.
    ''' </summary>
    Private Sub save_ospf_neighbors_pmt_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ospf_neighbors_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes vlan_details_pmt, which delete_tableentry clears and load_tables1 copies into
    ''' vlan_details_temp.
    ''' </summary>
    Private Sub save_vlan_details_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM vlan_details_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<vlan_details_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM vlan_details_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes vlan_interfacedet_pmt; save_tables calls it right after vlan_details_pmt.
    ''' </summary>
    Private Sub save_vlan_interfacedetails_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<vlan_interfacedet_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM vlan_interfacedet_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes stp_interfacedet_pmt. Unlike the VLAN tables, load_tables1 does not copy the spanning
    ''' tree tables into their _temp twins, so only the _pmt table is refilled on reload.
    ''' </summary>
    Private Sub save_stpinterfacedetails_tofile(ByVal if1 As Integer)


        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM stp_interfacedet_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<stp_interfacedet_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM stp_interfacedet_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()


    End Sub
    ''' <summary>
    ''' Writes stp_details_pmt. At commit time this table takes the rows of stp_details_temp, which
    ''' insert_deviceinfo_tostptable seeds with one row per device.
    ''' </summary>
    Private Sub save_stpdetails_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM stp_details_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<stp_details_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM stp_details_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes vstp_details_pmt, restored on reload only into the _pmt table, as with the other
    ''' spanning tree sections.
    ''' </summary>
    Private Sub save_vstpdetails_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM vstp_details_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<vstp_details_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM vstp_details_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes vstp_interfacedet_pmt, the last of the four spanning tree sections in save_tables.
    ''' </summary>
    Private Sub save_vstpinterfacedetails_tofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM vstp_interfacedet_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<vstp_interfacedet_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM vstp_interfacedet_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ospf_interfaces_pmt, which load_tables1 copies into OSPF_interfaces_temp after
    ''' loading.
    ''' </summary>
    Private Sub save_ospf_interfaces_pmt_tofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ospf_interfaces_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes area_pmt, which load_tables1 copies into area_temp after loading.
    ''' </summary>
    Private Sub save_area_pmt_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM area_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<area_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM area_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes neighbors_pmt; save_tables calls it between the groups and area sections.
    ''' </summary>
    Private Sub save_neighbors_pmt_tofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM neighbors_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<neighbors_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM neighbors_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()


    End Sub
    ''' <summary>
    ''' Writes gropus_pmt with the tag spelled exactly like the table name, so the loader finds the
    ''' same table again.
    ''' </summary>
    Private Sub save_groups_pmt_tofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM gropus_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<gropus_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM gropus_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes then_actions_pmt, which follows the two match-condition sections in save_tables.
    ''' </summary>
    Private Sub save_then_actions_pmt_tofile(ByVal if1 As Integer)
        ' Fetching then_actions_pmt table fiels for storing

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM then_actions_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<then_actions_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM then_actions_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()
    End Sub
    ''' <summary>
    ''' Writes to_matchconditions_pmt, which load_tables1 mirrors into to_matchconditions_temp after
    ''' loading.
    ''' </summary>
    Private Sub save_to_matchconditions_pmt_tofile(ByVal if1 As Integer)

        ' Fetching to_matchconditions_pmt table fiels for storing

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM to_matchconditions_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<to_matchconditions_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM to_matchconditions_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()
    End Sub
    ''' <summary>
    ''' Writes from_matchconditions_pmt, which load_tables1 mirrors into from_matchconditions_temp
    ''' after loading.
    ''' </summary>
    Private Sub save_from_matchconditions_pmt_tofile(ByVal if1 As Integer)
        ' Fetching From_matchconditions_pmt table fiels for storing

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM from_matchconditions_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<from_matchconditions_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM from_matchconditions_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes interface_details_pmt. On reload it is copied into interface_details_temp, which
    ''' add_interfaceinfo_ipv6table and add_interfaceinfo_dhcptable read per device.
    ''' </summary>
    Private Sub save_interface_details_pmt_tofile(ByVal if1 As Integer)
        ' Fetching interface_Details_pmt table fiels for storing

        Dim cmd As New OleDb.OleDbCommand("select * from interface_details_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<interface_details_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("select * from interface_details_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()


    End Sub
    ''' <summary>
    ''' Writes static_routes_pmt, which load_tables1 mirrors into static_routes_temp after loading.
    ''' </summary>
    Private Sub save_static_routes_pmt_tofile(ByVal if1 As Integer)
        ' Fetching static_routes_pmt table fiels for storing

        Dim cmd As New OleDb.OleDbCommand("select * from static_routes_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<static_routes_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("select * from static_routes_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()


    End Sub
    ''' <summary>
    ''' Writes devmodel_info. On reload, fetchdevmodel_det rebuilds Device from these rows, reading
    ''' the host name and model from columns 1 and 2.
    ''' </summary>
    Private Sub save_dev_modelinfotofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("select * from devmodel_info", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<devmodel_info>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("select * from devmodel_info", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes dev_names first in the file; many routines here walk dev_names and take the device
    ''' number from column 0 and the name from column 1.
    ''' </summary>
    Private Sub save_devnames_tofile(ByVal if1 As Integer)
        Dim cmd As System.Data.OleDb.OleDbCommand
        ' Fetching dev_names table fields for storing

        cmd = New OleDb.OleDbCommand("SELECT * FROM dev_names ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<dev_names>")
        Dim xx As Integer = da.FieldCount
        Dim i As Integer = 0
        da.Close()
        cmd = New OleDb.OleDbCommand("SELECT * FROM dev_names ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()


    End Sub


    ''' <summary>
    ''' Writes the hostnames section. The tag is always written, but records only while gblnopenexp
    ''' is True; with the flag False, reloading the file empties hostnames and checkdevcoordinates
    ''' then sets gblnopenexp to False.
    ''' </summary>
    Private Sub save_device_coordinatesto_file(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM hostnames", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        Dim strtxt As String
        Dim xx As Integer = da.FieldCount
        da.Close()

        PrintLine(if1, "<hostnames>")

        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM hostnames", con)
        da = cmd.ExecuteReader()
        ' Write to file only if  device coordinates and icons are displayed
        If gblnopenexp Then
            While da.Read()
                For i = 0 To xx - 1
                    strtxt = da.GetName(i) & " : " & da(i)
                    PrintLine(if1, strtxt)
                Next
                PrintLine(if1, "[EOR]")

            End While
            da.Close()
            ' strjfilepath is emptied once the coordinates are written, so a later
            ' save_labcompleted exits early until strjfilepath is set again.
            strjfilepath = ""
        End If


    End Sub

    ''' <summary>
    ''' Writes interface_holdtime_pmt, which load_tables1 mirrors into interface_holdtime_temp after
    ''' loading.
    ''' </summary>
    Private Sub save_holdtime_tofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM interface_holdtime_pmt ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<interface_holdtime_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM interface_holdtime_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes pcipv4prop, a single table with no _temp/_pmt/_roll set; it takes part in no commit
    ''' and is restored directly on reload.
    ''' </summary>
    Private Sub save_pcipv4_tofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM pcipv4prop ", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<pcipv4prop>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM pcipv4prop ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes BGP_negdetails_pmt, which load_tables1 copies into BGP_negdetails_temp after loading.
    ''' </summary>
    Private Sub save_BGP_negdetails_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM BGP_negdetails_pmt ", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<BGP_negdetails_pmt>")
        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM BGP_negdetails_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes MPLS_det_pmt, which load_tables1 copies into MPLS_det_temp after loading.
    ''' </summary>
    Private Sub save_mpls_details_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  MPLS_det_pmt", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<MPLS_det_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM MPLS_det_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes IPV6_Info_pmt, which load_tables1 copies into IPV6_Info_temp after loading.
    ''' </summary>
    Private Sub save_ipv6_details_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  IPV6_Info_pmt", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<IPV6_Info_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM IPV6_Info_pmt ", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ACL_pmt, which the commit routines back up to ACL_rol and load_tables1 copies into
    ''' ACL_temp.
    ''' </summary>
    Private Sub save_acl_details_tofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ACL_pmt", con)

        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ACL_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ACL_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes sourcenat_pmt, which load_nattables copies into sourcenat_temp after a reload.
    ''' </summary>
    Private Sub save_sourcenat_detailstofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  sourcenat_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<sourcenat_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM sourcenat_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes the IKE and IPsec _pmt tables, then the three address book tables and
    ''' host_inbound_services, through nine writers. The address book and host inbound tables have
    ''' no _pmt suffix and on reload go straight back into those same tables.
    ''' </summary>
    Private Sub save_vpn_details_tofile(ByVal if1 As Integer)

        save_ikephase1_proposaldettofile(if1)
        save_ikephase1_policydettofile(if1)
        save_ikephase1_gatewaydettofile(if1)
        save_ipsecphase2_proposaldettofile(if1)
        save_ipsecphase2_policydettofile(if1)
        save_ipsecphase2_vpntunneldettofile(if1)
        save_ipsec_policybased_dettofile(if1)
        save_addressbook_dettofile(if1)
        save_hostinbound_services_tofile(if1)


    End Sub
    ''' <summary>
    ''' Writes ike_proposal_pmt, which load_vpntables copies into ike_proposal_temp after a reload.
    ''' </summary>
    Private Sub save_ikephase1_proposaldettofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ike_proposal_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ike_proposal_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ike_proposal_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ike_policy_pmt, which load_vpntables copies into ike_policy_temp after a reload.
    ''' </summary>
    Private Sub save_ikephase1_policydettofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ike_policy_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ike_policy_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ike_policy_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ike_gateway_pmt, which load_vpntables copies into ike_gateway_temp after a reload.
    ''' </summary>
    Private Sub save_ikephase1_gatewaydettofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ike_gateway_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ike_gateway_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ike_gateway_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ipsec_proposal_pmt, which load_vpntables copies into ipsec_proposal_temp after a
    ''' reload.
    ''' </summary>
    Private Sub save_ipsecphase2_proposaldettofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ipsec_proposal_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ipsec_proposal_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ipsec_proposal_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ipsec_policy_pmt, which load_vpntables copies into ipsec_policy_temp after a reload.
    ''' </summary>
    Private Sub save_ipsecphase2_policydettofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ipsec_policy_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ipsec_policy_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ipsec_policy_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ipsec_vpntunnel_pmt, which load_vpntables copies into ipsec_vpntunnel_temp after a
    ''' reload.
    ''' </summary>
    Private Sub save_ipsecphase2_vpntunneldettofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ipsec_vpntunnel_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ipsec_vpntunnel_pmt>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ipsec_vpntunnel_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes ipsec_policybasedvpn_pmt, which load_vpntables copies into ipsec_policybasedvpn_temp
    ''' after a reload.
    ''' </summary>
    Private Sub save_ipsec_policybased_dettofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  ipsec_policybasedvpn_pmt", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<ipsec_policybasedvpn_pmt>")
        Dim xx As Integer = da.FieldCount
        da.Close()

        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM ipsec_policybasedvpn_pmt", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes three sections in turn, Address_Book_Address, Address_Book and
    ''' Address_Book_AddressSet, reusing xx and the reader for each. Each section is cleared and
    ''' refilled independently on reload, and delete_vpn_tables is the only routine here that
    ''' empties these tables.
    ''' </summary>
    Private Sub save_addressbook_dettofile(ByVal if1 As Integer)

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  Address_Book_Address", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<Address_Book_Address>")
        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM Address_Book_Address", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

        ' xx is re-read for this table, because it has its own column count.
        cmd = New OleDb.OleDbCommand("SELECT * FROM  Address_Book", con)
        da = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<Address_Book>")
        xx = da.FieldCount
        da.Close()
        i = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM Address_Book", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

        cmd = New OleDb.OleDbCommand("SELECT * FROM  Address_Book_AddressSet", con)
        da = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<Address_Book_AddressSet>")
        xx = da.FieldCount
        da.Close()
        i = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM Address_Book_AddressSet", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Writes host_inbound_services, which add_interfaceinfo_hostinboundtable seeds with one row
    ''' per device and delete_vpn_tables clears.
    ''' </summary>
    Private Sub save_hostinbound_services_tofile(ByVal if1 As Integer)
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM  host_inbound_services", con)
        Dim da As OleDb.OleDbDataReader = cmd.ExecuteReader
        da.Read()
        PrintLine(if1, "<host_inbound_services>")

        Dim xx As Integer = da.FieldCount
        da.Close()
        Dim i As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT * FROM host_inbound_services", con)
        da = cmd.ExecuteReader()
        While da.Read
            Dim str As String
            For i = 0 To xx - 1
                str = da.GetName(i) & " : " & da(i)
                PrintLine(if1, str)
            Next
            PrintLine(if1, "[EOR]")
        End While
        da.Close()

    End Sub
    ''' <summary>
    ''' Returns the saved configuration file name for the current lab when the learner has attempted
    ''' it before and the file is still in user_conf; otherwise returns an empty string.
    ''' Lab_DemoExercises is read by position: column 1 is the lab name, column 4 the attempted flag and
    ''' column 7 the file name, where a null name or NA counts as none. lab_name is updated only
    ''' when the row exists.
    ''' </summary>
    Public Function functocheck_labattempted() As String
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim da As System.Data.OleDb.OleDbDataReader
        Dim strrefreshconfig, strarr() As String
        Dim strname, strtxt As String
        Dim strattempted As Boolean

        functocheck_labattempted = ""
        strtxt = ""
        cmd = New OleDb.OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, con)
        da = cmd.ExecuteReader()
        If da.HasRows Then
            da.Read()
            strattempted = da(4)
            ' A null column 7 becomes an empty string before the comparison below.
            strtxt = IIf(IsDBNull(da(7)), "", da(7))
            lab_name = da(1)
        End If
        da.Close()
        ' strattempted stays False when the lab has no row, so a missing lab also returns an empty
        ' string.
        If strattempted = True Then
            If strtxt <> "" And strtxt <> "NA" Then
                functocheck_labattempted = strtxt
                If Not check_configurationfile_exists(strtxt) Then
                    functocheck_labattempted = ""
                End If
            Else
                functocheck_labattempted = ""
            End If
        Else
            functocheck_labattempted = ""
        End If

    End Function
    ''' <summary>
    ''' Looks for the file in the user_conf folder under the program folder, where
    ''' save_labattempted_configurationfile writes the saved .jcf; the given name is used as a bare
    ''' file name and joined to that folder.
    ''' </summary>
    Private Function check_configurationfile_exists(ByVal strconfigfname As String) As Boolean

        Dim strname As String

        strname = App_path() & "\user_conf\" & strconfigfname

        If Not IO.File.Exists(strname) Then
            Return False
        Else
            Return True
        End If

    End Function

End Module
