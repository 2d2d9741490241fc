' Builds the text of spanning-tree "show" reports for the device named by system_device, using the
' shared OleDb connection con. Each report takes the device's MAC address from functofndmacadd as
' the designated bridge ID, and takes each port's ID from findportpriority. Ports are read from
' tempstp, or from tempvstp for a VLAN, where column 2 is the port name, column 3 the root-port
' flag and column 4 the designated flag. Connected interfaces in interface_details_pmt that have
' no temp-table row are then appended as blocking and disabled. The instance-0 reports call
' proctosel_desport before they read tempstp, and commands supplies the VLAN (index 4) or the
' interface (index 3).
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks
Imports system.io
Imports system.threading
Imports System.Math
Partial Public Class frmroutsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the brief table for the VLAN in commands(4). A tempvstp row gets its real role only
    ''' when findnextdevexistin_samevlan confirms that the neighbour also runs that VLAN; every
    ''' other row is BLK/DIS.
    ''' </summary>
    Private Function functo_retvstpinfo() As String
        Dim tmpretstr, strarry() As String, tmpstpintname As String, tmpdesigportid As Long, tmprp, tmpdes As Boolean
        Dim stproleinfo, stpportstateinfo, tmpmacadd As String
        Dim strdevnum As Integer

        ' Role and state start empty and are only overwritten when a row's root or designated flag
        ' is true. A row with neither flag therefore repeats the values of the row before it, or
        ' prints empty columns if it is the first row.
        stproleinfo = ""
        stpportstateinfo = ""
        ' Resolves the device number that interface_details_pmt is keyed on. The name is used as a
        ' LIKE pattern, and if no row matches, strdevnum stays 0, so the later interface queries
        ' find nothing.
        Dim cmdfndnmdev As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmdfndnmdev.Parameters.AddWithValue("?", system_device & "")
        Dim objreader As OleDbDataReader = cmdfndnmdev.ExecuteReader
        If objreader.HasRows = True Then
            objreader.Read()
            strdevnum = objreader(0)
        End If
        objreader.Close()
        ' Slot 0 is left unused as a placeholder. The collected names start at index 1, which is
        ' why the loop below runs from 1 to UBound.
        ReDim strarry(0)

        tmpretstr = "Spanning tree interface parameters for VLAN " & commands(4) & vbCrLf
        tmpretstr = tmpretstr & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
        ' One MAC lookup serves every row, because all rows show this device as the designated
        ' bridge.
        tmpmacadd = functofndmacadd(system_device)
        Dim cmdgetports As OleDbCommand = New OleDbCommand("select * from tempvstp where devname=? and vlannum=?", con)
        cmdgetports.Parameters.AddWithValue("?", system_device & "")
        cmdgetports.Parameters.AddWithValue("?", commands(4) & "")
        objreader = cmdgetports.ExecuteReader
        Try
        While objreader.Read
            tmpstpintname = objreader(2)
            ' The port priority is printed twice, once as Port ID and once as Designated port ID.
            tmpdesigportid = findportpriority(tmpstpintname)
            tmprp = objreader(3)
            tmpdes = objreader(4)
            If tmprp = True Then
                stproleinfo = "RP"
                stpportstateinfo = "FWD"
            ElseIf tmpdes = True Then
                stproleinfo = "DESG"
                stpportstateinfo = "FWD"
            End If

            ' The neighbour check decides between the flag-based role and a forced BLK/DIS row. A
            ' port whose neighbour lacks the VLAN is shown as blocked even if its flags are set.
            If findnextdevexistin_samevlan(objreader(2), strdevnum) = True Then
                ' Each column is padded to a fixed start with Space(width - Len(value)). For
                ' example, an 8-character interface name gets 5 spaces, so Port ID starts at
                ' column 14. A value longer than its width makes Space receive a negative count,
                ' which throws ArgumentException. Port cost is always the literal 19.
                tmpretstr = tmpretstr & tmpstpintname & Space(13 - Len(tmpstpintname)) & _
                CStr(tmpdesigportid) & Space(9 - Len(CStr(tmpdesigportid))) & CStr(tmpdesigportid) & _
                Space(20 - Len(CStr(tmpdesigportid))) & tmpmacadd & Space(22 - Len(tmpmacadd)) & "19" & _
                Space(11 - Len("19")) & stpportstateinfo & Space(7 - Len(stpportstateinfo)) & stproleinfo & vbCrLf

            Else
                ' This row is the same layout as above, with the state and role fixed to BLK and
                ' DIS.
                tmpretstr = tmpretstr & tmpstpintname & Space(13 - Len(tmpstpintname)) & _
                                CStr(tmpdesigportid) & Space(9 - Len(CStr(tmpdesigportid))) & CStr(tmpdesigportid) & _
                                Space(20 - Len(CStr(tmpdesigportid))) & tmpmacadd & Space(22 - Len(tmpmacadd)) & "19" & _
                                Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf

            End If


        End While
        Finally
        ' The Finally block closes the reader even if a cast of a column or the neighbour lookup
        ' throws partway through the rows.
        objreader.Close()
        End Try
        ' Collects every interface of this device whose next_dev is not 'UA'. The device number is
        ' concatenated into the SQL text rather than passed as a parameter.
        Dim cmdgetrestinf As OleDbCommand = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & strdevnum & " and next_dev<>'UA'", con)
        objreader = cmdgetrestinf.ExecuteReader
        While objreader.Read
            ' The array grows by one slot per row with ReDim Preserve, so the existing names are
            ' kept.
            ReDim Preserve strarry(UBound(strarry) + 1)
            strarry(UBound(strarry)) = objreader(0)
        End While
        objreader.Close()
        For linctr As Integer = 1 To UBound(strarry)
            ' The match is on device and port only, not on VLAN. An interface that has a tempvstp
            ' row for any VLAN is therefore not added again here.
            Dim cmdgetvstpprnam As OleDbCommand = New OleDbCommand("select ports from tempvstp where devname=? and ports=?", con)
            cmdgetvstpprnam.Parameters.AddWithValue("?", system_device & "")
            cmdgetvstpprnam.Parameters.AddWithValue("?", strarry(linctr) & "")
            objreader = cmdgetvstpprnam.ExecuteReader
            ' Only interfaces with no temp-table row get a line. The Read call on the empty reader
            ' just returns False.
            If objreader.HasRows = False Then
                objreader.Read()
                tmpstpintname = strarry(linctr)
                tmpdesigportid = findportpriority(tmpstpintname)
                ' The ".0" suffix is added to these extra rows, while the tempvstp rows above
                ' print the raw port name.
                tmpstpintname = strarry(linctr) & ".0"
                tmpretstr = tmpretstr & tmpstpintname & Space(13 - Len(tmpstpintname)) & _
                                    CStr(tmpdesigportid) & Space(9 - Len(CStr(tmpdesigportid))) & CStr(tmpdesigportid) & _
                                    Space(20 - Len(CStr(tmpdesigportid))) & tmpmacadd & Space(22 - Len(tmpmacadd)) & "19" & _
                                    Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf

            End If
            objreader.Close()
        Next
        Return tmpretstr
    End Function
    ''' <summary>
    ''' Returns True only when the interface is found for intdevnum in interface_details_pmt and its
    ''' next_dev appears in vstp_details_pmt for VLAN commands(4). A missing interface or a missing
    ''' VLAN entry gives False.
    ''' </summary>
    Private Function findnextdevexistin_samevlan(ByVal stpintname As String, ByVal intdevnum As Integer) As Boolean
        Dim bidentflg As Boolean = False
        Dim tmpnxtdev As String
        Dim cmdnxtdevchres As OleDbCommand = New OleDbCommand("select next_dev from interface_details_pmt where interface_name=? and dev_num=" & intdevnum, con)
        cmdnxtdevchres.Parameters.AddWithValue("?", stpintname & "")
        Dim objreader As OleDbDataReader = cmdnxtdevchres.ExecuteReader
        If objreader.HasRows = True Then
            objreader.Read()
            tmpnxtdev = objreader(0)
            cmdnxtdevchres = New OleDbCommand("select dev_name from vstp_details_pmt where dev_name=? and vlan_id=?", con)
            cmdnxtdevchres.Parameters.AddWithValue("?", tmpnxtdev & "")
            cmdnxtdevchres.Parameters.AddWithValue("?", commands(4) & "")
            ' This second reader is opened while objreader is still open, and while the caller's
            ' tempvstp reader is also open.
            Dim orchread As OleDbDataReader = cmdnxtdevchres.ExecuteReader
            If orchread.HasRows = True Then
                bidentflg = True
            Else
                bidentflg = False
            End If
            orchread.Close()
        End If
        objreader.Close()
        Return bidentflg
    End Function
    ''' <summary>
    ''' Builds a single table row for the interface named in commands(3), checked against tempstp. A
    ''' matching row takes its role and state from the flags. No match gives BLK/DIS. A match with
    ''' neither flag set prints empty state and role columns, so Space pads the state column with 7
    ''' spaces.
    ''' </summary>
    Private Function functoret_spanningtree_interfacenamedet() As String
        Dim strretinfo As String, cmdgetports As OleDbCommand, objreader As OleDbDataReader
        Dim tmpmacadd, tmpstpintname As String, tmpportid As Long, tmprp, tmpdes As Boolean
        Dim stproleinfo, stpportstateinfo As String

        stproleinfo = ""
        stpportstateinfo = ""
        strretinfo = "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
        tmpmacadd = functofndmacadd(system_device)
        cmdgetports = New OleDbCommand("select * from tempstp where devname=? and ports=?", con)
        cmdgetports.Parameters.AddWithValue("?", system_device & "")
        cmdgetports.Parameters.AddWithValue("?", commands(3) & "")
        objreader = cmdgetports.ExecuteReader
        If objreader.HasRows = True Then
            objreader.Read()
            tmpstpintname = commands(3)
            tmpportid = findportpriority(tmpstpintname)
            tmpstpintname = commands(3) & ".0"
            tmprp = objreader(3)
            tmpdes = objreader(4)
            If tmprp = True Then
                stproleinfo = "RP"
                stpportstateinfo = "FWD"
            ElseIf tmpdes = True Then
                stproleinfo = "DESG"
                stpportstateinfo = "FWD"
            End If

            strretinfo = strretinfo & tmpstpintname & Space(13 - Len(tmpstpintname)) & _
            CStr(tmpportid) & Space(9 - Len(CStr(tmpportid))) & CStr(tmpportid) & _
            Space(20 - Len(CStr(tmpportid))) & tmpmacadd & Space(22 - Len(tmpmacadd)) & "19" & _
            Space(11 - Len("19")) & stpportstateinfo & Space(7 - Len(stpportstateinfo)) & stproleinfo & vbCrLf
        Else
            tmpstpintname = commands(3)
            tmpportid = findportpriority(tmpstpintname)
            tmpstpintname = commands(3) & ".0"
            strretinfo = strretinfo & tmpstpintname & Space(13 - Len(tmpstpintname)) & _
                                    CStr(tmpportid) & Space(9 - Len(CStr(tmpportid))) & CStr(tmpportid) & _
                                    Space(20 - Len(CStr(tmpportid))) & tmpmacadd & Space(22 - Len(tmpmacadd)) & "19" & _
                                    Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf

        End If
        Return strretinfo

    End Function
    ''' <summary>
    ''' Builds the detailed instance-0 report as labelled blocks, one per port. The tempstp ports
    ''' come first, then the connected interfaces that are missing from tempstp, shown as Blocking
    ''' and Disabled.
    ''' </summary>
    Private Function functoret_spanningtree_interfacedet() As String
        Dim retstr, strarry() As String, tmpstpintname As String, tmpportid As Long, tmprp, tmpdes As Boolean
        Dim stproleinfo, stpportstateinfo, tmpmacadd As String
        Dim strdevnum As Integer
        stproleinfo = ""
        stpportstateinfo = ""
        Dim cmdfndnmdev As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmdfndnmdev.Parameters.AddWithValue("?", system_device & "")
        Dim objreader As OleDbDataReader = cmdfndnmdev.ExecuteReader
        If objreader.HasRows = True Then
            objreader.Read()
            strdevnum = objreader(0)
        End If
        objreader.Close()
        ReDim strarry(0)
        ' This call happens before the tempstp query, so the rows read below reflect whatever
        ' proctosel_desport leaves in that table.
        proctosel_desport()
        retstr = "Spanning tree interface parameters for instance 0" & vbCrLf & vbCrLf
        tmpmacadd = functofndmacadd(system_device)
        Dim cmdgetports As OleDbCommand = New OleDbCommand("select * from tempstp where devname=?", con)
        cmdgetports.Parameters.AddWithValue("?", system_device & "")
        objreader = cmdgetports.ExecuteReader
        While objreader.Read
            tmpstpintname = objreader(2)
            tmpportid = findportpriority(tmpstpintname)
            ' The name is re-read from column 2 rather than built from tmpstpintname, because
            ' tmpstpintname was already used for the priority lookup without the suffix.
            tmpstpintname = objreader(2) & ".0"
            tmprp = objreader(3)
            tmpdes = objreader(4)
            If tmprp = True Then
                stproleinfo = "Root Port"
                stpportstateinfo = "Forwarding"
            ElseIf tmpdes = True Then
                stproleinfo = "Designated Port"
                stpportstateinfo = "Forwarding"
            End If


            ' Port identifier and designated port ID are both the priority. Cost, link type and
            ' boundary port are fixed text for every port.
            retstr = retstr & "Interface Name           : " & CStr(tmpstpintname) & vbCrLf & _
                    "Port Identifier          : " & tmpportid & vbCrLf & _
                    "Designated port ID       : " & tmpportid & vbCrLf & _
                    "Port cost                : " & "19" & vbCrLf & _
                    "Port state               : " & CStr(stpportstateinfo) & vbCrLf & _
                    "Designated bridge ID     : " & CStr(tmpmacadd) & vbCrLf & _
                    "Port role                : " & CStr(stproleinfo) & vbCrLf & _
                    "Link type                : " & "Pt-Pt/EDGE" & vbCrLf & _
                    "Boundary port            : NA" & vbCrLf
        End While
        objreader.Close()
        Dim cmdgetrestinf As OleDbCommand = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & strdevnum & " and next_dev<>'UA'", con)
        objreader = cmdgetrestinf.ExecuteReader
        While objreader.Read
            ReDim Preserve strarry(UBound(strarry) + 1)
            strarry(UBound(strarry)) = objreader(0)
        End While
        objreader.Close()
        ' Each collected interface needs its own tempstp lookup, and the reader must be closed
        ' before the next iteration reuses objreader.
        For linctr As Integer = 1 To UBound(strarry)
            Dim cmdgetstpprnam As OleDbCommand = New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            cmdgetstpprnam.Parameters.AddWithValue("?", system_device & "")
            cmdgetstpprnam.Parameters.AddWithValue("?", strarry(linctr) & "")
            objreader = cmdgetstpprnam.ExecuteReader
            If objreader.HasRows = False Then
                objreader.Read()
                tmpstpintname = strarry(linctr)
                tmpportid = findportpriority(tmpstpintname)
                tmpstpintname = strarry(linctr) & ".0"
                ' Each blocked block is preceded by an extra blank line, which the tempstp blocks
                ' above do not have.
                retstr = retstr & vbCrLf & _
                            "Interface Name           : " & CStr(tmpstpintname) & vbCrLf & _
                            "Port Identifier          : " & tmpportid & vbCrLf & _
                            "Designated port ID       : " & tmpportid & vbCrLf & _
                            "Port cost                : " & "19" & vbCrLf & _
                            "Port state               : " & "Blocking" & vbCrLf & _
                            "Designated bridge ID     : " & CStr(tmpmacadd) & vbCrLf & _
                            "Port role                : " & "Disabled" & vbCrLf & _
                            "Link type                : " & "Pt-Pt/EDGE" & vbCrLf & _
                            "Boundary port            : NA" & vbCrLf
            End If
            objreader.Close()
        Next
        Return retstr

    End Function
    ''' <summary>
    ''' Builds the same data as functoret_spanningtree_interfacedet in the fixed-width table layout
    ''' of functo_retvstpinfo. It reads tempstp rather than tempvstp and applies no neighbour check,
    ''' so the flags alone decide FWD rows.
    ''' </summary>
    Private Function functoret_spanningtree_interfacebriefdet() As String
        Dim retstr As String = "", strarry() As String, tmpstpintname As String, tmpportid As Long, tmprp, tmpdes As Boolean
        Dim stproleinfo, stpportstateinfo, tmpmacadd As String
        Dim strdevnum As Integer

        stproleinfo = ""
        stpportstateinfo = ""
        Dim cmdfndnmdev As OleDbCommand = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmdfndnmdev.Parameters.AddWithValue("?", system_device & "")
        Dim objreader As OleDbDataReader = cmdfndnmdev.ExecuteReader
        If objreader.HasRows = True Then
            objreader.Read()
            strdevnum = objreader(0)
        End If
        objreader.Close()
        ReDim strarry(0)
        proctosel_desport()
        retstr = "Spanning tree interface parameters for instance 0" & vbCrLf & vbCrLf
        retstr = retstr & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
        tmpmacadd = functofndmacadd(system_device)
        Dim cmdgetports As OleDbCommand = New OleDbCommand("select * from tempstp where devname=?", con)
        cmdgetports.Parameters.AddWithValue("?", system_device & "")
        objreader = cmdgetports.ExecuteReader
        While objreader.Read
            tmpstpintname = objreader(2)
            tmpportid = findportpriority(tmpstpintname)
            tmpstpintname = objreader(2) & ".0"
            tmprp = objreader(3)
            tmpdes = objreader(4)
            If tmprp = True Then
                stproleinfo = "RP"
                stpportstateinfo = "FWD"
            ElseIf tmpdes = True Then
                stproleinfo = "DESG"
                stpportstateinfo = "FWD"
            End If

            ' The columns are padded as in the VLAN table. For example, a priority of 128 has
            ' length 3, so it is followed by 6 spaces and then 17 spaces.
            retstr = retstr & tmpstpintname & Space(13 - Len(tmpstpintname)) & _
            CStr(tmpportid) & Space(9 - Len(CStr(tmpportid))) & CStr(tmpportid) & _
            Space(20 - Len(CStr(tmpportid))) & tmpmacadd & Space(22 - Len(tmpmacadd)) & "19" & _
            Space(11 - Len("19")) & stpportstateinfo & Space(7 - Len(stpportstateinfo)) & stproleinfo & vbCrLf

        End While
        objreader.Close()
        Dim cmdgetrestinf As OleDbCommand = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & strdevnum & " and next_dev<>'UA'", con)
        objreader = cmdgetrestinf.ExecuteReader
        While objreader.Read
            ReDim Preserve strarry(UBound(strarry) + 1)
            strarry(UBound(strarry)) = objreader(0)
        End While
        objreader.Close()
        ' Interfaces found in tempstp were already printed above, and only the remaining connected
        ' ones are added as BLK/DIS.
        For linctr As Integer = 1 To UBound(strarry)
            Dim cmdgetstpprnam As OleDbCommand = New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            cmdgetstpprnam.Parameters.AddWithValue("?", system_device & "")
            cmdgetstpprnam.Parameters.AddWithValue("?", strarry(linctr) & "")
            objreader = cmdgetstpprnam.ExecuteReader
            If objreader.HasRows = False Then
                objreader.Read()
                tmpstpintname = strarry(linctr)
                tmpportid = findportpriority(tmpstpintname)
                tmpstpintname = strarry(linctr) & ".0"
                retstr = retstr & tmpstpintname & Space(13 - Len(tmpstpintname)) & _
                    CStr(tmpportid) & Space(9 - Len(CStr(tmpportid))) & CStr(tmpportid) & _
                    Space(20 - Len(CStr(tmpportid))) & tmpmacadd & Space(22 - Len(tmpmacadd)) & "19" & _
                    Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf
            End If
            objreader.Close()

        Next
        Return retstr
    End Function
    ''' <summary>
    ''' Returns the first mac_addr for the device. With no row, the result is never assigned and
    ''' stays Nothing, which concatenates as an empty string and makes the padding a full 22 spaces.
    ''' </summary>
    Private Function functofndmacadd(ByVal tmpdevname As String) As String

        Dim obreader As OleDbDataReader

        Dim cmdmac As OleDbCommand = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        cmdmac.Parameters.AddWithValue("?", tmpdevname & "")
        obreader = cmdmac.ExecuteReader
        If obreader.HasRows = True Then
            obreader.Read()
            functofndmacadd = obreader(0)
        End If
        obreader.Close()
    End Function
    ''' <summary>
    ''' Port priority of the interface on system_device, as stored in stp_interfacedet_pmt. It
    ''' defaults to 128 both when the row is missing and when the stored value is 0, so a stored 0
    ''' is displayed as 128 and a stored 64 as 64.
    ''' </summary>
    Private Function findportpriority(ByVal stpinterface As String) As Long

        Dim cmdportprty As New OleDbCommand("select port_priority from stp_interfacedet_pmt where int_name=? and dev_name=?", con)
        cmdportprty.Parameters.AddWithValue("?", stpinterface & "")
        cmdportprty.Parameters.AddWithValue("?", system_device & "")
        Dim objread As OleDbDataReader = cmdportprty.ExecuteReader
        If objread.HasRows = True Then
            objread.Read()
            ' A zero value is treated the same as a missing row, so both give the default of 128.
            If objread(0) = 0 Then
                findportpriority = 128
            Else
                findportpriority = objread(0)
            End If
        Else
            findportpriority = 128
        End If
        objread.Close()
    End Function

End Class
