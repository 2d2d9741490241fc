' Saves the network design to a .dgm text file and reads it back, and exports per-device
' configuration to a .jcf file. Data moves between the OleDb tables on con and text files written
' and read one value per line with the Visual Basic file functions. savenetmap and opennetmap
' share one layout: a model line, a [hostname] line with two label coordinates, then 11 lines per
' IP_Info row. A change to the field order in one must be matched in the other. The save and
' export routines both return at once unless picedit is set.
Imports System.Data.OleDb
Partial Public Class frmnetdes
    Inherits Form


    ''' <summary>
    ''' Rebuilds the hostnames and Ip_Info rows from a .dgm file, choosing what each line is by its
    ''' first character. A line starting with &lt; sets dev_no, a line starting with [ inserts a
    ''' host under that dev_no, and any other line starts an 11-line interface record inserted under
    ''' the latest hostname. Reading stops at the first &lt;line_startendpoint_inforamtion&gt; or
    ''' &lt;deviceindex&gt; marker, and any later sections are left unread here.
    ''' </summary>
    Sub opennetmap(ByVal strfilename As String)

        Dim x, y As Integer

        Dim storin, streof, mediatype, ipadd, maskadd, hostname, todevice, tointerface, prevp, media_cat As String
        Dim label_x, label_y, srno, lineno As Integer
        Dim fnos, dev_no As Integer
        Dim connected As Boolean
        ' hostname starts empty, so an interface record that comes before any [hostname] line is
        ' inserted with an empty hostname.
        hostname = ""
        fnos = FreeFile()
        FileOpen(fnos, strfilename, OpenMode.Input)

        ' streof holds the line read on the previous pass, so the marker tests see a marker on the
        ' pass after it was read.
        streof = ""
        While Not EOF(fnos)
            If streof = "<deviceindex>" Then
                FileClose(fnos)
                Exit Sub
            End If
            If streof = "<line_startendpoint_inforamtion>" Then
                FileClose(fnos)
                Exit Sub

            End If

            streof = LineInput(fnos)
            storin = streof
            ' InStr is 1-based and returns 0 when the character is absent, so a value of 1 means
            ' the line begins with that character.
            x = InStr(streof, "<", CompareMethod.Binary)
            y = InStr(streof, "[", CompareMethod.Binary)
            'comparemethod.binary case sensitive

            If x = 1 Then

                Dim popnetmodels_cmd = New OleDb.OleDbCommand("select Sno,device from devicetemplate", con)
                Dim popnetmodels_rdr = popnetmodels_cmd.ExecuteReader()
                ' Strips the first and last character, so "<SRX210>" becomes "SRX210" for the
                ' template lookup.
                prevp = Strings.Left(storin, Len(storin) - 1)
                prevp = Strings.Right(prevp, Len(prevp) - 1)
                ' Scans every template row for an exact match on the device column. If nothing
                ' matches, dev_no keeps the value from the previous model line, or 0 before the
                ' first one.
                While popnetmodels_rdr.Read
                    If popnetmodels_rdr.Item(1) = prevp Then
                        dev_no = CInt(popnetmodels_rdr.Item(0))
                        Exit While
                    End If
                End While
                popnetmodels_rdr.Close()
            ElseIf y = 1 Then
                ' "[R1]" becomes "R1". The next two lines are the label coordinates, parsed with
                ' CInt.
                hostname = Strings.Left(storin, Len(storin) - 1)
                hostname = Strings.Right(hostname, Len(hostname) - 1)
                storin = LineInput(fnos)
                label_x = CInt(storin)
                storin = LineInput(fnos)
                label_y = CInt(storin)
                ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls
                ' must follow the column list order.
                Dim ins_hostnames_cmd = New OleDb.OleDbCommand("INSERT into hostnames (hostname,xpos,ypos,devtempid) values(?, ?, ?, ?)", con)
                ins_hostnames_cmd.Parameters.AddWithValue("@hostname", hostname)
                ins_hostnames_cmd.Parameters.AddWithValue("@xpos", label_x)
                ins_hostnames_cmd.Parameters.AddWithValue("@ypos", label_y)
                ins_hostnames_cmd.Parameters.AddWithValue("@devtempid", dev_no)
                ins_hostnames_cmd.ExecuteNonQuery()
            Else
                ' Fields are read in the same order savenetmap writes them: mediatype, ipadd,
                ' maskadd, connected, todevice, tointerface, lineno, media_cat, label_x, label_y
                ' and Srno, 11 lines in all. CBool reads back the True or False that CStr wrote.
                mediatype = storin
                storin = LineInput(fnos)
                ipadd = storin
                storin = LineInput(fnos)
                maskadd = storin
                storin = LineInput(fnos)
                connected = CBool(storin)
                storin = LineInput(fnos)
                todevice = storin
                storin = LineInput(fnos)
                tointerface = storin
                storin = LineInput(fnos)
                lineno = CInt(storin)
                storin = LineInput(fnos)
                media_cat = storin
                storin = LineInput(fnos)
                label_x = CInt(storin)
                storin = LineInput(fnos)
                label_y = CInt(storin)
                storin = LineInput(fnos)

                srno = CInt(storin)
                Dim ins_ipinfo_cmd = New OleDb.OleDbCommand("INSERT into Ip_Info (mediatype,ipadd,maskadd,hostname,connected,todevice,tointerface,lineno,media_cat,label_x,label_y,Srno) values(?,?,?,?,?,?,?,?,?,?,?,?)", con)
                ins_ipinfo_cmd.Parameters.AddWithValue("@mediatype", mediatype)
                ins_ipinfo_cmd.Parameters.AddWithValue("@ipadd", ipadd)
                ins_ipinfo_cmd.Parameters.AddWithValue("@maskadd", maskadd)
                ' hostname is the last bracketed name read, which ties this interface row to its
                ' host.
                ins_ipinfo_cmd.Parameters.AddWithValue("@hostname", hostname)
                ins_ipinfo_cmd.Parameters.AddWithValue("@connected", connected)
                ins_ipinfo_cmd.Parameters.AddWithValue("@todevice", todevice)
                ins_ipinfo_cmd.Parameters.AddWithValue("@tointerface", tointerface)
                ins_ipinfo_cmd.Parameters.AddWithValue("@lineno", lineno)
                ins_ipinfo_cmd.Parameters.AddWithValue("@media_cat", media_cat)
                ins_ipinfo_cmd.Parameters.AddWithValue("@label_x", label_x)
                ins_ipinfo_cmd.Parameters.AddWithValue("@label_y", label_y)
                ins_ipinfo_cmd.Parameters.AddWithValue("@Srno", srno)
                ins_ipinfo_cmd.ExecuteNonQuery()
            End If


        End While
        'comparemethod.Textcompare is non-case sensitive


        FileClose(fnos)

    End Sub
    Private Sub cmdsaveconf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdsaveconf.Click
        procto_saveconftofile()
    End Sub
    Private Sub mnusaveconfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnusaveconfig.Click
        procto_saveconftofile()

    End Sub
    ''' <summary>
    ''' Asks for a .dgm name under user_conf and calls savenetmap only when the dialog returns OK.
    ''' It then refreshes cntdev and cntline from IP_Info. mnusave_file and both counters are set
    ''' after the dialog whether or not a file was written.
    ''' </summary>
    Private Sub procto_saveconftofile()
        Dim strsavefname As String = ""

        If Not picedit Then
            MsgBox("No Network has been designed to save", MsgBoxStyle.Critical)
            Return

        End If

        Dim countcommand As OleDb.OleDbCommand
        Dim countreader As OleDb.OleDbDataReader

        Dim sfdlg As New SaveFileDialog()


        sfdlg.Title = "Save Network As"
        sfdlg.Filter = "netmap(*.dgm)|*.dgm"
        sfdlg.FilterIndex = 1
        sfdlg.InitialDirectory = App_path() & "\user_conf\"


        sfdlg.Title = "Save Network as"

        If sfdlg.ShowDialog() = DialogResult.OK Then
            strsavefname = sfdlg.FileName

            strsavefname = sfdlg.FileName

            savenetmap(strsavefname)


        End If

        mnusave_file = True

        ' count(*) always returns one row, even on an empty table, so cntdev becomes 0 in that
        ' case.
        countcommand = New OleDb.OleDbCommand("select count(*) from IP_Info", con)
        countreader = countcommand.ExecuteReader()

        If countreader.HasRows Then
            countreader.Read()
            cntdev = CInt(countreader.Item(0))

        End If
        countreader.Close()


        ' count(lineno) skips nulls and the where clause drops zeros, so lineno values 0, 3 and 3
        ' give cntline = 2.
        countcommand = New OleDb.OleDbCommand("select count(lineno) from IP_Info where lineno<>0", con)
        countreader = countcommand.ExecuteReader()

        If countreader.HasRows Then
            countreader.Read()
            cntline = CInt(countreader.Item(0))

        End If
        countreader.Close()


    End Sub
    ''' <summary>
    ''' Writes the design in the layout its readers take: opennetmap reads each device (model in
    ''' angle brackets, [hostname], x, y, then 11 lines per IP_Info row), line_startendx_fromfile the
    ''' line end rows (one value a line, then EOR), paintpic the device counters, the description
    ''' and, last of all, the connector lines.
    ''' </summary>
    Private Sub savenetmap(ByVal strfilename As String)
        ' FreeFile returns an unused file number, and OpenMode.Output replaces any existing file
        ' of that name.
        Dim fnos As Integer = FreeFile()
        Dim cmd As OleDbCommand
        Dim dr, drint As OleDbDataReader
        FileOpen(fnos, strfilename, OpenMode.Output)
        ' The inner join keeps only hosts whose devtempid matches a template Sno, so a host
        ' without a template is left out of the file.
        cmd = New OleDbCommand("SELECT devicetemplate.device, hostnames.hostname, hostnames.xpos, hostnames.ypos FROM devicetemplate INNER JOIN hostnames ON devicetemplate.Sno = hostnames.devtempid", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            PrintLine(fnos, "<" & dr(0) & ">")
            PrintLine(fnos, "[" & dr(1) & "]")
            PrintLine(fnos, CStr(dr(2)))
            PrintLine(fnos, CStr(dr(3)))
            ' The select order of these columns is exactly the order opennetmap reads them. The
            ' single parameter is bound by position to the current row's hostname.
            cmd = New OleDbCommand("select mediatype,ipadd,maskadd,connected,todevice,tointerface,lineno,media_cat,label_x,label_y,Srno from IP_Info where hostname = ?", con)
            cmd.Parameters.AddWithValue("?", dr(1))
            drint = cmd.ExecuteReader()
            While drint.Read()
                For i As Integer = 0 To drint.FieldCount - 1
                    PrintLine(fnos, CStr(drint(i)))
                Next
            End While
            drint.Close()
        End While
        dr.Close()
        ' This marker is where opennetmap stops. After it, each linestart_endx row is written one
        ' column per line and closed by EOR.
        PrintLine(fnos, "<line_startendpoint_inforamtion>")
        cmd = New OleDbCommand("select * from linestart_endx", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            For i As Integer = 0 To dr.FieldCount - 1
                PrintLine(fnos, CStr(dr(i)))
            Next
            PrintLine(fnos, "EOR")
        End While
        dr.Close()
        ' r, s and p are written as three lines right after the marker.
        PrintLine(fnos, "<deviceindex>")
        PrintLine(fnos, CStr(r))
        PrintLine(fnos, CStr(s))
        PrintLine(fnos, CStr(p))
        save_network_destofile(fnos)
        ' Each connector takes five lines in the order X1, X2, Y1, Y2, then the colour name. That
        ' is written for Line1 entries 0 through ln - 1.
        PrintLine(fnos, "<connectors>")
        For i As Integer = 0 To ln - 1
            PrintLine(fnos, CStr(Line1(i).X1))
            PrintLine(fnos, CStr(Line1(i).X2))
            PrintLine(fnos, CStr(Line1(i).Y1))
            PrintLine(fnos, CStr(Line1(i).Y2))
            PrintLine(fnos, Line1(i).BorderColor.Name)
        Next
        FileClose(fnos)
    End Sub
    Private Sub cmdexpconf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdexpconf.Click
        procto_exportconf()
    End Sub
    Private Sub mnuexportconf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuexportconf.Click
        procto_exportconf()
    End Sub
    ''' <summary>
    ''' Needs picedit set and a True result from procto_savelabtitandlabdes before offering a .jcf
    ''' name under exp_conf. A cancelled dialog writes nothing. fetch_hostnames runs before
    ''' savedevmodeldet_tofile, which reads host_name and dev_modelname. Savetbltofile runs last and
    ''' writes to its own derived file name.
    ''' </summary>
    Private Sub procto_exportconf()
        Dim strsavefname As String

        Dim sfdlg As New SaveFileDialog()
        If Not picedit Then

            MsgBox("No Network has been designed to export", MsgBoxStyle.Critical)
            Return
        End If


        If Not procto_savelabtitandlabdes() Then Return

        sfdlg.Title = "Export As"
        sfdlg.Filter = "jconfig(*.jcf)|*.jcf"
        sfdlg.FilterIndex = 1
        sfdlg.InitialDirectory = App_path() & "\exp_conf\"

        If sfdlg.ShowDialog() = DialogResult.OK Then
            strsavefname = sfdlg.FileName


            Call fetch_hostnames()
            Call savedevmodeldet_tofile(strsavefname)
            Call savethenetdgm(strsavefname)
            Call Savetbltofile(strsavefname)
        End If
    End Sub
    ''' <summary>
    ''' Writes one nested Begin/End block per device to the export file. Models in the listed set
    ''' get a router-style layout and every other model gets a switch-style one. Each layout builds
    ''' one interface section per Ip_Info row of that host. Each level of nesting adds 5 spaces of
    ''' indent, and each Begin written here is closed by an End in the same block.
    ''' </summary>
    Private Sub savedevmodeldet_tofile(ByVal strfname As String)


        Dim strin, intcommand1, intcommand2 As String
        Dim sipspace As String = ""
        Dim intcmd1 As OleDb.OleDbCommand


        Dim intrdr1 As OleDb.OleDbDataReader

        Dim strtname As String
        Dim cnttmp As Integer

        Dim intfno As Integer = FreeFile()

        Dim intnam() As String




        ' OpenMode.Output truncates the chosen file, so this routine starts the export file from
        ' empty.
        FileOpen(intfno, strfname, OpenMode.Output)

        ' The loop ends one short of UBound, so the last slot of dev_modelname is never visited.
        ' For example, UBound 3 visits 0, 1 and 2.
        cnttmp = UBound(dev_modelname) - 1
        For kl = 0 To cnttmp
            ' Each model name is compared for exact string equality against these 14 names.
            If dev_modelname(kl) = "J2320" Or dev_modelname(kl) = "J2350" Or dev_modelname(kl) = "J4350" Or dev_modelname(kl) = "J6350" Or dev_modelname(kl) = "PC" Or dev_modelname(kl) = "M7i" Or dev_modelname(kl) = "M10i" Or dev_modelname(kl) = "SRX100" Or dev_modelname(kl) = "SRX110" Or dev_modelname(kl) = "SRX210" Or dev_modelname(kl) = "SRX220" Or dev_modelname(kl) = "SRX240" Or dev_modelname(kl) = "SRX550" Or dev_modelname(kl) = "SRX650" Then

                strtname = "Begin " & host_name(kl)
                PrintLine(intfno, strtname)
                strtname = Space(5) & "Begin system"
                PrintLine(intfno, strtname)
                strtname = Space(10) & "backup-router = unassigned"
                PrintLine(intfno, strtname)

                strtname = Space(10) & "hostname = " & host_name(kl)
                PrintLine(intfno, strtname)

                strtname = Space(10) & "domain-name = unassigned"
                PrintLine(intfno, strtname)

                strtname = Space(10) & "name-server = unassigned"
                PrintLine(intfno, strtname)


                ' vbCrLf inside the string lets one PrintLine emit several indented lines.
                strtname = Space(10) & "Begin root-authentication" & vbCrLf & Space(15) & "encrypted-password = unassigned"

                PrintLine(intfno, strtname)

                strtname = Space(10) & "End" & vbCrLf & Space(5) & "End"
                PrintLine(intfno, strtname)


                strtname = Space(5) & "Begin interfaces" & vbCrLf & Space(10) & "Begin fxp0" & vbCrLf & Space(15) & "speed = unassigned" & vbCrLf & Space(15) & "Begin unit 0" & vbCrLf & Space(20) & "Begin family inet" & vbCrLf & Space(25) & "address = unassigned" & vbCrLf & Space(20) & "End" & vbCrLf & Space(15) & "End" & vbCrLf & Space(10) & "End"
                PrintLine(intfno, strtname)


                ' Item(0) and Item(1) are the first two columns in the table's own order of
                ' Ip_Info. The code uses them as the interface name and the address.
                intcmd1 = New OleDb.OleDbCommand("select * from Ip_Info where hostname=?", con)
                ' If(...) passes an empty string when the host_name slot is Nothing.
                intcmd1.Parameters.AddWithValue("@hostname", If(host_name(kl), ""))
                intrdr1 = intcmd1.ExecuteReader()
                While intrdr1.Read
                    intcommand1 = intrdr1.Item(0)
                    intcommand2 = intrdr1.Item(1)

                    ' With a limit of -1, Split keeps every piece, so UBound > 0 means the name
                    ' has at least one dash. For example, "ge-0/0/0" gives the prefix "ge", which
                    ' becomes "GigabitEthernet" and produces a "Begin GigabitEthernet-options"
                    ' section. An unlisted prefix is used as it is after Trim.
                    intnam = Split(intcommand1, "-", -1, CompareMethod.Binary)

                    If UBound(intnam) > 0 Then
                        sipspace = Trim(intnam(0))

                        If sipspace = "ge" Then
                            sipspace = "GigabitEthernet"
                        ElseIf sipspace = "fe" Then
                            sipspace = "FastEthernet"
                        ElseIf sipspace = "se" Then
                            sipspace = "serial"
                        ElseIf sipspace = "so" Then
                            sipspace = "sonet"
                        ElseIf sipspace = "t1" Then
                            sipspace = "t1"
                        ElseIf sipspace = "e1" Then
                            sipspace = "e1"
                        ElseIf sipspace = "t3" Then
                            sipspace = "t3"
                        End If

                    Else
                        ' Without a dash, only "Ethernet0" sets sipspace. Any other name keeps
                        ' sipspace from an earlier row or device, or the empty string if none,
                        ' because sipspace is declared outside both loops.
                        If intcommand1 = "Ethernet0" Then
                            sipspace = "Ethernet"

                        End If
                    End If
                    ' In this branch the address text UA is written as unassigned. The switch
                    ' branch does the same for NA instead.
                    If intcommand2 = "UA" Then


                        intcommand2 = "unassigned"
                    End If

                    ' All settings in the interface block are the placeholder unassigned except
                    ' three: the interface name, the options section name and the address.
                    strin = "          Begin " & intcommand1 & vbCrLf & Space(15) & "keepalive_status = enable" & vbCrLf & Space(15) & "interface_status = enable" & vbCrLf & Space(15) & "description = unassigned" & vbCrLf & Space(15) & "encapsulation = unassigned" & vbCrLf & Space(15) & "speed = unassigned" & vbCrLf & Space(15) & "hold-time = up unassigned, down unassigned" & vbCrLf & Space(15) & "Begin " & sipspace & "-options" & vbCrLf & Space(20) & "clock-rate = unassigned" & vbCrLf & Space(15) & "End" & vbCrLf & Space(15) & "Begin unit 0" & vbCrLf & Space(20) & "bandwidth = unassigned" & vbCrLf & Space(20) & ("Begin family inet") & vbCrLf & Space(25) & "address = " & intcommand2 & vbCrLf & Space(20) & "End" & vbCrLf & Space(15) & "End" & vbCrLf & Space(10) & "End"

                    PrintLine(intfno, strin)

                End While
                intrdr1.Close()

                ' Closes the interfaces section, then writes an empty policy-options section and
                ' the device's outer End.
                strin = Space(5) & "End"
                PrintLine(intfno, strin)

                strin = Space(5) & "Begin policy-options" & vbCrLf & Space(5) & "End" & vbCrLf & "End"
                PrintLine(intfno, strin)
            Else

                ' The switch-style layout has a shorter system section, with no backup-router,
                ' domain or root-authentication lines.
                strtname = "Begin " & host_name(kl)
                PrintLine(intfno, strtname)
                strtname = Space(5) & "Begin system"
                PrintLine(intfno, strtname)
                strtname = Space(10) & "hostname = " & host_name(kl)
                PrintLine(intfno, strtname)
                strtname = Space(5) & "End"
                PrintLine(intfno, strtname)
                strtname = Space(5) & "Begin interfaces"
                PrintLine(intfno, strtname)
                'fetch interface dets

                intcmd1 = New OleDb.OleDbCommand("select * from Ip_Info where hostname=?", con)
                intcmd1.Parameters.AddWithValue("@hostname", If(host_name(kl), ""))
                intrdr1 = intcmd1.ExecuteReader()
                While intrdr1.Read
                    intcommand1 = intrdr1.Item(0)
                    intcommand2 = intrdr1.Item(1)

                    If intcommand2 = "NA" Then


                        intcommand2 = "unassigned"
                    End If

                    ' Each switch interface block has both a family inet section and an
                    ' ethernet-switching section with vlan members, all as placeholders apart from
                    ' the name and address.
                    strin = "          Begin " & intcommand1 & vbCrLf & Space(15) & "int_status = enable" & vbCrLf & Space(15) & "description = unassigned" & vbCrLf & Space(15) & "Begin ether-options" & vbCrLf & Space(20) & "link-mode = unassigned" & vbCrLf & Space(20) & "speed=unassigned" & vbCrLf & Space(15) & "End" & vbCrLf & Space(15) & "Begin unit 0" & vbCrLf & Space(20) & "bandwidth = unassigned" & vbCrLf & Space(20) & "description=unassigned" & vbCrLf & Space(20) & "int_status=enable" & vbCrLf & Space(20) & "vlan_id=unassigned" & vbCrLf & Space(20) & ("Begin family inet") & vbCrLf & Space(25) & "address = " & intcommand2 & vbCrLf & Space(20) & "End" & vbCrLf & Space(20) & "Begin family ethernet-switching" & vbCrLf & Space(25) & "native-vlan-id = unassigned" & vbCrLf & Space(25) & "port-mode = unassigned" & vbCrLf & Space(25) & "Begin vlan" & vbCrLf & Space(30) & "members = unassigned" & vbCrLf & Space(25) & "End" & vbCrLf & Space(20) & "End" & vbCrLf & Space(15) & "End" & vbCrLf & Space(10) & "End"

                    PrintLine(intfno, strin)

                End While
                intrdr1.Close()


                ' The fixed vlan and me0 sections follow the per-row interfaces, each with an
                ' unassigned address. Then the interfaces section and the device block are closed.
                strin = Space(10) & "Begin vlan" & vbCrLf & Space(15) & "Begin unit 0" & vbCrLf & Space(20) & "Begin family inet" & vbCrLf & Space(25) & "address = unassigned" & vbCrLf & Space(20) & "End" & vbCrLf & Space(15) & "End" & vbCrLf & Space(10) & "End"

                PrintLine(intfno, strin)
                strin = Space(10) & "Begin me0" & vbCrLf & Space(15) & "Begin unit 0" & vbCrLf & Space(20) & "Begin family inet" & vbCrLf & Space(25) & "address = unassigned" & vbCrLf & Space(20) & "End" & vbCrLf & Space(15) & "End" & vbCrLf & Space(10) & "End"

                PrintLine(intfno, strin)

                strin = Space(5) & "End"
                PrintLine(intfno, strin)
                strin = "End"
                PrintLine(intfno, strin)

            End If

        Next kl


        FileClose(intfno)
    End Sub
    ''' <summary>
    ''' Writes the table dump file, named by functoret_filename from the chosen export name; an
    ''' empty name writes nothing. procto_insertdevnamestable runs before any dump. Then each
    ''' routine appends its own tagged section through the same open file number, in the fixed order
    ''' below, ending with device coordinates and the network description.
    ''' </summary>
    Private Sub Savetbltofile(ByVal sfname As String)
        Dim nfilename As String = ""

        If sfname <> "" Then
            nfilename = functoret_filename(sfname)


            Dim if1 As Integer = FreeFile()
            FileOpen(if1, nfilename, OpenMode.Output)

            Call procto_insertdevnamestable()
            save_devnamedet_file(if1)
            save_devmodelinfo_tofile(if1)
            save_staticroutespmt_tofile(if1)
            save_interfacedetpmt_tofile(if1)
            save_matchcondpmt_tofile(if1)
            save_to_matchconditions_pmt_tofile(if1)
            save_then_actions_pmt_tofile(if1)
            save_groups_pmt_tofile(if1)
            save_neighbors_pmt_tofile(if1)
            save_area_pmt_tofile(if1)
            save_ospf_interfaces_pmt_tofile(if1)
            save_ospf_neighbors_pmt_tofile(if1)
            save_switchmacadd_tofile(if1)
            save_intpoedetails_tofile(if1)
            save_poedetails_tofile(if1)
            save_devcoordinates_tofile(if1)
            save_network_destofile(if1)


            FileClose(if1)

        End If

    End Sub
    ''' <summary>
    ''' Writes a &lt;dev_names&gt; tag, then for each row one "column : value" line per column in
    ''' reader order, followed by [EOR]. For example, a two-column row produces three lines.
    ''' FieldCount is read once, because every row of the reader has the same columns.
    ''' </summary>
    Private Sub save_devnamedet_file(ByVal if1 As Integer)
        Dim dev_names_cmd = New OleDb.OleDbCommand("SELECT * FROM dev_names ", con)
        Dim dev_names_rdr = dev_names_cmd.ExecuteReader()

        PrintLine(if1, "<dev_names>")
        Dim rawstr As String
        Dim cntfields = dev_names_rdr.FieldCount
        Dim i As Integer = 0
        While dev_names_rdr.Read


            For i = 0 To cntfields - 1
                rawstr = dev_names_rdr.GetName(i) & " : " & dev_names_rdr(i)

                PrintLine(if1, rawstr)
            Next

            PrintLine(if1, "[EOR]")
        End While

        dev_names_rdr.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds devmodel_info from the current design and then dumps it. All its rows are deleted,
    ''' and one row is inserted per host, pairing the host's template model with its dev_num from
    ''' dev_names. Clearing first keeps repeated exports from adding duplicate rows.
    ''' </summary>
    Private Sub save_devmodelinfo_tofile(ByVal if1 As Integer)
        'Step 1 
        Dim dev_names_cmd8 = New OleDb.OleDbCommand("SELECT devicetemplate.device, hostnames.hostname FROM devicetemplate INNER JOIN hostnames ON devicetemplate.Sno = hostnames.devtempid", con)
        Dim dev_names_rdr8 = dev_names_cmd8.ExecuteReader()

        'Delete the entire content of the devmodel_info table
        dev_names_cmd8 = New OleDb.OleDbCommand("delete * from devmodel_info", con)
        dev_names_cmd8.ExecuteNonQuery()

        Dim rawstr As String
        Dim j As Integer
        Dim rdr3 As OleDb.OleDbDataReader
        While dev_names_rdr8.Read
            dev_names_cmd8 = New OleDb.OleDbCommand("select dev_num from dev_names where dev_name=?", con)
            dev_names_cmd8.Parameters.AddWithValue("@dev_name", dev_names_rdr8.Item(1))
            rdr3 = dev_names_cmd8.ExecuteReader()
            ' Each hostname is expected to have a dev_names row. When the lookup returns no row,
            ' reading rdr3(0) raises an error and the export stops here.
            rdr3.Read()
            j = CInt(rdr3(0))
            rdr3.Close()
            ' devmodel_id receives the dev_num, dev_name the hostname and devmodel_name the
            ' template's device name.
            dev_names_cmd8 = New OleDb.OleDbCommand("insert into devmodel_info (devmodel_id,dev_name,devmodel_name) values (?,?,?)", con)
            dev_names_cmd8.Parameters.AddWithValue("@devmodel_id", j)
            dev_names_cmd8.Parameters.AddWithValue("@dev_name", dev_names_rdr8(1))
            dev_names_cmd8.Parameters.AddWithValue("@devmodel_name", dev_names_rdr8(0))
            dev_names_cmd8.ExecuteNonQuery()

        End While
        dev_names_rdr8.Close()

        ' The rebuilt table is written in the same tag, "column : value" and [EOR] format as
        ' dev_names.
        dev_names_cmd8 = New OleDb.OleDbCommand("select * from devmodel_info", con)
        dev_names_rdr8 = dev_names_cmd8.ExecuteReader()

        PrintLine(if1, "<devmodel_info>")
        Dim cntfields = dev_names_rdr8.FieldCount

        Dim i As Integer = 0
        While dev_names_rdr8.Read


            For i = 0 To cntfields - 1
                rawstr = dev_names_rdr8.GetName(i) & " : " & dev_names_rdr8(i)

                PrintLine(if1, rawstr)
            Next

            PrintLine(if1, "[EOR]")
        End While

        dev_names_rdr8.Close()
    End Sub
    ''' <summary>
    ''' Dumps static_routes_pmt in the same tag, "column : value" and [EOR] format as the other
    ''' sections, so a reader can split records on [EOR].
    ''' </summary>
    Private Sub save_staticroutespmt_tofile(ByVal if1 As Integer)
        Dim static_routes_pmt_cmd = New OleDb.OleDbCommand("SELECT * FROM static_routes_pmt ", con)
        Dim sr_rdr = static_routes_pmt_cmd.ExecuteReader()

        PrintLine(if1, "<static_routes_pmt>")
        Dim cntfields = sr_rdr.FieldCount
        Dim i As Integer = 0
        While sr_rdr.Read

            Dim strtemp As String
            For i = 0 To cntfields - 1
                strtemp = sr_rdr.GetName(i) & " : " & sr_rdr(i)

                PrintLine(if1, strtemp)
            Next

            PrintLine(if1, "[EOR]")
        End While

        sr_rdr.Close()
    End Sub



End Class
