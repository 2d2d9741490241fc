' Writes database tables to an already open text file as blocks: a "<table>" tag line, then one
' "column : value" line for each field of each row, and "[EOR]" after each row. Most methods dump
' a table as stored, but two rebuild their table first. interface_details_pmt is rebuilt from
' IP_Info, using dev_names for device numbers, and poe_intdetails_pmt is rebuilt from
' interface_details_pmt, filtered by device model. The methods share the connection con and the
' form-level arrays host_name and dev_modelname. The rebuilds depend on order: dev_names is filled
' by procto_insertdevnamestable, then read while interface_details_pmt is built, which in turn
' feeds the PoE rows.
Imports System.Data.OleDb
Partial Public Class frmnetdes
    Inherits System.Windows.Forms.Form

    '*******saving interface details from IP_Info table*********
    Private Sub save_interfacedetpmt_tofile(ByVal if1 As Integer)
        ' interface_details_pmt is emptied first so that, after the loop, it holds exactly one row
        ' for each IP_Info row.
        Dim cn2New As New OleDbCommand("delete * from interface_details_pmt", con)
        cn2New.ExecuteNonQuery()
        cn2New = New OleDbCommand("select * from IP_Info", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        Dim k1 As Integer
        Dim columnnew As String
        Dim int_name As String
        Dim sublink As String
        Dim device As String
        Dim next_interfacename As String
        Dim interface_group As String
        Dim interface_protocol_UDP_TCP As String
        Dim next_mask As String
        While datareader7New.Read
            ' IP_Info is read by column position: 0 is the interface name, 1 the address, 2 the
            ' mask, 3 the device, and 5 and 6 the far-end host and medium. Column 4 is not read,
            ' and reordering IP_Info's columns changes what lands in each field.
            int_name = datareader7New(0)
            columnnew = datareader7New(1)
            ' The string "True" converts to Boolean True, so every rebuilt interface is stored
            ' with status True.
            Dim int_status As Boolean = "True"
            device = datareader7New(3)
            sublink = datareader7New(2)
            If sublink = "255.255.255.0" Then
                sublink = "24"
            ElseIf sublink = "255.255.0.0" Then
                sublink = "16"
            ElseIf sublink = "255.0.0.0" Then
                sublink = "8"
            End If
            next_interfacename = datareader7New(5)
            Dim nexthophostname As String
            nexthophostname = datareader7New(6)
            ' Read's result is not checked, so a device name with no dev_names row makes
            ' nextrd10(0) fail. dev_names therefore has to be filled by procto_insertdevnamestable
            ' before this runs.
            cn2New = New OleDbCommand("select dev_num from dev_names where dev_name=?", con)
            cn2New.Parameters.AddWithValue("@dev_name", device)
            Dim nextrd10 As OleDbDataReader
            nextrd10 = cn2New.ExecuteReader
            nextrd10.Read()
            Dim dev_no_mar As Integer
            dev_no_mar = nextrd10(0)
            nextrd10.Close()
            ' Group and protocol are the same fixed values for every row.
            interface_group = "UA"
            interface_protocol_UDP_TCP = "d"
            Dim next_ip As String
            ' The far end is the IP_Info row whose hostname equals this row's column 5 and whose
            ' mediatype equals its column 6. If several rows match, only the first read is used.
            cn2New = New OleDbCommand("select ipadd,maskadd from IP_Info where hostname=? and mediatype=?", con)
            cn2New.Parameters.AddWithValue("@hostname", next_interfacename)
            cn2New.Parameters.AddWithValue("@mediatype", nexthophostname)
            nextrd10 = cn2New.ExecuteReader
            If nextrd10.HasRows Then
                nextrd10.Read()
                next_ip = nextrd10(0)
                next_mask = nextrd10(1)
                ' This is the same prefix conversion as the local mask, with the same three cases.
                If next_mask = "255.255.255.0" Then
                    next_mask = "24"
                ElseIf next_mask = "255.255.0.0" Then
                    next_mask = "16"
                ElseIf next_mask = "255.0.0.0" Then
                    next_mask = "8"
                End If
            Else
                ' With no matching far-end row, both address and mask are stored as the text "UA".
                next_ip = "UA"
                next_mask = "UA"
            End If
            nextrd10.Close()
            cn2New = New OleDbCommand("insert into interface_details_pmt(interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,interface_group,interface_protocol,dev_num)values (?,?,?,?,?,?,?,?,?,?,?)", con)
            cn2New.Parameters.AddWithValue("@interface_name", int_name)
            cn2New.Parameters.AddWithValue("@interface_ip", columnnew)
            cn2New.Parameters.AddWithValue("@int_status", int_status)
            cn2New.Parameters.AddWithValue("@interface_mask", sublink)
            ' Column 5 is stored as next_dev and column 6 as next_interface_name, the same two
            ' values used as hostname and mediatype in the far-end lookup.
            cn2New.Parameters.AddWithValue("@next_dev", next_interfacename)
            cn2New.Parameters.AddWithValue("@next_interface_name", nexthophostname)
            cn2New.Parameters.AddWithValue("@next_interface_ip", next_ip)
            cn2New.Parameters.AddWithValue("@next_interface_mask", next_mask)
            cn2New.Parameters.AddWithValue("@interface_group", interface_group)
            cn2New.Parameters.AddWithValue("@interface_protocol", interface_protocol_UDP_TCP)
            cn2New.Parameters.AddWithValue("@dev_num", dev_no_mar)
            cn2New.ExecuteNonQuery()
        End While
        datareader7New.Close()
        ' The table is read back after all the inserts, so the dump shows exactly the rows just
        ' built.
        cn2New = New OleDbCommand("SELECT * FROM interface_details_pmt ", con)
        datareader7New = cn2New.ExecuteReader
        ' if1 must be a file number already opened for output, and each PrintLine writes one line
        ' to it.
        PrintLine(if1, "<interface_details_pmt>")
        ' The column count is taken once. Each row then prints one line per column plus "[EOR]":
        ' columns a and b holding 1 and 2 give "a : 1", "b : 2", "[EOR]". An empty table writes
        ' only the tag line.
        k1 = datareader7New.FieldCount()
        Dim flnm1 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k1 - 1
                flnm1 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm1))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()
    End Sub
    '*******saving match conditions from from_matchconditions_pmt table*************
    Private Sub save_matchcondpmt_tofile(ByVal if1 As Integer)
        ' Uses the same block format, but the table is written as stored with no rebuild.
        Dim cn2New As New OleDbCommand("SELECT * FROM from_matchconditions_pmt ", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<from_matchconditions_pmt>")
        Dim k3 As Integer = datareader7New.FieldCount()
        Dim flnm3 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k3 - 1
                flnm3 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm3))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    '*******saving to_matchconditions_pmt table**************
    Private Sub save_to_matchconditions_pmt_tofile(ByVal if1 As Integer)
        Dim cn2New As New OleDbCommand("SELECT * FROM to_matchconditions_pmt ", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<to_matchconditions_pmt>")
        Dim k4 As Integer
        k4 = datareader7New.FieldCount()
        Dim flnm4 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k4 - 1
                flnm4 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm4))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    '******saving then_actions_pmt table******
    Private Sub save_then_actions_pmt_tofile(ByVal if1 As Integer)
        Dim cn2New As New OleDbCommand("SELECT * FROM then_actions_pmt ", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<then_actions_pmt>")
        Dim k5 As Integer
        k5 = datareader7New.FieldCount()
        Dim flnm5 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k5 - 1
                flnm5 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm5))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    '**********saving gropus_pmt table******************
    Private Sub save_groups_pmt_tofile(ByVal if1 As Integer)
        ' The query and the tag both spell the table gropus_pmt, so the tag names the table
        ' actually read.
        Dim cn2New As New OleDbCommand("SELECT * FROM gropus_pmt ", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<gropus_pmt>")
        Dim k6 As Integer
        k6 = datareader7New.FieldCount()
        Dim flnm6 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k6 - 1
                flnm6 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm6))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    '********saving neighbors_pmt table*****
    Private Sub save_neighbors_pmt_tofile(ByVal if1 As Integer)
        ' With no ORDER BY, rows are written in whatever order the provider returns them.
        Dim cn2New As New OleDbCommand("SELECT * FROM neighbors_pmt ", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<neighbors_pmt>")
        Dim k6 As Integer
        k6 = datareader7New.FieldCount()
        Dim flnm6 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k6 - 1
                flnm6 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm6))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    '*****saving area_pmt table****
    Private Sub save_area_pmt_tofile(ByVal if1 As Integer)
        Dim cn2New As New OleDbCommand("SELECT * FROM area_pmt ", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<area_pmt>")
        Dim k6 As Integer
        k6 = datareader7New.FieldCount()
        Dim flnm6 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k6 - 1
                flnm6 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm6))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    '*******saving ospf_interfaces_pmt table*******
    Private Sub save_ospf_interfaces_pmt_tofile(ByVal if1 As Integer)
        Dim cn2New As New OleDbCommand("SELECT * FROM ospf_interfaces_pmt ", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<ospf_interfaces_pmt>")
        Dim k6 As Integer
        k6 = datareader7New.FieldCount()
        Dim flnm6 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k6 - 1
                flnm6 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm6))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub

    '******saving ospf_neighbors_pmt table***********
    Private Sub save_ospf_neighbors_pmt_tofile(ByVal if1 As Integer)
        Dim cn2New As New OleDbCommand("SELECT * FROM ospf_neighbors_pmt ", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<ospf_neighbors_pmt>")
        Dim k6 As Integer
        k6 = datareader7New.FieldCount()
        Dim flnm6 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k6 - 1
                flnm6 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm6))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    '********saving switch_macaddr table************
    Private Sub save_switchmacadd_tofile(ByVal if1 As Integer)
        Dim cn2New As New OleDbCommand("SELECT * FROM switch_macaddr", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<switch_macaddr>")
        Dim k5 As Integer = datareader7New.FieldCount()
        Dim flnm5 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k5 - 1
                flnm5 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm5))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()
    End Sub
    Private Sub save_intpoedetails_tofile(ByVal if1 As Integer)

        ' poe_intdetails_pmt is emptied and refilled from interface_details_pmt through
        ' procto_insert_poedetails. Its rows match the current interfaces only if
        ' save_interfacedetpmt_tofile ran earlier in the same save.
        Dim cn2New As New OleDbCommand("delete * from poe_intdetails_pmt", con)
        cn2New.ExecuteNonQuery()
        procto_insert_poedetails()
        cn2New = New OleDbCommand("SELECT * FROM poe_intdetails_pmt", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<poe_intdetails_pmt>")
        Dim k5 As Integer
        k5 = datareader7New.FieldCount()
        Dim flnm5 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k5 - 1
                flnm5 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm5))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    Private Sub save_poedetails_tofile(ByVal if1 As Integer)
        ' This clears poe_details_pmt: dev_names was just renumbered from the design, so rows left
        ' by an earlier lab would name other devices. poe_intdetails_pmt was rebuilt by
        ' save_intpoedetails_tofile.
        Dim cn2New As New OleDbCommand("delete * from poe_details_pmt", con)
        cn2New.ExecuteNonQuery()
        cn2New = New OleDbCommand("SELECT * FROM poe_details_pmt", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<poe_details_pmt>")
        Dim k5 As Integer
        k5 = datareader7New.FieldCount()
        Dim flnm5 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k5 - 1
                flnm5 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm5))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()

    End Sub
    '*******saving hostnames table*******
    Private Sub save_devcoordinates_tofile(ByVal if1 As Integer)

        ' Every column returned by SELECT * is written, in the table's column order.
        Dim cn2New As New OleDbCommand("SELECT * FROM hostnames", con)
        Dim datareader7New As OleDbDataReader
        datareader7New = cn2New.ExecuteReader
        PrintLine(if1, "<hostnames>")
        Dim k5 As Integer
        k5 = datareader7New.FieldCount()
        Dim flnm5 As String
        Dim kopy As Integer = 0
        While datareader7New.Read()
            For kopy = 0 To k5 - 1
                flnm5 = datareader7New.GetName(kopy) & " : " & datareader7New(kopy)
                PrintLine(if1, (flnm5))
            Next
            PrintLine(if1, "[EOR]")
        End While
        datareader7New.Close()
    End Sub
    Private Sub save_network_destofile(ByVal if1 As Integer)
        ' After the tag comes a single line joining description and title with "#".
        PrintLine(if1, "<description>")
        ' The prompt texts count as empty. No description with title "Lab1" writes " #Lab1";
        ' "Core" with "Lab1" writes "Core#Lab1"; description only writes "Core"; neither writes a
        ' single space. The ElseIf tests the exact opposite of the If, so one line is always
        ' written.
        If txtnetdes.Text = "Please enter the description of the lab here" Or txtnetdes.Text = "" Then
            If txtnetlabel.Text <> "" And txtnetlabel.Text <> "Enter the Lab Title here" Then
                PrintLine(if1, " #" & txtnetlabel.Text)
            Else
                PrintLine(if1, " ")
            End If
        ElseIf txtnetdes.Text <> "Please enter the description of the lab here" And txtnetdes.Text <> "" Then
            If txtnetlabel.Text <> "" And txtnetlabel.Text <> "Enter the Lab Title here" Then
                PrintLine(if1, txtnetdes.Text & "#" & txtnetlabel.Text)
            Else
                PrintLine(if1, txtnetdes.Text)
            End If
        End If
    End Sub

    Private Sub procto_insert_poedetails()
        Dim strudev_no As Integer()

        Dim k As Integer
        Dim j As Integer

        ' The form-level dev_modelname is rebuilt from column 2 of devmodel_info, in devmodel_id
        ' order.
        Dim cnm3New As New OleDbCommand("select * from devmodel_info order by devmodel_id", con)
        Dim rdm3New As OleDbDataReader
        rdm3New = cnm3New.ExecuteReader
        ReDim dev_modelname(0)
        While rdm3New.Read()
            ' Each read fills the last slot and then grows the array by one, so both arrays end
            ' with one unused trailing slot. The loop below stops at UBound - 1 to skip it.
            dev_modelname(UBound(dev_modelname)) = rdm3New(2)
            ReDim Preserve dev_modelname(UBound(dev_modelname) + 1)
        End While
        rdm3New.Close()

        cnm3New = New OleDbCommand("select * from dev_names order by dev_num", con)
        rdm3New = cnm3New.ExecuteReader
        ReDim strudev_no(0)
        While rdm3New.Read()
            ' Device numbers come in ascending order. Entry k is paired with model entry k purely
            ' by position, so the k-th devmodel_info row is taken as the model of the k-th
            ' numbered device.
            strudev_no(UBound(strudev_no)) = rdm3New(0)
            ReDim Preserve strudev_no(UBound(strudev_no) + 1)
        End While
        rdm3New.Close()

        For k = 0 To UBound(dev_modelname) - 1
            j = 0

            ' Only these three models get PoE interface rows; devices of other models add nothing.
            If dev_modelname(k) = "EX2200-24P-4G" Or dev_modelname(k) = "EX3200-24T" Or dev_modelname(k) = "EX3200-24P" Then
                cnm3New = New OleDbCommand("select interface_name,int_status from interface_details_pmt where dev_num=" & strudev_no(k) & "", con)
                rdm3New = cnm3New.ExecuteReader
                Dim sval() As String
                While (rdm3New.Read())
                    ' "ge-0/0/5" splits into "ge-0", "0", "5". For EX2200-24P-4G, only names
                    ' containing a "/" whose second part equals 0 are copied, so "ge-0/1/0" is
                    ' skipped. That second part goes through CDbl, so it must be numeric.
                    sval = Split(CStr(rdm3New(0)), "/")
                    If dev_modelname(k) = "EX2200-24P-4G" Then
                        If UBound(sval) > 0 Then
                            If CDbl(sval(1)) = 0 Then
                                cnm3New = New OleDbCommand("insert into poe_intdetails_pmt(int_name,int_status,dev_num) values(?,?,?)", con)
                                cnm3New.Parameters.AddWithValue("@int_name", rdm3New(0))
                                cnm3New.Parameters.AddWithValue("@int_status", rdm3New(1))
                                cnm3New.Parameters.AddWithValue("@dev_num", strudev_no(k))
                                cnm3New.ExecuteNonQuery()
                            End If
                        End If
                    ElseIf dev_modelname(k) = "EX3200-24T" Or dev_modelname(k) = "EX3200-24P" Then
                        ' For both EX3200 models, every interface row read is copied.
                        cnm3New = New OleDbCommand("insert into poe_intdetails_pmt(int_name,int_status,dev_num) values(?,?,?)", con)
                        cnm3New.Parameters.AddWithValue("@int_name", rdm3New(0))
                        cnm3New.Parameters.AddWithValue("@int_status", rdm3New(1))
                        cnm3New.Parameters.AddWithValue("@dev_num", strudev_no(k))
                        cnm3New.ExecuteNonQuery()
                    End If
                    ' j counts the rows already read. For EX3200-24T the loop exits after the row
                    ' where j is 7, so at most the first eight interfaces returned are copied. The
                    ' other two models read all rows.
                    If j = 7 And dev_modelname(k) = "EX3200-24T" Then
                        Exit While
                    End If
                    j = j + 1
                End While
                rdm3New.Close()
            End If
        Next
    End Sub

    Private Sub procto_insertdevnamestable()

        Dim j As Integer
        ' This first pass only counts the hostnames, so the array can be sized before the second
        ' read fills it.
        Dim cnm1New As New OleDbCommand("SELECT hostname from hostnames", con)
        Dim rdm1New As OleDbDataReader
        rdm1New = cnm1New.ExecuteReader
        j = 0
        While rdm1New.Read
            j = j + 1
        End While
        rdm1New.Close()

        cnm1New = New OleDbCommand("SELECT hostname from hostnames", con)
        rdm1New = cnm1New.ExecuteReader
        ' This local array hides the form-level host_name that fetch_hostnames fills. With no
        ' hostnames, j is 0 and the bound is -1, so the loop inserts nothing and dev_names ends up
        ' empty.
        Dim host_name(j - 1) As String
        j = 0
        While rdm1New.Read
            host_name(j) = rdm1New(0)
            j = j + 1
        End While
        rdm1New.Close()

        ' dev_names is deleted only after both reads are done, then refilled from the array.
        cnm1New = New OleDbCommand("delete * from dev_names", con)
        cnm1New.ExecuteNonQuery()

        Dim i As Integer
        ' Numbers start at 1 and follow reader order, which is unordered without ORDER BY. For
        ' example, hosts R1, R2 and SW1 read in that order become 1, 2 and 3.
        i = 1

        For j = 0 To UBound(host_name)
            cnm1New = New OleDbCommand("insert into dev_names (dev_num,dev_name) values (?,?)", con)
            cnm1New.Parameters.AddWithValue("@dev_num", i)
            cnm1New.Parameters.AddWithValue("@dev_name", host_name(j))
            cnm1New.ExecuteNonQuery()
            i = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Builds the name of the companion file by swapping the last extension for "tbl" and keeping
    ''' the folder. "C:\labs\net.v1.ndf" becomes "C:\labs\net.v1.tbl".
    ''' </summary>
    Private Function functoret_filename(ByVal sfname As String) As String
        Dim strx, str0, stry, strz As String
        Dim i As Integer
        Dim astr1() As String

        strx = sfname
        ' InStrRev returns 0 when there is no backslash, so str0 is then empty and stry is the
        ' whole input.
        i = InStrRev(strx, "\")
        str0 = Microsoft.VisualBasic.Left(strx, i)

        stry = Microsoft.VisualBasic.Right(strx, Len(strx) - i)
        astr1 = Split(stry, ".")
        stry = astr1(0)
        ' The parts before the last one are rejoined with dots. A name with no dot splits into one
        ' part, the loop does not run, and "lab" becomes "lab.tbl".
        For i = 1 To UBound(astr1) - 1
            stry = stry & "." & astr1(i)
        Next
        stry = stry & "."
        strz = str0 & stry & "tbl"
        functoret_filename = strz
    End Function
    'reading host name from tbales
    Private Sub fetch_hostnames()
        ' The inner join leaves out hostnames whose devtempid matches no devicetemplate row.
        Dim cn3N As New OleDbCommand("select hostname,devicetemplate.device from hostnames inner join devicetemplate on devicetemplate.Sno=hostnames.devtempid", con)
        Dim datareader3N As OleDbDataReader
        datareader3N = cn3N.ExecuteReader
        ' Both arrays are reset and grown together, so index i holds the host and model of the
        ' same row, and each ends with an empty slot. This also replaces the dev_modelname that
        ' procto_insert_poedetails fills from devmodel_info, so whichever runs last sets its
        ' contents.
        ReDim host_name(0), dev_modelname(0)
        While datareader3N.Read
            host_name(UBound(host_name)) = datareader3N(0)
            dev_modelname(UBound(dev_modelname)) = datareader3N(1)
            ReDim Preserve host_name(UBound(host_name) + 1)
            ReDim Preserve dev_modelname(UBound(dev_modelname) + 1)

        End While
        datareader3N.Close()

    End Sub

End Class
