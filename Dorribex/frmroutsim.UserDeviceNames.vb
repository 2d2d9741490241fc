Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Math

Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

#Region "Insert or update Nat tables in Roll over"
    Private Sub insert_update_nattables()
        '**** update the roll over nat policies from the pmt
        Dim cmd1 As OleDb.OleDbCommand

        ' Order matters for every table: roll takes the old pmt rows before pmt is emptied and
        ' refilled from temp, so the previous live rules survive as the rollback copy. The
        ' temp tables are never cleared.
        cmd1 = New OleDbCommand("delete * from sourcenat_roll", con)
        ' con must already be open. Each command commits on its own, so a failure partway
        ' leaves the earlier tables already replaced.
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into sourcenat_roll select * from sourcenat_pmt", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from sourcenat_pmt", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into sourcenat_pmt select * from sourcenat_temp", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from sourcenatpool_roll", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into sourcenatpool_roll select * from sourcenatpool_pmt", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from sourcenatpool_pmt", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into sourcenatpool_pmt select * from sourcenatpool_temp", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from destnat_roll", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into destnat_roll select * from destnat_pmt", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from destnat_pmt", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into destnat_pmt select * from destnat_temp", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from destnatpool_roll", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into destnatpool_roll select * from destnatpool_pmt", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from destnatpool_pmt", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into destnatpool_pmt select * from destnatpool_temp", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from staticnat_roll", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into staticnat_roll select * from staticnat_pmt", con)
        cmd1.ExecuteNonQuery()

        cmd1 = New OleDbCommand("delete * from staticnat_pmt", con)
        cmd1.ExecuteNonQuery()
        '*** insert into the nat_roll pmt
        cmd1 = New OleDbCommand("insert into staticnat_pmt select * from staticnat_temp", con)
        cmd1.ExecuteNonQuery()

    End Sub
#End Region
#Region "convert mask format from bit to ipaddress form"
    Public Function con_bits_toipadd_format(ByVal current_mask As String) As String
        Dim ipaddress4_format As String
        Dim ip1 As String = ""
        Dim ip2 As String = ""
        Dim ip_str(3) As String
        Dim mid_bits As String

        Dim index, place_val As Integer
        Dim d_comb As String
        Dim common_bits_str As String

        Dim dot_pos As Integer
        '**** convert form to bit to ip address
        dot_pos = InStr(current_mask, ".")
        If dot_pos > 0 Then
            ipaddress4_format = current_mask
        ElseIf current_mask = "" Or current_mask = "UA" Or current_mask = "NA" Then
        Else
            ' Option Strict Off turns the prefix text into a number here. It must be 0 to 32,
            ' otherwise PadRight throws; non-numeric text throws a cast error. Example: "20"
            ' gives 20 ones and 12 zeros, which becomes 255.255.240.0.
            ip1 = ip1.PadRight(current_mask, "1")
            ip2 = ip2.PadRight(32 - current_mask, "0")
            ip1 = ip1 + ip2
            ipaddress4_format = ip1
            ip_str(0) = Microsoft.VisualBasic.Left(ip1, 8)
            ip_str(3) = Microsoft.VisualBasic.Right(ip1, 8)
            ' Removing the first and last 8 bits leaves the middle 16, which split into octets
            ' two and three.
            mid_bits = Microsoft.VisualBasic.Left(ip1, Len(ip1) - 8)
            mid_bits = Microsoft.VisualBasic.Right(mid_bits, Len(mid_bits) - 8)
            ip_str(1) = Microsoft.VisualBasic.Left(mid_bits, 8)
            ip_str(2) = Microsoft.VisualBasic.Right(mid_bits, 8)
            '*** convert to base decimals
            index = 0
            While index <= 3
                common_bits_str = ip_str(index)
                ' ip1 is reused as a numeric accumulator through late conversion. Bits are
                ' weighted from the left: "11110000" is 128+64+32+16 = 240.
                ip1 = 0
                For place_val = 1 To Len(ip_str(index))
                    d_comb = Microsoft.VisualBasic.Left(common_bits_str, 1)
                    If d_comb = 1 Then
                        ip1 = ip1 + 2 ^ (Len(ip_str(index)) - place_val)
                    End If
                    common_bits_str = Microsoft.VisualBasic.Right(common_bits_str, Len(common_bits_str) - 1)
                Next place_val
                ip_str(index) = ip1
                index = index + 1
            End While
            '*** append string should produce the ip address 
            ipaddress4_format = ip_str(0)
            index = 1
            While index <= 3
                ipaddress4_format = ipaddress4_format + "." + ip_str(index)
                index = index + 1
            End While

        End If

        ' For "", "UA" or "NA" nothing is assigned, so Nothing is returned; a dotted mask
        ' comes back unchanged.
        Return ipaddress4_format

    End Function
#End Region
#Region " User defined names for System devices"
    Public Sub user_devicenames_find()
        Dim result, searchstring, linedata, data(), devname, matched_name As String
        Dim i, m, jfile, fileIndex, nextone_exit As Integer
        '*** use when user has changed the device names in the configuration file


        jfile = FreeFile() 'Free up the file for input 
        '** we want to try to locate the name in the config file
        m = user_System_devices_map.GetUpperBound(1)
        For fileIndex = 0 To m 'Loop through the file system
            searchstring = "system"
            devname = ""
            linedata = ""
            matched_name = ""
            i = 0
            nextone_exit = 0
            result = "Begin " + user_System_devices_map(0, fileIndex)
            ' The config file is reopened from the start for every device, so one jfile number
            ' serves all passes. If "Begin <name>" is never found, row 1 keeps its earlier
            ' value.
            FileOpen(jfile, App_path() & "\jconfig_pmt.jcf", OpenMode.Input) 'Open it for viewing
            Try
            While EOF(jfile) = False
                '*** read file line by line, keep searching for the system "Begin" statement
                linedata = LineInput(jfile)
                If linedata = result Then
                    '**** first we find the correct  device to be read; now read its lines 
                    '**** till end line
                    While EOF(jfile) = False
                        linedata = LineInput(jfile)
                        If InStr(linedata, "Begin") <> 0 Then
                            '**** the last device name; the main "device name commandline 
                            data = Split(Trim(linedata), " ")
                            If matched_name = "" Then
                                devname = data(1)
                                For i = 2 To UBound(data)
                                    devname = devname & " " & data(i)
                                Next i
                            Else
                                devname = matched_name
                                For i = 1 To UBound(data)
                                    devname = devname & " " & data(i)
                                Next i
                            End If

                            ' A nested Begin matches only when its name is part of "system"
                            ' and the depth count is zero. Any other Begin raises the depth
                            ' and each End lowers it, so lines inside unrelated blocks are
                            ' ignored.
                            If (InStr(searchstring, devname) <> 0) And nextone_exit = 0 Then
                                '*** we found the correct device now and general name discovery
                                '*** read the next host line to get the name of device
                                matched_name = devname
                                ' The hostname is read only on an exact match that ignores
                                ' case.
                                If StrComp(searchstring, devname, CompareMethod.Text) = 0 Then
                                    Do While 1
                                        linedata = LineInput(jfile)
                                        ' Lines here must contain "=", otherwise data(1) does
                                        ' not exist. Reaching any Begin or End before a
                                        ' hostname line makes the device keep its own name. A
                                        ' file that ends first makes LineInput throw.
                                        If InStr(linedata, "Begin") = 0 And InStr(linedata, "End") = 0 Then
                                            data = Split(linedata, "=")

                                            data(0) = Trim(data(0))
                                            data(1) = Trim(data(1))
                                            If data(0) = "hostname" Then
                                                user_System_devices_map(1, fileIndex) = data(1)
                                                ' Reading to end of file ends both While loops, so
                                                ' the file is closed and the next device starts.
                                                While EOF(jfile) = False
                                                    '***** skip this section of the file now
                                                    linedata = LineInput(jfile)
                                                End While

                                                Exit Do
                                            End If
                                        Else
                                            '*** did not find hostname, nothing configured on this devce; break
                                            user_System_devices_map(1, fileIndex) = user_System_devices_map(0, fileIndex)
                                            While EOF(jfile) = False
                                                '***** skip this section of the file now
                                                linedata = LineInput(jfile)
                                            End While
                                            Exit Do
                                        End If
                                    Loop
                                End If

                            Else
                                '*** use for incrementing or decrementing the count
                                nextone_exit = nextone_exit + 1
                            End If

                        ElseIf InStr(linedata, "End") <> 0 Then
                            '*** this is the end
                            If nextone_exit = 0 Then Exit While
                            nextone_exit = nextone_exit - 1
                        End If

                    End While
                End If

            End While
            Finally
                FileClose(jfile)
            End Try
        Next fileIndex
    End Sub

#End Region


End Class
