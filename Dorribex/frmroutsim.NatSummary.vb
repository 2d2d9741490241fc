' Builds the plain-text NAT summaries and route-table rows shown for the current device, reading
' them from the OLE DB tables through the shared connection con. The three NAT functions each turn
' system_device into a device number, count and then list that device's pool and rule rows, and
' pad each column to a fixed width with Space. The next-hop functions follow interface_details_pmt
' from the device to its neighbours and then to their neighbours, writing one row per network
' address with a random label. They share the form-level arrays stripaddarr and deviceinfoarr,
' which grow by one slot per entry and always end in an empty slot.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports AxAcroPDFLib
Partial Public Class frmroutsim
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns the source NAT report: two port-pool lines, the pool count, an optional pool table,
    ''' and then the rule count and rule table.
    ''' </summary>
    Private Function functoret_sourcenatsummary() As String
        Dim intdevnumber As Integer
        Dim Sqlstring As String
        Dim sqlcmd As OleDbCommand
        Dim da As OleDbDataReader
        Dim strres As String = ""
        Dim intrulename As Integer
        Dim strpoolname, strrulename, sourceaddress, destinationaddress, fromzone, fromint, strac As String
        Dim strfile As String
        Dim strdummy1, strdummy2, strdummy3 As String
        Dim intcount As Integer
        Dim strtotaladdress As String
        Dim totquery As String
        strdummy1 = ""
        strdummy2 = ""
        strdummy3 = ""
        intdevnumber = function_toretdevicenumber(system_device)
        'for calculating total pools
        Sqlstring = "select count(*) from sourcenatpool_pmt where ref=" & intdevnumber
        sqlcmd = New OleDbCommand(Sqlstring, con)
        da = sqlcmd.ExecuteReader
        If da.HasRows = True Then
            da.Read()
            ' intcount stays 0 when the reader returns no row, which skips the pool table below.
            intcount = da(0)
        End If
        da.Close()
        If intcount = 0 Then
            'nothing to do

        Else
            strres = "pool name      address range" & Space(24) & "routing instance  PAT  total address"
            Sqlstring = "select * from sourcenatpool_pmt where ref=" & intdevnumber
            sqlcmd = New OleDbCommand(Sqlstring, con)
            da = sqlcmd.ExecuteReader
            Try
                While da.Read()
                    strpoolname = da(0)
                    ' Column 1 holds the range start and column 2 holds its end, so the range
                    ' prints as "start-end".
                    fromint = da(1) & "-" & da(2)
                    strtotaladdress = calculatetotaddress(da(1), da(2))
                    ' Padding assumes names of at most 15 characters and ranges of at most 37,
                    ' because Space raises an ArgumentException when given a negative count.
                    strres = strres & vbCrLf & da(0) & Space(15 - Len(strpoolname)) & fromint & Space(37 - Len(fromint)) & "default" & Space(11) & "YES  " & strtotaladdress
                End While
            Finally
                da.Close()
            End Try
        End If


        'for calculating total rules
        Sqlstring = "select count(rule_name) from sourcenat_pmt where ref=" & intdevnumber
        sqlcmd = New OleDbCommand(Sqlstring, con)
        da = sqlcmd.ExecuteReader
        If da.HasRows = True Then
            da.Read()
            ' The null check turns a missing count into 0 before it is stored as an Integer.
            intrulename = IIf(IsDBNull(da(0)), 0, da(0))
        End If
        da.Close()


        strfile = "Total Rules : " & intrulename & vbCrLf & "rule name      rule set       from           to             Action"
        Sqlstring = "select * from sourcenat_pmt where ref=" & intdevnumber
        sqlcmd = New OleDbCommand(Sqlstring, con)
        da = sqlcmd.ExecuteReader
        While da.Read
            strrulename = da(0)
            fromzone = da(4)
            strac = da(7)
            sourceaddress = da(1)
            destinationaddress = da(3)
            If strdummy1 = strrulename Then
                If sourceaddress = "UA" Then
                    sourceaddress = strdummy2
                End If
                If destinationaddress = "UA" Then
                    destinationaddress = strdummy3
                End If

            End If

            strfile = strfile & vbCrLf & fromzone & Space(15 - Len(fromzone)) & strrulename & Space(15 - Len(strrulename)) & sourceaddress & Space(15 - Len(sourceaddress)) & destinationaddress & Space(15 - Len(destinationaddress)) & strac

            ' These values are saved after any substitution, so a run of several "UA" rows keeps
            ' carrying the same address forward.
            strdummy1 = strrulename
            strdummy2 = sourceaddress
            strdummy3 = destinationaddress
        End While
        da.Close()

        ' strres is empty only when intcount was 0, and in that case the pool header is left out.
        If strres <> "" Then
            totquery = "Total port number usage for port translation pool: 0" & vbCrLf & "Maximum port number for port translation pool: 268435456" & vbCrLf & "Total pools :" & intcount & vbCrLf & strres & vbCrLf & strfile
        Else
            totquery = "Total port number usage for port translation pool: 0" & vbCrLf & "Maximum port number for port translation pool: 268435456" & vbCrLf & "Total pools :" & intcount & vbCrLf & strfile
        End If
        Return totquery

    End Function
    ''' <summary>
    ''' Returns the destination NAT report: the pool count, an optional pool table and the rule
    ''' table, using the same two-pass count-then-list pattern as the source NAT summary.
    ''' </summary>
    Private Function functoret_destinationnatsummary() As String
        Dim intdevnumber As Integer
        Dim Sqlstring As String
        Dim sqlcmd As OleDbCommand
        Dim da As OleDbDataReader
        Dim strres As String = ""
        Dim intrulename As Integer
        Dim strrulename, sourceaddress, destinationaddress, fromzone, fromint, strac As String
        Dim strpoolname, strportnum, strtotaladdress As String
        Dim strfile As String
        Dim strdummy1 As String
        Dim strtodisp_rule, strtodis As String
        Dim intcount As Integer
        Dim intstrportnum As Integer
        Dim totquery As String
        strtodisp_rule = ""
        strdummy1 = ""
        strtodis = ""
        intdevnumber = function_toretdevicenumber(system_device)
        Sqlstring = "select count(*) from destnatpool_pmt where ref=" & intdevnumber
        sqlcmd = New OleDbCommand(Sqlstring, con)
        da = sqlcmd.ExecuteReader
        If da.HasRows = True Then
            da.Read()
            intcount = da(0)
        End If
        da.Close()
        If intcount = 0 Then
            'nothing to do
        Else
            strres = "pool name      address range" & Space(24) & "routing instance  Port  total address"
            Sqlstring = "select * from destnatpool_pmt where ref=" & intdevnumber
            sqlcmd = New OleDbCommand(Sqlstring, con)
            da = sqlcmd.ExecuteReader
            While da.Read()
                strpoolname = da(0)

                ' Column 1 is printed on both sides of the dash, so each pool shows a one-address
                ' range.
                fromint = da(1) & "-" & da(1)
                strportnum = "1"
                ' Column 2 is converted to Integer and printed as the port column, and the
                ' total-address column is always "1".
                intstrportnum = da(2)
                strtotaladdress = intstrportnum
                strres = strres & vbCrLf & da(0) & Space(15 - Len(strpoolname)) & fromint & Space(37 - Len(fromint)) & "default" & Space(11) & strtotaladdress & Space(6 - Len(strtotaladdress)) & strportnum
            End While
            da.Close()
        End If


        'for calculating total rules
        Sqlstring = "select count(rule_name) from destnat_pmt where ref=" & intdevnumber
        sqlcmd = New OleDbCommand(Sqlstring, con)
        da = sqlcmd.ExecuteReader
        If da.HasRows = True Then
            da.Read()
            intrulename = IIf(IsDBNull(da(0)), 0, da(0))
        End If
        da.Close()


        strfile = "Total Rules : " & intrulename & vbCrLf & "rule name      rule set       from           Action"
        Sqlstring = "select * from destnat_pmt where ref=" & intdevnumber
        sqlcmd = New OleDbCommand(Sqlstring, con)
        da = sqlcmd.ExecuteReader
        While da.Read
            strrulename = da(0)
            fromzone = da(3)
            strac = da(6)
            sourceaddress = da(1)
            destinationaddress = da(2)
            ' Only the source address carries over from the previous row of the same rule. The
            ' destination address does not.
            If strdummy1 = strrulename Then
                If sourceaddress = "UA" Then
                    sourceaddress = strtodisp_rule
                End If
            End If
            If sourceaddress = "UA" And destinationaddress = "UA" Then
                strtodis = "-"
            ElseIf sourceaddress = "UA" And destinationaddress <> "UA" Then
                strtodis = destinationaddress
            ElseIf sourceaddress <> "UA" And destinationaddress = "UA" Then
                strtodis = sourceaddress
            ElseIf sourceaddress <> "UA" And destinationaddress <> "UA" Then
                strtodis = destinationaddress
            End If
            strfile = strfile & vbCrLf & fromzone & Space(15 - Len(fromzone)) & strrulename & Space(15 - Len(strrulename)) & strtodis & Space(15 - Len(strtodis)) & strac
            strdummy1 = strrulename
            ' The source is stored after any substitution, so later "UA" rows of the same rule
            ' inherit it.
            strtodisp_rule = sourceaddress
        End While
        da.Close()
        If strres <> "" Then
            totquery = "Total pools :" & intcount & vbCrLf & strres & vbCrLf & strfile
        Else
            totquery = "Total pools :" & intcount & vbCrLf & strfile
        End If
        Return totquery
    End Function
    ''' <summary>
    ''' Writes one multi-line block per static NAT rule of the device, leaving out rows whose
    ''' rule_name is "UA". Each block starts with a line break, so the result begins with an empty
    ''' line, and it is "" when no rows match.
    ''' </summary>
    Private Function functoret_staticnatsummary() As String
        Dim intdevnumber As Integer
        Dim Sqlstring As String
        Dim sqlcmd As OleDbCommand
        Dim da As OleDbDataReader
        Dim strres As String = ""

        intdevnumber = function_toretdevicenumber(system_device)
        Sqlstring = "select * from staticnat_pmt where ref=" & intdevnumber & " and rule_name<>'UA'"
        sqlcmd = New OleDbCommand(Sqlstring, con)
        da = sqlcmd.ExecuteReader
        ' cntr_var starts at 0, so Rule-Id and Rule position are the 1-based order in which the
        ' reader returns the rows. Hits and port are fixed at "0".
        Dim cntr_var As Integer
        While da.Read
            strres = strres & vbCrLf & "Static NAT rule :  " & da(2) & Space(15) & "Rule-set : " & da(0) & vbCrLf & "Description" & Space(14) & ": " & "The static nat rule " & da(2) & vbCrLf & "Rule-Id" & Space(18) & ": " & cntr_var + 1 & vbCrLf & "Rule position" & Space(12) & ": " & cntr_var + 1 & vbCrLf & "From zone" & Space(16) & ": " & da(6) & vbCrLf & "From interface" & Space(11) & ": " & da(1) & vbCrLf & "Destination addresses" & Space(4) & ": " & da(3) & vbCrLf & "Host addresses" & Space(11) & ": " & da(4) & vbCrLf & "Host routing-instance" & Space(4) & ": " & "N/A" & vbCrLf & "Translation hits" & Space(9) & ": " & "0" & vbCrLf & "Destination port" & Space(9) & ": " & "0"
            cntr_var = cntr_var + 1
        End While
        da.Close()
        Return strres
    End Function
    ''' <summary>
    ''' Counts the addresses from stradd1 to stradd2, inclusive. Each input has any "/prefix"
    ''' removed and must be a dotted quad with four numeric octets.
    ''' </summary>
    Private Function calculatetotaddress(ByVal stradd1 As String, ByVal stradd2 As String) As String
        Dim arr() As String
        Dim arr1() As String
        Dim totaddres As String
        Dim stradd11, stradd12 As String
        arr = Split(stradd1, "/")
        arr1 = Split(stradd2, "/")
        stradd11 = arr(0)
        stradd12 = arr1(0)
        arr = Split(stradd11, ".")
        arr1 = Split(stradd12, ".")
        stradd11 = ((CLng(arr(0)) * 256 + CLng(arr(1))) * 256 + CLng(arr(2))) * 256 + CLng(arr(3))
        stradd12 = ((CLng(arr1(0)) * 256 + CLng(arr1(1))) * 256 + CLng(arr1(2))) * 256 + CLng(arr1(3))

        totaddres = CStr(CLng(stradd12) - CLng(stradd11) + 1)
        Return totaddres
    End Function
    ''' <summary>
    ''' Works in two passes. First it collects every interface of the current device that has a
    ''' neighbour, as "interface#neighbour#neighbour IP". Then it asks each neighbour for its own
    ''' neighbours other than this device and adds their network rows, reached through the local
    ''' interface and neighbour IP.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev() As String
        Dim cmd1 As OleDbCommand
        Dim dr1 As OleDbDataReader
        Dim strresarr(0) As String
        Dim strintname, nextinttmp As String
        Dim intdevnum, intdevnum1 As Integer
        Dim strtr1 As String
        Dim arr1() As String
        Dim strdevname, strdevip As String
        strtr1 = ""
        intdevnum = function_toretdevicenumber(system_device)
        cmd1 = New OleDbCommand("select interface_name,next_dev,next_interface_ip from interface_details_pmt where dev_num=" & intdevnum & " and next_dev<>'UA'", con)
        dr1 = cmd1.ExecuteReader
        While dr1.Read
            strtr1 = dr1(0) & "#" & dr1(1) & "#" & dr1(2)
            ' The value goes into the last slot and the array then grows by one, so the final slot
            ' is always empty and the loop below stops at UBound - 1.
            strresarr(UBound(strresarr)) = strtr1
            ReDim Preserve strresarr(UBound(strresarr) + 1)
        End While
        dr1.Close()
        strtr1 = ""

        ' The first reader is closed before this loop because each pass opens new readers on the
        ' same connection.
        For i = 0 To UBound(strresarr) - 1
            arr1 = Split(strresarr(i), "#")
            strintname = arr1(0)
            strdevname = arr1(1)
            strdevip = arr1(2)
            intdevnum1 = function_toretdevicenumber(strdevname)
            ' The current device name is passed as a parameter so that rows pointing back to this
            ' device are left out.
            cmd1 = New OleDbCommand("select next_dev from interface_details_pmt where dev_num=" & intdevnum1 & " and next_dev<>'UA'  and next_dev<>?", con)
            cmd1.Parameters.AddWithValue("?", If(system_device, ""))
            dr1 = cmd1.ExecuteReader
            While dr1.Read
                nextinttmp = dr1(0)
                strtr1 = strtr1 + fetchotheripsofthe_nexthopdev1(strintname, strdevip, nextinttmp)
            End While
            dr1.Close()
        Next
        Return strtr1
    End Function
    ''' <summary>
    ''' Writes one route row for each addressed interface of the device named strtmpnxthopdev. The
    ''' row is reached through local interface strint1 by way of next-hop IP strdevip1.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1(ByVal strint1, ByVal strdevip1, ByVal strtmpnxthopdev) As String
        Dim cmd1 As OleDbCommand
        Dim dr1 As OleDbDataReader
        Dim strintname, stripaddr, stripmask As String
        Dim intdevnum As Integer
        Dim strtr1 As String
        strtr1 = ""
        intdevnum = function_toretdevicenumber(strtmpnxthopdev)
        cmd1 = New OleDbCommand("select interface_name,interface_ip,interface_mask from interface_details_pmt where dev_num=" & intdevnum & " and interface_ip<>'UA'", con)
        dr1 = cmd1.ExecuteReader
        While dr1.Read
            strintname = dr1(0)
            stripaddr = dr1(1)
            stripmask = dr1(2)
            stripmask = destntion_prefix_calculation(stripmask)
            ' A name containing "LO0" keeps its full host address. Any other interface is reduced
            ' to its network address.
            If InStr(UCase(Trim(strintname)), "LO0") > 0 Then
                stripaddr = stripaddr
            Else
                stripaddr = subnetanding(stripaddr, stripmask)
            End If
            ' Addresses already listed from a neighbour by fetch_negipnetworkaddrdet are left out
            ' entirely.
            If checknegipexistalready(stripaddr) = False Then
                Dim intlabel As Integer
                ' The label is drawn before the duplicate test, so a random draw happens even for
                ' a row that is then skipped.
                intlabel = generatempls_label()


                ' Only the pair of address and next-hop IP counts as a duplicate, so one network
                ' can still appear once for each different next hop.
                If checkipaddfinalrepeat(deviceinfoarr, stripaddr, strdevip1) = False Then
                    strtr1 = strtr1 & stripaddr & Space(22 - Len(stripaddr)) & "user  -" & Space(8 - Len("-")) & strdevip1 & Space(22 - Len(strdevip1)) & "ucast  " & intlabel & Space(7 - Len(CStr(intlabel))) & "-" & Space(8 - Len("-")) & strint1 & vbCrLf
                End If
                ' The pair is recorded whether or not it was printed, in the same "address#ip"
                ' form that checkipaddfinalrepeat splits.
                deviceinfoarr(UBound(deviceinfoarr)) = stripaddr & "#" & strdevip1

                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
            End If
        End While
        dr1.Close()
        Return strtr1
    End Function
    ''' <summary>
    ''' Does a linear search of stripaddarr for an exact text match. The trailing empty slot is not
    ''' checked.
    ''' </summary>
    Private Function checknegipexistalready(ByVal strtmpip As String) As Boolean
        Dim flgexistflg As Boolean
        Dim i As Integer
        flgexistflg = False
        For i = 0 To UBound(stripaddarr) - 1

            If stripaddarr(i) = strtmpip Then
                flgexistflg = True
                Exit For
            End If
        Next
        Return flgexistflg
    End Function
    ''' <summary>
    ''' Each entry of strfinalresarr must hold "address#ip", or the Split index 1 fails. The search
    ''' returns True on the first exact match of both parts.
    ''' </summary>
    Private Function checkipaddfinalrepeat(ByVal strfinalresarr() As String, ByVal stripadd As String, ByVal strdevip1 As String) As Boolean
        Dim flgexist As Boolean
        Dim i As Integer
        Dim arr1() As String
        Dim stradd, strdevip As String
        flgexist = False
        For i = 0 To UBound(strfinalresarr) - 1
            arr1 = Split(strfinalresarr(i), "#")
            stradd = arr1(0)
            strdevip = arr1(1)

            If stradd = stripadd And strdevip1 = strdevip Then
                flgexist = True
                Exit For
            End If
        Next
        Return flgexist
    End Function
    Public Function subnetanding(ByVal ip As String, ByVal maskip As String) As String
        Dim arr() As String
        Dim arr1() As String
        Dim subanddingres As String
        arr = Split(ip, ".")
        arr1 = Split(maskip, ".")
        subanddingres = arr(0) And arr1(0)
        For i = 1 To 3
            subanddingres = subanddingres & "." & (arr(i) And arr1(i))
        Next
        Return subanddingres
    End Function
    ''' <summary>
    ''' Lists the network rows of neighbour device strnegdevname, reached through local interface
    ''' strdevintname and next-hop IP strnegip. The interface that carries strnegip itself is left
    ''' out.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As String
        Dim cmd2 As OleDbCommand
        Dim dr2 As OleDbDataReader
        Dim intdevnum As Integer
        Dim tmpintname As String
        Dim tmpintip As String
        Dim tmpintmask As String
        Dim strtr1 As String
        Dim intlabel2 As Integer
        Dim tmpgrp As String
        strtr1 = ""
        tmpintname = ""
        tmpintip = ""
        intdevnum = function_toretdevicenumber(strnegdevname)
        cmd2 = New OleDbCommand("select * from  interface_details_pmt where dev_num=" & intdevnum & " and interface_ip<>?", con)
        cmd2.Parameters.AddWithValue("?", If(strnegip, ""))
        dr2 = cmd2.ExecuteReader
        While dr2.Read
            ' Only interfaces for which checkmplsenabledonthedevice returns True are listed.
            ' Column 0 is the name, column 1 is the address and column 3 is the mask.
            If checkmplsenabledonthedevice(intdevnum, dr2(0)) = True Then
                tmpintname = dr2(0)
                tmpintip = dr2(1)
                tmpintmask = dr2(3)
                tmpintmask = destntion_prefix_calculation(tmpintmask)
                ' Loopback names and "UA" addresses skip subnetanding, so a "UA" address never
                ' reaches the octet split.
                If InStr(UCase(tmpintname), "LO0") > 0 Or tmpintip = "UA" Then
                    tmpintip = tmpintip
                Else
                    tmpintip = subnetanding(tmpintip, tmpintmask)
                End If
                tmpgrp = dr2(4)

                If tmpintip <> "UA" Then
                    intlabel2 = generatempls_label()
                    ' Each printed address is added to stripaddarr, and this is what lets
                    ' checknegipexistalready drop the same network from the second-hop rows later.
                    stripaddarr(UBound(stripaddarr)) = tmpintip
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
                    strtr1 = strtr1 & tmpintip & Space(22 - Len(tmpintip)) & "user  -" & Space(8 - Len("-")) & strnegip & Space(22 - Len(strnegip)) & "ucast  " & intlabel2 & Space(7 - Len(CStr(intlabel2))) & "-" & Space(8 - Len("-")) & strdevintname & vbCrLf
                End If
            End If
        End While
        dr2.Close()
        Return strtr1
    End Function
    ''' <summary>
    ''' Rnd returns a value in [0, 1), so the label is a whole number from 16 to 1015. Randomize
    ''' reseeds from the system timer on every call.
    ''' </summary>
    Private Function generatempls_label() As Integer
        Randomize()

        generatempls_label = Int((1000 * Rnd()) + 16)
    End Function
End Class
