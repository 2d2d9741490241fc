' Supports a simulated router console form: it copies a default configuration file into three
' working copies, restores the saved window bounds, plays back ping and telnet output in the
' console box on timer ticks, and builds the text of show commands from an OleDb database reached
' through the shared connection con. Most database routines first turn the current device name in
' system_device into a dev_num through dev_names, then query per-interface tables by that number.
' Configuration commands write interface flags into MPLS_det_temp, while the show routines read
' the _pmt tables. The timer handlers share cmd_status, tel_dot_num and the display flags with the
' code that starts a ping or telnet.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

    ''' <summary>
    ''' Overwrites the permanent and both temporary configuration files with a line-by-line copy of
    ''' the default file. Each FreeFile call comes after the previous FileOpen, so the four handles
    ''' get distinct numbers.
    ''' </summary>
    Private Sub procto_copydeftotempandpermanent()
        Dim input As Integer
        input = FreeFile()
        FileOpen(input, App_path() & "\jconfig_def.jcf", OpenMode.Input)

        Dim output As Integer

        output = FreeFile()
        FileOpen(output, App_path() & "\jconfig_pmt.jcf", OpenMode.Output)

        Dim output2 As Integer

        output2 = FreeFile()
        FileOpen(output2, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)

        Dim output3 As Integer

        output3 = FreeFile()
        FileOpen(output3, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        Dim tmpstr As String

        ' The same line goes to all three outputs, so the copies end up identical to the default
        ' file.
        Do Until EOF(input)
            tmpstr = LineInput(input)
            PrintLine(output, tmpstr)
            PrintLine(output2, tmpstr)
            PrintLine(output3, tmpstr)

        Loop

        FileClose(input)
        FileClose(output)
        FileClose(output2)
        FileClose(output3)
    End Sub
    ''' <summary>
    ''' Reads the form's saved bounds and maximized marker from the per-user settings store and
    ''' applies them. Max = 2 maximizes, Max = 1 keeps the designer size and position, and any other
    ''' number applies the saved Left, Top, Width and Height.
    ''' </summary>
    Private Sub procto_restoreformsettings()
        Dim tmp_strleft As String
        Dim tmp_strtop As String
        Dim tmp_strwidth As String
        Dim tmp_strheight As String
        Dim tmp_strmaximized As String

        'Gets values from the default Registry file and
        'checks if the Form was previously Maximized (Max=2)
        tmp_strleft = GetSetting("Juniper", "frmRoutsim", "Left", "")
        tmp_strtop = GetSetting("Juniper", "frmRoutsim", "Top", "")
        tmp_strwidth = GetSetting("Juniper", "frmRoutsim", "Width", "")
        tmp_strheight = GetSetting("Juniper", "frmRoutsim", "Height", "")
        tmp_strmaximized = GetSetting("Juniper", "frmRoutsim", "Max", "")

        'The form is being loaded for the first time and
        'no values have yet been assigned.  
        'By returning at this point, the form will be shown
        'with its default size and position.
        If tmp_strmaximized = "" Then Return

        ' CDbl compares numerically, so a stored "2" or "2.0" both select the maximized case.
        If CDbl(tmp_strmaximized) = 2 Then

            Me.WindowState = FormWindowState.Maximized
            Exit Sub
        ElseIf CDbl(tmp_strmaximized) = 1 Then

            Exit Sub

        Else

            ' Saved bounds are applied only if at least one of the four values is present.
            If tmp_strleft = "" And _
                tmp_strtop = "" And _
                tmp_strwidth = "" And _
                tmp_strheight = "" Then Exit Sub


            'The Form should be shown with its Left property set to
            'the saved Left, its Top property set to the saved Top, etc.
            Me.Left = CInt(tmp_strleft)
            Me.Top = CInt(tmp_strtop)
            Me.Width = CInt(tmp_strwidth)
            Me.Height = CInt(tmp_strheight)

        End If

    End Sub



    ''' <summary>
    ''' Shows the current time on a 24-hour clock, for example 14:05:09.
    ''' </summary>
    Private Sub tmrTimeDisplay_Tick(sender As Object, e As EventArgs) Handles tmrTimeDisplay.Tick
        'code to display current time

        lbltime.Text = Now.ToString("HH:mm:ss")
    End Sub
    ''' <summary>
    ''' Plays back ping or telnet output one step per tick. Ping mode writes a single reply line
    ''' while tel_dot_num is 1, then on the next tick stops the timer, re-enables the toolbar
    ''' buttons and shows the prompt. Telnet mode writes one dot per tick until tel_dot_max dots are
    ''' shown, then marks the session open and prints the connected message.
    ''' </summary>
    Private Sub tmrPingDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPingDisplay.Tick


        'code to display part by part of the result of the ping.



        If ping_res_display = True Then

            If tel_dot_num = 1 Then

                cmd_status = "64 bytes from " & des_ip & " :  icmp_seq=0 ttl=253 time=1.028 ms"

                ' Lowering the counter to 0 makes the next tick take the finishing branch.
                tel_dot_num = tel_dot_num - 1

            Else
                tmrPingDisplay.Enabled = False
                cmdsaveconf.Enabled = True
                cmdloadconfig.Enabled = True
                cmdnetwdgm.Enabled = True
                cmdlabmanual.Enabled = True

                tmrPingDisplay.Enabled = False
                ping_res_display = False
                cmd_status = ""
                des_ip = ""
                ' The prompt assigned here is appended below on its own line, then cmd_status is
                ' cleared.
                cmd_status = cli_prompt

            End If


        ElseIf telnet_res_display = True Then
            ' With tel_dot_max = 3 and a start of 0, three ticks print "...", and the fourth
            ' prints the connected message.
            If tel_dot_num < tel_dot_max Then

                cmd_status = "."
                tel_dot_num = tel_dot_num + 1
            Else

                telnet_session = True
                tmrPingDisplay.Enabled = False
                cmd_status = "Connected to " & user_device & "." & vbCrLf & cli_prompt
                telnet_res_display = False

            End If

        End If
        ' The whole console text is selected and read, then selected again and replaced with that
        ' text plus the new output. This appends at the end of the box.
        txtconsole.SelectionStart = 0

        txtconsole.SelectionLength = Len(txtconsole.Text)
        Dim temptext As String

        temptext = txtconsole.SelectedText
        txtconsole.SelectionStart = 0

        txtconsole.SelectionLength = Len(txtconsole.Text)

        ' Telnet dots are appended with no line break so they form one row. cmd_status is left as
        ' "." here, while every other output starts a new line and is cleared once written.
        If telnet_res_display = True Then

            txtconsole.SelectedText = temptext & cmd_status
        Else

            txtconsole.SelectedText = temptext & vbCrLf & cmd_status
            cmd_status = ""

        End If


    End Sub

    ''' <summary>
    ''' Owner-draws tooltips: the tip's BackColor fills the bounds, and the text is drawn with the
    ''' form's Font in the tip's ForeColor, followed by the standard border.
    ''' </summary>
    Private Sub ToolTip1_Draw(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs) Handles ToolTip1.Draw

        Dim tip As ToolTip = CType(sender, ToolTip)

        Using bkgrd As Brush = New SolidBrush(tip.BackColor)
            e.Graphics.FillRectangle(bkgrd, e.Bounds)
        End Using

        Using frgrd As Brush = New SolidBrush(tip.ForeColor)

            Using sf As StringFormat = New StringFormat()
                e.Graphics.DrawString(e.ToolTipText, Me.Font, frgrd, e.Bounds, sf)
                e.DrawBorder()

            End Using

        End Using

    End Sub
    ''' <summary>
    ''' Builds the static-route listing from every row of static_routes_pmt. Column 0 is the
    ''' destination, column 1 the prefix or mask, and column 2 the next hop. Returns an empty string
    ''' when the table has no rows, so callers can tell there is nothing to show.
    ''' </summary>
    Private Function functo_retstaticroute_det() As String
        Dim strshowstaticentries As String

        Dim count As Integer
        strshowstaticentries = ""


        Dim tmpcomm As OleDbCommand
        Dim tmpreader As OleDbDataReader
        tmpcomm = New OleDbCommand("select * from static_routes_pmt", con)
        tmpreader = tmpcomm.ExecuteReader


        Dim strdestadd As String
        Dim strdestnmask As String
        Dim strnexthop As String
        Dim tmpintname As String
        While tmpreader.Read

            strdestadd = tmpreader(0)
            strdestnmask = tmpreader(1)
            strdestnmask = destntion_prefix_calculation(strdestnmask)
            strnexthop = tmpreader(2)
            tmpintname = fetch_interfacenameof_nexthop(strnexthop)
            ' fetch_interfacenameof_nexthop returns Nothing when no interface owns the next-hop
            ' address. Nothing compares equal to "" in Visual Basic, so the row then shows NA.
            If tmpintname = "" Then
                tmpintname = "NA"

            End If
            strshowstaticentries = strshowstaticentries & strdestadd & Space(45 - Len(strdestadd)) & strdestnmask & Space(18 - Len(strdestnmask)) & strnexthop & Space(45 - Len(strnexthop)) & "static  " & tmpintname & vbCrLf
            count = count + 1
        End While
        tmpreader.Close()
        If count <> 0 Then
            functo_retstaticroute_det = "Number of Routing entries listed on this " & system_device & " device: " & CStr(count) & vbCrLf & "Destination" & Space(34) & "Subnet Mask       Next Hop" & Space(37) & "Type    Interface" & vbCrLf & strshowstaticentries
        Else

            functo_retstaticroute_det = ""
        End If

    End Function
    ''' <summary>
    ''' Returns the name of the interface in interface_details_pmt whose IP equals the given next
    ''' hop, using the first matching row. If there is no match, the function result is never
    ''' assigned and stays Nothing.
    ''' </summary>
    Private Function fetch_interfacenameof_nexthop(ByVal strtmpnexthop As String) As String
        Dim tmpcomm1 As OleDbCommand
        Dim tmpreader1 As OleDbDataReader
        tmpcomm1 = New OleDbCommand("select interface_name from interface_details_pmt where interface_ip=?", con)
        tmpcomm1.Parameters.AddWithValue("?", If(strtmpnexthop, ""))
        tmpreader1 = tmpcomm1.ExecuteReader
        If tmpreader1.HasRows Then
            Dim tmpintname As String
            tmpreader1.Read()
            tmpintname = tmpreader1(0)
            fetch_interfacenameof_nexthop = tmpintname
        End If
        tmpreader1.Close()
    End Function
    Private Function destntion_prefix_calculation(ByVal strtmpdesmask As String) As String
        If strtmpdesmask = "24" Then
            strtmpdesmask = "255.255.255.0"
        ElseIf strtmpdesmask = "25" Then
            strtmpdesmask = "255.255.255.128"
        ElseIf strtmpdesmask = "26" Then
            strtmpdesmask = "255.255.255.192"
        ElseIf strtmpdesmask = "27" Then
            strtmpdesmask = "255.255.255.224"
        ElseIf strtmpdesmask = "28" Then
            strtmpdesmask = "255.255.255.240"
        ElseIf strtmpdesmask = "29" Then
            strtmpdesmask = "255.255.255.248"
        ElseIf strtmpdesmask = "30" Then
            strtmpdesmask = "255.255.255.252"
        ElseIf strtmpdesmask = "31" Then
            strtmpdesmask = "255.255.255.254"
        ElseIf strtmpdesmask = "32" Then
            strtmpdesmask = "255.255.255.255"
        Else
            strtmpdesmask = strtmpdesmask
        End If
        destntion_prefix_calculation = strtmpdesmask
    End Function
    ''' <summary>
    ''' Records an MPLS-related setting for one interface, or for all interfaces of the current
    ''' device, in MPLS_det_temp. Each interface is an upsert: an insert that sets only the flag
    ''' column being configured, or an update of that flag on the existing row. The command word in
    ''' commands(1) chooses between the mpls and ldp flags. The same arguments are then passed to
    ''' proctostorethecurrentconf_incmds_show_formpls.
    ''' </summary>
    Private Sub procto_update_mplstbl(ByVal tmpintname As String, ByVal tmpcmd As String)
        Dim tmpcomm As OleDbCommand
        tmpcomm = New OleDbCommand("select dev_names.dev_num from dev_names " & _
                                       "where dev_names.dev_name like ? ", con)
        tmpcomm.Parameters.AddWithValue("?", If(system_device, ""))
        Dim tmpreader As OleDbDataReader
        tmpreader = tmpcomm.ExecuteReader
        Dim tmpstr As String
        Dim tmpdev_num As Integer
        ' If the device name matches no row, tmpdev_num stays 0 and every later query uses dev_num
        ' 0.
        If tmpreader.HasRows Then
            tmpreader.Read()
            tmpdev_num = tmpreader(0)
        End If
        tmpreader.Close()
        ' "all" walks every interface of the device listed in interface_details_temp and applies
        ' the flag to each one.
        If tmpintname = "all" Then
            tmpcomm = New OleDbCommand("select interface_name from interface_details_temp where dev_num=" & tmpdev_num, con)
            tmpreader = tmpcomm.ExecuteReader


            If commands(1) = "mpls" Then
                While tmpreader.Read
                    tmpstr = tmpreader(0)
                    If checkintnamefordevexists(tmpstr, tmpdev_num) = False Then


                        ' True concatenated into the SQL text becomes the literal True, while the
                        ' update branch writes 1. Both store the same flag value.
                        tmpcomm = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolmpls) values(?," & tmpdev_num & "," & True & ")", con)
                        tmpcomm.Parameters.AddWithValue("?", If(tmpstr, ""))
                        tmpcomm.ExecuteNonQuery()
                    Else


                        tmpcomm = New OleDbCommand("update MPLS_det_temp set protocolmpls=1 where interface_name=? and dev_num=" & tmpdev_num, con)
                        tmpcomm.Parameters.AddWithValue("?", If(tmpstr, ""))

                        tmpcomm.ExecuteNonQuery()
                    End If
                End While
                tmpreader.Close()
            ElseIf commands(1) = "ldp" Then

                While tmpreader.Read
                    tmpstr = tmpreader(0)
                    If checkintnamefordevexists(tmpstr, tmpdev_num) = False Then


                        tmpcomm = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolldp) values(?," & tmpdev_num & "," & True & ")", con)
                        tmpcomm.Parameters.AddWithValue("?", If(tmpstr, ""))
                        tmpcomm.ExecuteNonQuery()
                    Else


                        tmpcomm = New OleDbCommand("update MPLS_det_temp set protocolldp=1 where interface_name=? and dev_num=" & tmpdev_num, con)
                        tmpcomm.Parameters.AddWithValue("?", If(tmpstr, ""))

                        tmpcomm.ExecuteNonQuery()
                    End If
                End While
                tmpreader.Close()

            End If
        Else
            ' For a single interface, tmpcmd "family" sets the family flag, and "protocols" sets
            ' the mpls or ldp flag depending on commands(1). Any other tmpcmd changes no table but
            ' still reaches the store call below.
            If tmpcmd = "family" Then

                If checkintnamefordevexists(tmpintname, tmpdev_num) = False Then


                    tmpcomm = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,family) values(?," & tmpdev_num & "," & True & ")", con)
                    tmpcomm.Parameters.AddWithValue("?", If(tmpintname, ""))
                    tmpcomm.ExecuteNonQuery()
                Else


                    tmpcomm = New OleDbCommand("update MPLS_det_temp set family=1 where interface_name=? and dev_num=" & tmpdev_num, con)
                    tmpcomm.Parameters.AddWithValue("?", If(tmpintname, ""))

                    tmpcomm.ExecuteNonQuery()
                End If
            ElseIf tmpcmd = "protocols" Then
                If commands(1) = "mpls" Then
                    If checkintnamefordevexists(tmpintname, tmpdev_num) = False Then


                        tmpcomm = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolmpls) values(?," & tmpdev_num & "," & True & ")", con)
                        tmpcomm.Parameters.AddWithValue("?", If(tmpintname, ""))
                        tmpcomm.ExecuteNonQuery()
                    Else


                        tmpcomm = New OleDbCommand("update MPLS_det_temp set protocolmpls=1 where interface_name=? and dev_num=" & tmpdev_num, con)
                        tmpcomm.Parameters.AddWithValue("?", If(tmpintname, ""))

                        tmpcomm.ExecuteNonQuery()
                    End If
                ElseIf commands(1) = "ldp" Then
                    If checkintnamefordevexists(tmpintname, tmpdev_num) = False Then


                        tmpcomm = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolldp) values(?," & tmpdev_num & "," & True & ")", con)
                        tmpcomm.Parameters.AddWithValue("?", If(tmpintname, ""))
                        tmpcomm.ExecuteNonQuery()
                    Else


                        tmpcomm = New OleDbCommand("update MPLS_det_temp set protocolldp=1 where interface_name=? and dev_num=" & tmpdev_num, con)
                        tmpcomm.Parameters.AddWithValue("?", If(tmpintname, ""))

                        tmpcomm.ExecuteNonQuery()
                    End If
                End If



            End If

        End If

        proctostorethecurrentconf_incmds_show_formpls(tmpintname, tmpdev_num, tmpcmd)


    End Sub
    ''' <summary>
    ''' Returns True when MPLS_det_temp already holds a row for this interface name and device
    ''' number, and False otherwise. The upserts above use it to choose between insert and update.
    ''' The reader is closed on both paths.
    ''' </summary>
    Private Function checkintnamefordevexists(ByVal strintname As String, ByVal intdev_num As Integer) As Boolean

        Dim tmpcomm As OleDbCommand
        tmpcomm = New OleDbCommand("select * from MPLS_det_temp  " & _
                                   " where interface_name=?" & _
                                   " and dev_num=" & intdev_num, con)
        tmpcomm.Parameters.AddWithValue("?", If(strintname, ""))
        Dim tmpreader As OleDbDataReader
        tmpreader = tmpcomm.ExecuteReader
        If tmpreader.HasRows Then
            checkintnamefordevexists = True
            tmpreader.Close()
            Exit Function
        End If
        tmpreader.Close()
        checkintnamefordevexists = False
    End Function

    ''' <summary>
    ''' Returns whether the family flag, column 2 of MPLS_det_pmt, is set for the named interface on
    ''' the current device. It returns False when no row exists, because tmpfamilyenabled keeps its
    ''' default value.
    ''' </summary>
    Private Function mpls_familyenabledoninterface(ByVal strtmpintname As String) As Boolean

        Dim tmpcomm As OleDbCommand
        tmpcomm = New OleDbCommand("select dev_names.dev_num from dev_names " & _
                                   "where dev_names.dev_name like ? ", con)
        tmpcomm.Parameters.AddWithValue("?", If(system_device, ""))
        Dim tmpreader As OleDbDataReader
        tmpreader = tmpcomm.ExecuteReader
        Dim tmpdev_num As Integer
        If tmpreader.HasRows Then
            tmpreader.Read()
            tmpdev_num = tmpreader(0)
        End If
        tmpreader.Close()

        tmpcomm = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & tmpdev_num & " and interface_name=?", con)
        tmpcomm.Parameters.AddWithValue("?", If(strtmpintname, ""))
        tmpreader = tmpcomm.ExecuteReader
        Dim tmpfamilyenabled As Boolean
        If tmpreader.HasRows Then
            tmpreader.Read()
            tmpfamilyenabled = tmpreader(2)
        End If
        tmpreader.Close()
        If tmpfamilyenabled = True Then
            mpls_familyenabledoninterface = True
        Else
            mpls_familyenabledoninterface = False
        End If


    End Function
    ''' <summary>
    ''' Builds the mpls block of the configuration text from interface_details_pmt and MPLS_det_pmt,
    ''' where column 3 is the mpls flag. It compares how many interfaces have the flag with how many
    ''' interfaces the device has. Returns an empty string when no interface has the flag.
    ''' </summary>
    Private Function check_mplsprotocolenabled() As String
        Dim tmpdev_num As Integer
        Dim tmpreader As OleDbDataReader
        Dim tmpreader1 As OleDbDataReader
        Dim tmpcomm As OleDbCommand
        tmpcomm = New OleDbCommand("select dev_names.dev_num from dev_names " & _
                                "where dev_names.dev_name like ? ", con)
        tmpcomm.Parameters.AddWithValue("?", If(system_device, ""))
        tmpreader = tmpcomm.ExecuteReader

        If tmpreader.HasRows Then
            tmpreader.Read()
            tmpdev_num = tmpreader(0)
        End If
        tmpreader.Close()
        tmpcomm = New OleDbCommand("select * from interface_details_pmt where dev_num=" & tmpdev_num, con)
        tmpreader = tmpcomm.ExecuteReader
        Dim tmpmplsenabled As Boolean
        Dim tmpintname As String
        Dim tmpenabledint As Integer
        Dim checktotalint As Integer
        Dim tmpconfstr As String
        tmpconfstr = ""

        ' The array always holds one spare empty slot at the end, so UBound equals the number of
        ' names collected. For example, two enabled interfaces give UBound 2, and the loop below
        ' prints indices 0 and 1.
        Dim tmpintarr(0) As String
        While tmpreader.Read
            ' Column 0 of interface_details_pmt is taken as the interface name.
            tmpintname = tmpreader(0)

            tmpcomm = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & tmpdev_num & " and interface_name=?", con)
            tmpcomm.Parameters.AddWithValue("?", If(tmpintname, ""))
            tmpreader1 = tmpcomm.ExecuteReader
            If tmpreader1.HasRows Then
                tmpreader1.Read()
                tmpmplsenabled = tmpreader1(3)
                If tmpmplsenabled = True Then
                    tmpintarr(UBound(tmpintarr)) = tmpintname
                    ReDim Preserve tmpintarr(UBound(tmpintarr) + 1)
                    tmpenabledint = tmpenabledint + 1

                End If

            End If
            tmpreader1.Close()
            checktotalint = checktotalint + 1

        End While
        tmpreader.Close()
        ' When every interface has the flag, the block is shortened to "interface all;".
        ' Otherwise, only the flagged interfaces are listed.
        If tmpenabledint = checktotalint Then
            tmpconfstr = Space(10) & "mpls{" & vbCrLf & Space(15) & "interface all;" & vbCrLf & Space(10) & "}"
        ElseIf UBound(tmpintarr) > 0 Then
            tmpconfstr = Space(10) & "mpls{" & vbCrLf
            For tmpenabledint = 0 To UBound(tmpintarr) - 1 Step 1
                tmpconfstr = tmpconfstr & Space(15) & "interface " & tmpintarr(tmpenabledint) & vbCrLf
            Next

            tmpconfstr = tmpconfstr & vbCrLf & Space(10) & "}"
        End If

        check_mplsprotocolenabled = tmpconfstr

    End Function
    ''' <summary>
    ''' Builds the ldp block in the same way as check_mplsprotocolenabled, but reads column 4 of
    ''' MPLS_det_pmt as the ldp flag.
    ''' </summary>
    Private Function check_ldpprotocolenabled() As String
        Dim tmpdev_num As Integer
        Dim tmpreader As OleDbDataReader
        Dim tmpreader1 As OleDbDataReader
        Dim tmpcomm As OleDbCommand
        tmpcomm = New OleDbCommand("select dev_names.dev_num from dev_names " & _
                                "where dev_names.dev_name like ? ", con)
        tmpcomm.Parameters.AddWithValue("?", If(system_device, ""))
        tmpreader = tmpcomm.ExecuteReader

        If tmpreader.HasRows Then
            tmpreader.Read()
            tmpdev_num = tmpreader(0)
        End If
        tmpreader.Close()
        tmpcomm = New OleDbCommand("select * from interface_details_pmt where dev_num=" & tmpdev_num, con)
        tmpreader = tmpcomm.ExecuteReader
        Dim tmpldpenabled As Boolean
        Dim tmpintname As String
        Dim tmpenabledint As Integer
        Dim checktotalint As Integer
        Dim tmpconfstr As String
        tmpconfstr = ""

        ' As in the mpls version, the last array slot stays empty, so UBound counts the collected
        ' names.
        Dim tmpintarr(0) As String
        While tmpreader.Read
            tmpintname = tmpreader(0)

            tmpcomm = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & tmpdev_num & " and interface_name=?", con)
            tmpcomm.Parameters.AddWithValue("?", If(tmpintname, ""))
            tmpreader1 = tmpcomm.ExecuteReader
            If tmpreader1.HasRows Then
                tmpreader1.Read()
                tmpldpenabled = tmpreader1(4)
                If tmpldpenabled = True Then
                    tmpintarr(UBound(tmpintarr)) = tmpintname
                    ReDim Preserve tmpintarr(UBound(tmpintarr) + 1)
                    tmpenabledint = tmpenabledint + 1

                End If
            End If
            tmpreader1.Close()
            checktotalint = checktotalint + 1

        End While
        tmpreader.Close()
        ' All interfaces flagged gives "interface all;", some flagged gives a list, and none
        ' flagged leaves the result empty.
        If tmpenabledint = checktotalint Then
            tmpconfstr = Space(10) & "ldp{" & vbCrLf & Space(15) & "interface all;" & vbCrLf & Space(10) & "}"
        ElseIf UBound(tmpintarr) > 0 Then
            tmpconfstr = Space(10) & "ldp{" & vbCrLf
            For tmpenabledint = 0 To UBound(tmpintarr) - 1 Step 1
                tmpconfstr = tmpconfstr & Space(15) & "interface " & tmpintarr(tmpenabledint) & vbCrLf
            Next

            tmpconfstr = tmpconfstr & vbCrLf & Space(10) & "}"
        End If

        check_ldpprotocolenabled = tmpconfstr

    End Function
    ''' <summary>
    ''' Builds the forwarding-table text for the current device. There is one section per connected
    ''' interface (next_dev not 'UA') that has MPLS enabled, followed by whatever
    ''' fetchotheripsofthe_nexthopdev returns. The shared arrays stripaddarr and deviceinfoarr are
    ''' reset to a single empty slot on every call.
    ''' </summary>
    Private Function functoret_forwarding_table_det() As String
        Dim intcurrentdevice As Integer
        Dim forwordingtabletext As String
        forwordingtabletext = ""
        Dim actual_ipnhoporig As String = ""
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim tmpintname, tmpnextdevname, tmpnextintname, tmpnextint_ip As String
        Dim tmpnhopother_ips As String
        Dim intmplsint As Integer
        Dim intnonmplsint As Integer
        tmpnhopother_ips = ""
        stripaddarr = New String() {""}
        deviceinfoarr = New String() {""}
        intcurrentdevice = function_toretdevicenumber(system_device)
        'first query is to find the directly connected nw addresses
        forwordingtabletext = "Destination           Type  RtRef   Next hop              Type   Index  NhRef   Netif" & vbCrLf
        comm = New OleDbCommand("select interface_name,next_dev,next_interface_name,next_interface_ip from interface_details_pmt" & _
                                " where dev_num=" & intcurrentdevice & " and next_dev<>'UA'", con)
        reader = comm.ExecuteReader
        While reader.Read
            tmpintname = reader(0)
            tmpnextdevname = reader(1)

            tmpnextintname = reader(2)
            tmpnextint_ip = reader(3)
            If checkmplsenabledonthedevice(intcurrentdevice, tmpintname) = True Then

                forwordingtabletext = forwordingtabletext & fetch_negipnetworkaddrdet(tmpnextdevname, tmpnextint_ip, tmpintname)
                intmplsint = intmplsint + 1
            Else
                intnonmplsint = intnonmplsint + 1
            End If


        End While
        reader.Close()
        ' If the device has connected interfaces but none with MPLS, the header is dropped too,
        ' and the result is empty.
        If intmplsint = 0 And intnonmplsint > 0 Then forwordingtabletext = ""
        ' The network addresses are collected only when there is table text to return. Each one is
        ' the interface IP ANDed with its mask, after a prefix length has been turned into a
        ' dotted mask.
        If forwordingtabletext <> "" Then
            Dim tmpipadd As String
            Dim tmpmask As String

            comm = New OleDbCommand("select interface_ip,interface_mask from interface_details_pmt" & _
                                " where dev_num=" & intcurrentdevice & " and interface_ip<>'UA'", con)
            reader = comm.ExecuteReader
            While reader.Read
                tmpipadd = reader(0)
                tmpmask = reader(1)
                tmpmask = destntion_prefix_calculation(tmpmask)
                tmpipadd = subnetanding(tmpipadd, tmpmask)
                ' stripaddarr keeps one empty slot at the end, like the arrays above. It is filled
                ' before fetchotheripsofthe_nexthopdev runs.
                stripaddarr(UBound(stripaddarr)) = tmpipadd
                ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
            End While
            reader.Close()
            tmpnhopother_ips = fetchotheripsofthe_nexthopdev()
        End If



        Return forwordingtabletext & tmpnhopother_ips


    End Function
    ''' <summary>
    ''' Lists the IPv6 neighbour rows in IPV6_Info_pmt whose ref equals the current device number,
    ''' one line each under a fixed header. Every line carries the same fixed state columns.
    ''' </summary>
    Private Function functoret_ipv6neighbordet() As String
        Dim ip6addstr() As String
        Dim link_localadd, fulladd, intname, linklayeraddr As String
        Dim firstipv6nbrquerystr As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim intcurrentdev As Integer

        link_localadd = ""
        fulladd = ""
        intname = ""
        linklayeraddr = ""

        intcurrentdev = function_toretdevicenumber(system_device)

        ' "Ipv6 Address" plus 33 spaces is 45 characters, matching the padding of each full
        ' address below. The 19-character link-layer column matches "Linklayer Address" plus two
        ' spaces.
        firstipv6nbrquerystr = "Ipv6 Address" & Space(33) & "Linklayer Address  State  Exp  Rtr  Secure  Interface"

        comm = New OleDbCommand("select int_name,ip_fulladd,link_localaddr,mac_addr from IPV6_Info_pmt" &
                                " where ref=" & intcurrentdev, con)
        reader = comm.ExecuteReader
        While reader.Read
            intname = reader(0)
            fulladd = reader(1)
            link_localadd = reader(2)
            linklayeraddr = reader(3)

            ' A stored link-local address is shortened by keeping groups 0 and 4 to 7, for example
            ' "fe80:0:0:0:a:b:c:d" becomes "fe80::a:b:c:d". This needs at least eight
            ' colon-separated groups. The value "UA" is shown as stored.
            If link_localadd <> "UA" Then
                ip6addstr = Split(link_localadd, ":")
                link_localadd = ip6addstr(0) & "::" & ip6addstr(4) & ":" & ip6addstr(5) & ":" & ip6addstr(6) & ":" & ip6addstr(7)

            End If
            firstipv6nbrquerystr = firstipv6nbrquerystr & vbCrLf & fulladd & Space(45 - Len(fulladd)) & linklayeraddr &
            Space(19 - Len(linklayeraddr)) & "Stale  -    Yes  no" & "      " & intname


        End While
        reader.Close()


        Return firstipv6nbrquerystr


    End Function

End Class
