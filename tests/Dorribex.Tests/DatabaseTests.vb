Imports System.Reflection
Imports Dorribex

''' <summary>
''' The program's table routines on the real schema, and the Jet SQL they write as Jet reads it.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' xUnit creates a new instance of the class for every Fact, so this constructor runs
    ''' FreshDatabase before each test in turn.
    ''' </summary>
    Public Sub New()
        FreshDatabase()
    End Sub

    ''' <summary>A command of the program's OleDb (here the name is ambiguous with System.Data's).</summary>
    Private Shared Function Command(ByVal sql As String) As Object
        ' The command type is taken from the assembly that defines modsim.con's own type, so the
        ' command always matches the program's connection. The SQL text and that connection go to
        ' its (String, connection) constructor. The result is returned as Object, so every call
        ' made on it, here and in Exec and Rows, is late-bound.
        Return Activator.CreateInstance(modsim.con.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), sql, modsim.con)
    End Function

    Private Shared Sub Exec(ByVal sql As String)
        Command(sql).ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Copies every row the query returns into an array of FieldCount values in column order, so a
    ''' test can compare whole rows with Assert.Equal. The reader is closed before the list is
    ''' returned.
    ''' </summary>
    Private Shared Function Rows(ByVal sql As String) As List(Of Object())
        Dim found As New List(Of Object())
        Dim rdr As Object = Command(sql).ExecuteReader()
        While rdr.Read()
            Dim row(rdr.FieldCount - 1) As Object
            For i As Integer = 0 To row.Length - 1
                row(i) = rdr(i)
            Next
            found.Add(row)
        End While
        rdr.Close()
        Return found
    End Function

    ''' <summary>
    ''' Selects non-public instance members, which is how the tests reach frmroutsim's routines and
    ''' fields by name.
    ''' </summary>
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Runs a private routine of a new console window.</summary>
    Private Shared Function OnConsole(ByVal routine As String, ByVal ParamArray args() As Object) As Object
        ' The routine runs on a form that is never shown. Using disposes it only after Invoke has
        ' returned the routine's result.
        Using frm As New frmroutsim
            Return GetType(frmroutsim).GetMethod(routine, Hidden).Invoke(frm, args)
        End Using
    End Function

    <Fact>
    Public Sub DeleteTableEntryEmptiesWorkingAndCommittedCopiesOnly()
        ' One R1 row goes into each of the three stp copies. Only the _roll copy is expected to
        ' keep its row.
        For Each t As String In {"stp_details_temp", "stp_details_pmt", "stp_details_roll"}
            Exec("insert into " & t & "(dev_name) values('R1')")
        Next
        Exec("insert into DHCP_Details_pmt(devname) values('R1')")
        ' A non-zero value here shows that delete_tableentry puts guard_band back to 0, as the
        ' last assertion checks.
        modsim.guard_band = 5
        modsim.delete_tableentry()
        ' "delete * from" and "delete *from" (DHCP_Details_pmt) both empty their table.
        Assert.Empty(Rows("select * from stp_details_temp"))
        Assert.Empty(Rows("select * from stp_details_pmt"))
        Assert.Empty(Rows("select * from DHCP_Details_pmt"))
        Assert.Single(Rows("select * from stp_details_roll"))
        Assert.Equal(0, modsim.guard_band)
    End Sub

    <Fact>
    Public Sub SavedTablesLoadBackIntoEmptyTablesWithTheirTypes()
        Exec("insert into dev_names values(1, 'R1')")
        ' yes is Jet's Boolean literal, so it reads back as True.
        Exec("insert into interface_details_pmt(interface_name, int_status, dev_num) values('ge-0/0/1', yes, 1)")
        Exec("insert into poe_intdetails_pmt(int_name, int_status, max_power, dev_num) values('ge-0/0/1', yes, 15.4, 1)")
        Dim tbl As String = Path.Combine(Path.GetTempPath(), "dbtest.tbl")
        ' These module fields are set before save_tables. The final assertion expects strjfilepath
        ' to be ndgmpath with .jpg replaced by .tbl.
        modsim.net_des = ""
        modsim.ndgmpath = Path.Combine(Path.GetTempPath(), "dbtest.jpg")
        modsim.gblnopenexp = False
        modsim.save_tables(tbl)
        ' The three tables are emptied so that every row checked afterwards must come from the
        ' saved file.
        For Each t As String In {"dev_names", "interface_details_pmt", "poe_intdetails_pmt"}
            Exec("delete * from " & t)
        Next
        ' Each section is loaded positionally, its literals made from the column types of the
        ' now empty table.
        modsim.load_tables1(tbl)
        File.Delete(tbl)
        Assert.Equal(New Object() {1, "R1"}, Rows("select * from dev_names").Single())
        ' The column left out of the insert reads back as "UA", and 15.4 reads back as a Decimal.
        Assert.Equal(New Object() {"ge-0/0/1", True, 15.4D, "UA", 1}, Rows("select * from poe_intdetails_pmt").Single())
        Dim intf As Object() = Rows("select * from interface_details_pmt").Single()
        ' Only columns 0, 2 and 10 are checked: the interface name, its status and the device
        ' number.
        Assert.Equal(New Object() {"ge-0/0/1", True, 1}, {intf(0), intf(2), intf(10)})
        Assert.Equal(modsim.ndgmpath.Replace(".jpg", ".tbl"), modsim.strjfilepath)
    End Sub

    <Fact>
    Public Sub CommitMovesWorkingToCommittedAndCommittedToRollback()
        Exec("insert into interface_details_pmt(interface_name, dev_num) values('ge-0/0/1', 1)")
        Exec("insert into interface_details_temp(interface_name, dev_num) values('ge-0/0/2', 1)")
        Dim pmt As String = Path.Combine(AppDir, "jconfig_pmt.jcf")
        Dim tmp As String = Path.Combine(AppDir, "jconfig_tmp.jcf")
        ' The three configuration files sit in AppDir under the names the program uses. The test
        ' writes the committed and working copies and expects the rollback copy to be created.
        Dim roll As String = Path.Combine(AppDir, "jconfig_roolback.jcf")
        File.WriteAllText(pmt, "old" & vbCrLf)
        File.WriteAllText(tmp, "new" & vbCrLf)
        ' Finally removes all three files even when an assertion fails, so no file is left behind
        ' for the next test.
        Try
            modsim.pcipv4_commit_check()
            Assert.Equal("new" & vbCrLf, File.ReadAllText(pmt))
            Assert.Equal("old" & vbCrLf, File.ReadAllText(roll))
        Finally
            For Each f As String In {pmt, tmp, roll}
                File.Delete(f)
            Next
        End Try
        ' After the commit, the committed table holds only the former working row (ge-0/0/2), and
        ' the rollback table holds the former committed row (ge-0/0/1).
        Assert.Equal("ge-0/0/2", Rows("select * from interface_details_pmt").Single()(0))
        Assert.Equal("ge-0/0/1", Rows("select * from interface_details_roll").Single()(0))
    End Sub

    <Fact>
    Public Sub InsertsRunWhileTheReadersOverTheDevicesStayOpen()
        Exec("insert into dev_names values(1, 'R1')")
        Exec("insert into dev_names values(2, 'R2')")
        Exec("insert into interface_details_temp(interface_name, dev_num) values('ge-0/0/0', 1)")
        Exec("insert into interface_details_temp(interface_name, dev_num) values('ge-0/0/1', 2)")
        modsim.add_interfaceinfo_dhcptable()
        ' Device 1's DHCP row holds its number, its name, False and its interface.
        Assert.Equal(New Object() {1, "R1", False, "ge-0/0/0"}, Rows("select * from DHCP_intDetails_temp where devnum=1").Single())
        ' Router_macaddr gets one row for each of the two devices.
        Assert.Equal(2, Rows("select * from Router_macaddr").Count)
    End Sub

    <Fact>
    Public Sub TextComparesWithoutCaseAndYesNoAreLiterals()
        ' Device_Name = ? finds "R1" for "r1", as in Jet.
        Exec("insert into Device values(2, 'EX3200-24T', 'R1')")
        modsim.user_device = "r1"
        modsim.fetch_deviceused_index()
        Assert.Equal(2, modsim.dev_used_ind)
        Assert.Equal("EX3200-24T", modsim.device_cat)
        ' A completed lab (column 6) takes "update Lab_DemoExercises set lab_reset=no".
        Exec("update Lab_DemoExercises set lab_reset=1")
        modsim.gintlabind = 1
        modsim.strjfilepath = "lab.tbl"
        modsim.save_labcompleted()
        ' gintlabind is module state that survives into later tests, so it is put back to 0.
        modsim.gintlabind = 0
        Assert.All(Rows("select lab_reset from Lab_DemoExercises"), Sub(r) Assert.Equal(False, r(0)))
    End Sub

    <Fact>
    Public Sub ConsoleTableLoaderAddsAndDropsItsRowNumberColumn()
        ' The file uses the section format: a <table> header line, one name:value line per column,
        ' and [EOR] to end the record.
        Dim txt As String = Path.Combine(Path.GetTempPath(), "dbtest.txt")
        ' "true" in lower case is bound as text, as Jet binds it, and still reads back as yes.
        File.WriteAllLines(txt, {"<stp_interfacedet_pmt>", "int_name:ge-0/0/3", "norootport:true", "port_priority:8", "dev_num:1", "[EOR]"})
        Using frm As New frmroutsim
            frm.load_tables(txt)
        End Using
        File.Delete(txt)
        ' The file gives four fields but the row has seven columns. The three that are not given
        ' read back as "UA", and the same row lands in both the _pmt and _temp tables.
        Dim expected As Object() = {"ge-0/0/3", "UA", "UA", True, 8, 1, "UA"}
        Assert.Equal(expected, Rows("select * from stp_interfacedet_pmt").Single())
        Assert.Equal(expected, Rows("select * from stp_interfacedet_temp").Single())
    End Sub

    <Fact>
    Public Sub VlanWithoutUnitIsLeftOutOfTheUnitConfiguration()
        Exec("insert into dev_names values(1, 'R1')")
        ' Vlan 10 has no logical unit. Only vlan 20 carries one.
        Exec("insert into vlan_details_pmt(vlan_id, vlan_name, dev_ref) values(10, 'v10', 1)")
        ' The unit is written as the typed word, as frmroutsim.StatementLevels1To2 binds it.
        Exec("insert into vlan_details_pmt(vlan_id, vlan_name, dev_ref, logical_interface_number, address) values(20, 'v20', 1, '20', '10.0.20.1')")
        modsim.system_device = "R1"
        Dim conf As String = OnConsole("functo_retvlanintdet")
        ' Split on " unit " returns two parts exactly when the text contains one occurrence, so
        ' only vlan 20 produced a unit block.
        Assert.Equal(2, Split(conf, " unit ").Length)
        Assert.Contains(" unit 20{", conf)
    End Sub

    <Fact>
    Public Sub InterfaceWithOnlyAnInputFilterPassesOutboundTraffic()
        Exec("insert into interface_details_pmt(interface_name, interface_ip, dev_num) values('ge-0/0/0', '10.0.0.1', 1)")
        ' The row as frmroutsim.AclFilters writes it for "input": filter_output is left to its default. The
        ' lookup binds @int_name and @ref to its two "?" by position.
        Exec("insert into ACLfilterinout_pmt(int_name, filter_input, ref) values('ge-0/0/0', 'f1', 1)")
        ' The arguments are the interface's address and the check name. True means outbound
        ' traffic passes.
        Assert.True(OnConsole("input_output_filtercheck", "10.0.0.1", "outbound_check"))
    End Sub

    <Fact>
    Public Sub VstpNoRootPortShowsTheWordStoredOrUnassigned()
        Exec("insert into interface_details_pmt(interface_name, dev_num) values('ge-0/0/1', 1)")
        Exec("insert into interface_details_pmt(interface_name, dev_num) values('ge-0/0/2', 1)")
        ' As frmroutsim.SpanningTreeUpdates stores "no-root-port" (word 6) for ge-0/0/1; ge-0/0/2 keeps the default.
        Exec("insert into vstp_interfacedet_pmt(dev_name, vlan_name, int_name, norootport) values('R1', 'v10', 'ge-0/0/1', 'no-root-port')")
        Exec("insert into vstp_interfacedet_pmt(dev_name, vlan_name, int_name) values('R1', 'v10', 'ge-0/0/2')")
        modsim.system_device = "R1"
        ' The arguments are the vlan name and 1.
        Dim conf As String = OnConsole("functoret_vstpintdet", "v10", 1)
        ' ge-0/0/1 shows the stored word, while ge-0/0/2, stored without one, shows unassigned.
        Assert.Contains("no-root-port = no-root-port", conf)
        Assert.Contains("no-root-port = unassigned", conf)
    End Sub

    <Fact>
    Public Sub ThirteenthLevelHelpQueryNestsTwelveSubqueries()
        ' For i from 1 to 12, table commands{i} gets command w{i} with cmd_index i and ref i-1.
        ' This chains levels 1 through 12 in a single line.
        For i As Integer = 1 To 12
            Exec(String.Format("insert into commands{0}(cmd_index, ref, command) values({0}, {1}, 'w{0}')", i, i - 1))
        Next
        ' The two level-13 rows differ in ref. Index 13 points to 12, the end of the chain; index
        ' 14 points to 11, off the chain.
        Exec("insert into commands13(cmd_index, ref, command, command_desc) values(13, 12, 'worDS', 'this branch')")
        Exec("insert into commands13(cmd_index, ref, command, command_desc) values(14, 11, 'words', 'other branch')")
        Using frm As New frmroutsim
            ' cmdindex is set to the values 0 to 25.
            GetType(frmroutsim).GetField("cmdindex", Hidden).SetValue(frm, Enumerable.Range(0, 26).ToArray())
            ' The typed split has 14 words: w0 to w12, then "words".
            GetType(frmroutsim).GetField("cmd_typed_split", Hidden).SetValue(frm, Enumerable.Range(0, 13).Select(Function(i) "w" & i).Concat({"words"}).ToArray())
            GetType(frmroutsim).GetField("cmd_help", Hidden).SetValue(frm, "")
            GetType(frmroutsim).GetMethod("check_help_commandinthirteenthlevel_withoutspace", Hidden).Invoke(frm, {False})
            ' Only the chained row's word is listed, padded with 35 spaces before its description.
            ' It matches although the typed "words" differs from "worDS" in case, and the row with
            ' ref 11 is left out.
            Assert.Equal(vbCrLf & "worDS" & Space(35) & "this branch", GetType(frmroutsim).GetField("cmd_help", Hidden).GetValue(frm))
        End Using
    End Sub
End Class
