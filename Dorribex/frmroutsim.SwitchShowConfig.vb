' Renders a simulated switch's running configuration as brace-nested text.
' functoret_switchshowconfdet reads the template file jconfig_pmt.jcf from the application folder
' and finds the block that opens with "Begin " plus system_device. It turns Begin/End markers into
' braces. When the block ends, it appends VLAN, STP, VSTP and PoE sections built by helper
' functions. Each helper first resolves system_device to a dev_num through dev_names over the
' shared connection con, then reads its own tables keyed by that number and indents the output
' with Space(n). fetch_policyoptionsdet builds policy statements the same way.
Imports System.Data.OleDb
Imports System.Threading
Imports Microsoft.VisualBasic.PowerPacks
Imports DllManualSettings
Imports VelvizaGNCDemo
Imports System.Windows
Imports System.Math
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each from_matchconditions_pmt row of the device, builds a Policy-statement block: column
    ''' 1 is the policy name, column 2 the term and column 3 the protocol. The matching
    ''' then_actions_pmt row, looked up by policy name, adds column 3 inside a then{} block.
    ''' </summary>
    Private Function fetch_policyoptionsdet() As String

        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim rd1 As OleDbDataReader

        Dim policystatement As String = ""
        Dim termdet As String = ""
        Dim intdevnum As Integer


        Dim cmdstr As String

        cmdstr = "select dev_names.dev_num from dev_names where dev_names.dev_name like ? "
        cmd = New OleDbCommand(cmdstr, con)
        cmd.Parameters.AddWithValue("?", system_device)
        rd = cmd.ExecuteReader
        ' The Read result is not checked, so the device name is expected to match a row; the first
        ' matching row's dev_num is used.
        rd.Read()
        intdevnum = rd("dev_num")

        rd.Close()

        cmdstr = "select * from from_matchconditions_pmt where dev_num=" & intdevnum
        cmd = New OleDbCommand(cmdstr, con)
        rd = cmd.ExecuteReader

        While rd.Read
            ' Reset for every policy so that an earlier policy's then{} block is not repeated for
            ' a policy that has no action row.
            termdet = ""

            cmdstr = "select * from then_actions_pmt where dev_num=" & intdevnum & " and policy_name=?"

            cmd = New OleDbCommand(cmdstr, con)
            cmd.Parameters.AddWithValue("?", rd(1).ToString())
            rd1 = cmd.ExecuteReader
            ' Only the first action row for a policy is used. With no row, termdet stays empty and
            ' a blank line appears where then{} would go.
            If rd1.HasRows Then
                rd1.Read()
                termdet = Space(20) & "then{" & vbNewLine & Space(25) & rd1(3) & vbNewLine & Space(20) & "}"

            End If
            rd1.Close()

            policystatement = policystatement & vbNewLine & Space(10) & "Policy-statement " & rd(1) & "{" & vbNewLine & Space(15) & "term " & rd(2) & "{" & vbNewLine & Space(20) & "from{" & vbNewLine & Space(25) & "protocol " & rd(3) & vbNewLine & Space(20) & "}" & vbNewLine & termdet & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}"

        End While
        rd.Close()

        Return policystatement

    End Function

    Private Function functoret_switchshowconfdet() As String
        ' cmd_status is the shared field that accumulates the result; clearing it first means the
        ' function returns an empty string when the file has no matching Begin line.
        cmd_status = ""
        Dim vlanconfdet As String
        Dim vlanintdet As String
        Dim stpdata As String
        Dim vstpdata As String
        Dim poedata As String
        Dim line As String
        Dim search_string As String = ""
        Dim new_search_string As String = ""
        Dim code As String = ""
        Dim sub_str As String = ""

        Dim infile As Integer

        Dim filetp As String


        infile = FreeFile()
        filetp = App_path() & "\jconfig_pmt.jcf"


        FileOpen(infile, filetp, OpenMode.Input)

        ' The outer loop scans for the device's Begin line. The inner loop consumes that device's
        ' block up to a line that is exactly "End".
        Do While Not EOF(infile)
            line = LineInput(infile)
            ' Exact comparison with a single space, so "Begin  X" or trailing spaces do not match.
            ' A second matching block later in the file reassigns cmd_status here, so the last
            ' matching block wins.
            If line = "Begin " & system_device Then
                ' Starts the output with a fixed version line followed by the opening "global {".
                cmd_status = "version " & Chr(34) & "9.6I0" & Chr(34) & ";" & vbNewLine & "global {"
                Do While Not EOF(infile)
                    line = LineInput(infile)

                    ' The exact "End" test must come before the InStr test below; otherwise the
                    ' device's closing line would be treated as an ordinary nested End and the
                    ' generated sections would never be appended.
                    If line = "End" Then
                        line = Replace(line, "End", "}", , , CompareMethod.Text)

                        vlanconfdet = functo_retvlanconfdet()
                        stpdata = functoret_stpprotocoldet()
                        vstpdata = functoret_vstpdet()
                        poedata = functoret_poedet()

                        ' Sections are appended in a fixed order: VLAN configuration, STP, VSTP,
                        ' PoE, then the closing brace of the global block.
                        line = vlanconfdet & vbNewLine & stpdata & vbNewLine & vstpdata & vbNewLine & poedata & vbNewLine & line

                        cmd_status = cmd_status & vbNewLine & line
                        ' Leaves only the inner loop; the outer loop keeps reading to end of file
                        ' looking for another matching Begin line.
                        Exit Do
                    ElseIf InStr(line, "Begin") Then
                        ' Text-compare Replace removes "Begin" in any letter case. For example
                        ' "Begin me0" becomes " me0" and then " me0{".
                        line = Replace(line, "Begin", "", , , CompareMethod.Text)
                        line = line & "{"
                        ' VLAN interface blocks are inserted just before the me0 block, and only
                        ' when that helper returned text.
                        If Trim(line) = "me0{" Then
                            vlanintdet = functo_retvlanintdet()
                            If vlanintdet <> "" Then line = vlanintdet & vbNewLine & line
                        End If
                        cmd_status = cmd_status & vbNewLine & line
                    ElseIf InStr(line, "End") Then
                        ' Every occurrence of "End", in any case, becomes "}"; for example "  End
                        ' me0" becomes "  } me0".
                        line = Replace(line, "End", "}", , , CompareMethod.Text)

                        cmd_status = cmd_status & vbNewLine & line
                    Else
                        cmd_status = cmd_status & vbNewLine & line
                    End If
                Loop
            End If
        Loop
        FileClose(infile)

        functoret_switchshowconfdet = cmd_status
    End Function
    ''' <summary>
    ''' Builds one vlan{ unit N{ family inet{ address = ... }}} block per vlan_details_pmt row of
    ''' the device, skipping rows whose logical_interface_number is 0. It returns an empty string
    ''' when no rows remain, which the caller tests.
    ''' </summary>
    Private Function functo_retvlanintdet() As String
        Dim vlanintdet As String = ""
        Dim intdevnum As Integer


        Dim cmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        rd.Read()
        intdevnum = rd("dev_num")
        rd.Close()
        cmd = New OleDbCommand("select logical_interface_number,address from vlan_details_pmt where dev_ref=" & intdevnum & " and logical_interface_number<>0", con)
        rd = cmd.ExecuteReader

        While rd.Read
            vlanintdet = vlanintdet & "           vlan{" & vbNewLine & Space(15) & " unit " & rd.Item(0) & "{" & vbNewLine & Space(20) & " family inet{" & vbNewLine & Space(25) & "address = " & rd.Item(1) & vbNewLine & Space(20) & "}" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine
        End While
        rd.Close()
        Return vlanintdet
    End Function
    ''' <summary>
    ''' Lists PoE interfaces from poe_intdetails_pmt, then reads the guard band and management mode
    ''' from poe_details_pmt into the fields guard_band and poemanage.
    ''' </summary>
    Private Function functoret_poedet() As String
        Dim guard_band_str As String = ""
        Dim poedet As String
        Dim interfacedet As String = ""
        Dim guard_band_int As Integer
        Dim poe_manage As Object
        Dim intdevnum As Integer
        Dim priority As String
        Dim int_str As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        rd = cmd.ExecuteReader
        rd.Read()
        intdevnum = rd("dev_num")
        rd.Close()

        cmd = New OleDbCommand("select * from poe_intdetails_pmt where dev_num=" & intdevnum, con)
        rd = cmd.ExecuteReader
        While rd.Read
            int_str = rd.Item(3)
            ' The stored code "UA" is shown as priority "low"; any other value is printed as
            ' stored.
            If int_str = "UA" Then
                int_str = "low"
            End If
            ' Column 1 is a boolean that decides the int_status text, even though the variable is
            ' named priority.
            If rd.Item(1) = True Then
                priority = "enable"
            Else
                priority = "disable"
            End If
            interfacedet = interfacedet & Space(10) & " " & "interface " & rd.Item(0) & "{" & vbNewLine & Space(15) & "int_status = " & priority & vbNewLine & Space(15) & "maximum-power = " & rd.Item(2) & vbNewLine & Space(15) & "priority = " & int_str & vbNewLine & Space(10) & "}" & vbNewLine
        End While
        rd.Close()
        cmd = New OleDbCommand("select * from poe_details_pmt where dev_ref=" & intdevnum, con)
        rd = cmd.ExecuteReader
        ' Only the first poe_details_pmt row is read. With no row, guard_band and poemanage keep
        ' whatever values they held before this call.
        If rd.HasRows Then
            rd.Read()
            ' A null guard band is treated as 0, which is later shown as "unassigned".
            guard_band = IIf(IsDBNull(rd.Item(0)), 0, rd.Item(0))

            poemanage = rd.Item(1)

        End If
        rd.Close()

        guard_band_int = guard_band
        poe_manage = poemanage
        ' An empty management value defaults to "class".
        If poe_manage = "" Then
            poe_manage = "class"
        End If

        ' For example, a guard band of 0 prints "guard-band = unassigned" and 5 prints "guard-band
        ' = 5".
        If guard_band_int = 0 Then
            guard_band_str = "unassigned"
        Else
            guard_band_str = guard_band_int
        End If
        ' The poe section is produced only when device_cat equals one of these three categories.
        If device_cat = "EX2200-24P-4G" Or device_cat = "EX3200-24P" Or device_cat = "EX3200-24T" Then
            poedet = Space(6) & "poe{" & vbNewLine & Space(10) & "guard-band = " & guard_band_str & vbNewLine & Space(10) & "management = " & poe_manage & vbNewLine & interfacedet & vbNewLine & Space(5) & "}"
            functoret_poedet = poedet
        End If
    End Function
    ''' <summary>
    ''' Builds the protocols{ vstp{ ... } } section with one vlan block per vstp_details_pmt row
    ''' that matches both the device number and the device name. The wrapper is emitted even when
    ''' there are no rows.
    ''' </summary>
    Private Function functoret_vstpdet() As String
        Dim intdevnum As Integer
        Dim vstpintdet As String = ""
        Dim interfacedet As String
        Dim vstpdet As String
        Dim forward_delay_int As Integer
        Dim hello_time_int As Integer
        Dim max_age_int As Integer

        Dim cmdstr As String

        cmdstr = "select dev_names.dev_num from dev_names where dev_names.dev_name like ? "
        Dim cmd As New OleDbCommand(cmdstr, con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        rd.Read()
        intdevnum = rd("dev_num")
        rd.Close()
        cmdstr = "select * from vstp_details_pmt where dev_num=" & intdevnum & " and dev_name=?"
        cmd = New OleDbCommand(cmdstr, con)
        cmd.Parameters.AddWithValue("?", system_device)
        rd = cmd.ExecuteReader
        While rd.Read
            ' Column 6 is forward delay, column 5 hello time, column 7 max age, column 3 the VLAN
            ' name and column 4 the bridge priority.
            forward_delay_int = rd.Item(6)
            hello_time_int = rd.Item(5)
            max_age_int = rd.Item(7)
            ' Zero means unset and gets a default. For example, a row with hello 0, forward delay
            ' 0 and max age 25 prints hello-time = 2, forward-delay = 15, max-age = 25.
            If hello_time_int = 0 Then
                hello_time_int = 2
            End If
            If forward_delay_int = 0 Then
                forward_delay_int = 15
            End If
            If max_age_int = 0 Then
                max_age_int = 20
            End If
            interfacedet = functoret_vstpintdet(rd.Item(3), intdevnum)
            vstpintdet = vstpintdet & Space(16) & "vlan " & rd.Item(3) & "{" & vbNewLine & Space(20) & "bridge-priority = " & rd.Item(4) & vbNewLine & Space(20) & "forward-delay = " & forward_delay_int & vbNewLine & Space(20) & "hello-time = " & hello_time_int & vbNewLine & Space(20) & "max-age = " & max_age_int & vbNewLine & interfacedet & vbNewLine & Space(16) & "}" & vbNewLine
        End While
        rd.Close()

        vstpdet = Space(6) & "protocols{" & vbNewLine & Space(11) & "vstp{" & vbNewLine & vstpintdet & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"

        functoret_vstpdet = vstpdet
    End Function
    ''' <summary>
    ''' For each interface in interface_details_pmt for the device, it finds VSTP settings for this
    ''' VLAN in vstp_interfacedet_pmt. It looks first for the interface's own row, then for a row
    ''' whose int_name is "all", and otherwise uses built-in defaults. Every branch assigns all
    ''' eight values, so nothing carries over between interfaces.
    ''' </summary>
    Private Function functoret_vstpintdet(ByVal vlanname As String, ByVal intdevnum As Integer) As String
        Dim vstpintdet As String = ""
        Dim edge_str As String = ""
        Dim cost_int As Integer

        Dim mode_str As String = ""
        Dim priority_str As Long

        Dim port_str As String = ""

        Dim port_enable As String = ""
        Dim bpdustat As String = ""
        Dim block_str As String = ""
        Dim cmdstr_str As String
        Dim rd1 As OleDbDataReader
        Dim cmd1 As OleDbCommand
        ' Key of the fallback row that applies to all interfaces of the VLAN.
        Dim intname As String = "all"
        Dim int_name As String

        cmdstr_str = "select interface_name from interface_details_pmt where dev_num=" & intdevnum
        cmd1 = New OleDbCommand(cmdstr_str, con)
        rd1 = cmd1.ExecuteReader

        While rd1.Read
            int_name = rd1.Item(0)
            cmdstr_str = "select * from vstp_interfacedet_pmt where dev_name=? and int_name=? and vlan_name=?"
            cmd1 = New OleDbCommand(cmdstr_str, con)
            cmd1.Parameters.AddWithValue("?", system_device)
            cmd1.Parameters.AddWithValue("?", int_name)
            cmd1.Parameters.AddWithValue("?", vlanname)
            Dim rd11 As OleDbDataReader = cmd1.ExecuteReader
            If rd11.HasRows Then
                rd11.Read()
                bpdustat = rd11.Item(5)
                ' "UA" is the stored code for an unset value and is shown as "unassigned".
                If bpdustat = "UA" Then
                    bpdustat = "unassigned"
                End If
                block_str = rd11.Item(6)

                If block_str = "UA" Then
                    block_str = "unassigned"
                End If
                edge_str = rd11.Item(9)
                port_str = rd11.Item(10)
                If edge_str = "UA" Then
                    edge_str = "unassigned"
                End If
                If port_str = "UA" Then
                    port_str = "unassigned"
                End If


                mode_str = rd11.Item(11)
                If mode_str = "UA" Then
                    mode_str = "unassigned"
                End If

                ' Priority 0 means unset and becomes 128; cost 0 likewise becomes 19 below.
                If rd11.Item(12) = 0 Then
                    priority_str = 128
                Else
                    priority_str = rd11.Item(12)

                End If
                cost_int = rd11.Item(8)
                If cost_int = 0 Then
                    cost_int = 19
                End If

                ' Column 7 being True prints "disable", so the column records a disabled port.
                If rd11.Item(7) = True Then
                    port_enable = "disable"
                Else
                    port_enable = "enable"
                End If
            ElseIf rd11.HasRows = False Then

                cmdstr_str = "select * from vstp_interfacedet_pmt where dev_name=? and int_name = ? and vlan_name=?"
                cmd1 = New OleDbCommand(cmdstr_str, con)
                cmd1.Parameters.AddWithValue("?", system_device)
                cmd1.Parameters.AddWithValue("?", intname)
                cmd1.Parameters.AddWithValue("?", vlanname)
                Dim rd111 As OleDbDataReader = cmd1.ExecuteReader
                If rd111.HasRows Then
                    rd111.Read()
                    bpdustat = rd111.Item(5)
                    If bpdustat = "UA" Then
                        bpdustat = "unassigned"
                    End If
                    block_str = rd111.Item(6)
                    If block_str = "UA" Then
                        block_str = "unassigned"
                    End If
                    edge_str = rd111.Item(9)
                    port_str = rd111.Item(10)
                    If edge_str = "UA" Then
                        edge_str = "unassigned"
                    End If
                    If port_str = "UA" Then
                        port_str = "unassigned"
                    End If

                    mode_str = rd111.Item(11)
                    If mode_str = "UA" Then
                        mode_str = "unassigned"
                    End If
                    If rd111.Item(12) = 0 Then
                        priority_str = 128
                    Else
                        priority_str = rd111.Item(12)

                    End If
                    cost_int = rd111.Item(8)
                    If cost_int = 0 Then
                        cost_int = 19
                    End If

                    If rd111.Item(7) = True Then
                        port_enable = "disable"
                    Else
                        port_enable = "enable"
                    End If
                Else
                    ' Defaults used when neither the interface row nor the "all" row exists.
                    edge_str = "unassigned"
                    port_str = "unassigned"
                    mode_str = "unassigned"
                    priority_str = 128
                    port_enable = "enable"
                    cost_int = 19
                    bpdustat = "unassigned"
                    block_str = "unassigned"
                End If
                rd111.Close()

            End If
            rd11.Close()

            ' Labels do not follow variable names: "block =" shows column 5 (bpdustat), "log ="
            ' column 6 (block_str), "mode =" column 10 (port_str) and "no-root-port =" column 11
            ' (mode_str).
            vstpintdet = vstpintdet & Space(21) & " " & "interface " & int_name & "{" & vbNewLine & Space(25) & "bpdu-timeout-action{" & vbNewLine & Space(30) & "block =" & bpdustat & vbNewLine & Space(30) & "log = " & block_str & vbNewLine & Space(25) & "}" & vbNewLine & Space(25) & "cost =" & cost_int & vbNewLine & Space(25) & port_enable & vbNewLine & Space(25) & "edge = " & edge_str & vbNewLine & Space(25) & "mode = " & port_str & vbNewLine & Space(25) & "no-root-port = " & mode_str & vbNewLine & Space(25) & "priority = " & priority_str & vbNewLine & Space(21) & "}" & vbNewLine

        End While
        rd1.Close()

        functoret_vstpintdet = vstpintdet
    End Function

End Class
