Imports System.Data.OleDb
''' <summary>
''' Lets the user choose a module for each PIM, GPIM and XPIM slot of an SRX550 or SRX650. When the
''' button is clicked, it writes one "slot#code" string per chosen module into the shared
''' interfaces_selected array and then closes. The device model comes from drag_device_cat, and
''' queries run on the connection con.
''' </summary>
Public Class frmslotsel1
    ''' <summary>
    ''' The six PIM combo boxes and their labels, built at load. The fetches add items to them and
    ''' show them, and procto_sel_pimslot reads their Text.
    ''' </summary>
    Dim cmbpimslotsel() As ComboBox
    Dim lblpimslotsel() As Label
    ''' <summary>
    ''' The eight GPIM pairs. The index of each pair is its row position in grpgpim.
    ''' </summary>
    Dim cmbgpimslotsel() As ComboBox
    Dim lblgpimslotsel() As Label
    ''' <summary>
    ''' The two XPIM pairs. Index 0 and index 1 map to the two XPIM slot numbers computed per model.
    ''' </summary>
    Dim cmbxpimslotsel() As ComboBox
    Dim lblxpimslotsel() As Label
    ''' <summary>
    ''' The next free index in interfaces_selected. It is reset to 0 on each button click and
    ''' advanced by each procto_ method as it stores a code.
    ''' </summary>
    Dim intarrcnt As Integer
    ''' <summary>
    ''' Builds the controls first, then fills them. The fetches run in PIM, GPIM, XPIM order, which
    ''' decides which text lblnote ends up showing.
    ''' </summary>
    Private Sub frmslotsel1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo boxes must exist before the fetches add items to them and show them.
        create_pimselection_combobox()
        create_gpimselection_combobox()
        create_xpimselection_combobox()
        fetch_pimslotdetails()
        fetch_gpimslotdetails()
        fetch_xpimslotdetails()
        ' Cleared only after all three fetches have run, even when one of them failed and showed a
        ' message box.
        booldoinvoke = False
    End Sub

    ''' <summary>
    ''' Builds six hidden label/combo pairs, indices 0 to 5, inside grppim; fetch_pimslotdetails
    ''' later reveals only the ones the model has.
    ''' </summary>
    Private Sub create_pimselection_combobox()
        ' VB upper bounds are inclusive, so ReDim (5) gives six elements, indices 0 to 5.
        ReDim cmbpimslotsel(5)
        ReDim lblpimslotsel(5)
        Try
            Dim indx_n As Integer = 0
            ' Each later row is stacked under the one before, so row 0 must be placed first.
            Do
                cmbpimslotsel(indx_n) = New ComboBox()
                ' The names are 1-based, so index 0 is named cmbpimslotsel1.
                cmbpimslotsel(indx_n).Name = "cmbpimslotsel" & indx_n + 1
                ' procto_sel_pimslot treats this placeholder text as no selection. It stays in
                ' place until the user picks or types something.
                cmbpimslotsel(indx_n).Text = "(empty)"
                lblpimslotsel(indx_n) = New Label()
                lblpimslotsel(indx_n).Name = "lblpimslotsel" & indx_n + 1
                If indx_n = 0 Then
                    ' The label is placed 3 pixels left of its combo box and sits above it, at y
                    ' 30 against the combo box's y 58.
                    lblpimslotsel(indx_n).Location = New System.Drawing.Point(17, 30)
                    cmbpimslotsel(indx_n).Location = New System.Drawing.Point(20, 58)
                Else
                    lblpimslotsel(indx_n).Left = lblpimslotsel(indx_n - 1).Left
                    cmbpimslotsel(indx_n).Left = cmbpimslotsel(indx_n - 1).Left
                    ' The next label sits 10 pixels below the bottom of the previous combo box,
                    ' and its combo box sits directly under that label.
                    lblpimslotsel(indx_n).Top = cmbpimslotsel(indx_n - 1).Top + cmbpimslotsel(indx_n - 1).Height + 10
                    ' The previous combo box had its Font and Size set in the previous pass, but
                    ' this label's Height is read before its own Arial font is applied below.
                    cmbpimslotsel(indx_n).Top = lblpimslotsel(indx_n).Top + lblpimslotsel(indx_n).Height
                End If
                ' Kept hidden until a fetch finds a module for this slot.
                cmbpimslotsel(indx_n).Visible = False
                lblpimslotsel(indx_n).Visible = False
                cmbpimslotsel(indx_n).Font = New System.Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
                lblpimslotsel(indx_n).Font = New System.Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
                ' Width 192 for PIM and GPIM boxes. The XPIM boxes use 205.
                cmbpimslotsel(indx_n).Size = New System.Drawing.Size(192, 21)
                ' Adding the controls to the group box makes their Location relative to grppim,
                ' not to the form.
                grppim.Controls.Add(cmbpimslotsel(indx_n))
                grppim.Controls.Add(lblpimslotsel(indx_n))
                indx_n = indx_n + 1
            Loop Until indx_n > 5
        Catch ex As Exception
            ' A failure shows its message and ends the loop, so pairs not yet built stay Nothing
            ' in the arrays.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Eight GPIM pairs, indices 0 to 7, laid out the same way inside grpgpim.
    ''' </summary>
    Private Sub create_gpimselection_combobox()
        ' Eight elements, indices 0 to 7.
        ReDim cmbgpimslotsel(7)
        ReDim lblgpimslotsel(7)
        Try
            Dim indx_n As Integer = 0
            Do
                cmbgpimslotsel(indx_n) = New ComboBox()
                cmbgpimslotsel(indx_n).Name = "cmbgpimslotsel" & indx_n + 1
                cmbgpimslotsel(indx_n).Text = "(empty)"
                lblgpimslotsel(indx_n) = New Label()
                lblgpimslotsel(indx_n).Name = "lblgpimslotsel" & indx_n + 1
                If indx_n = 0 Then
                    ' The first GPIM row starts higher than the PIM one, at y 27 and 49 instead of
                    ' 30 and 58.
                    lblgpimslotsel(indx_n).Location = New System.Drawing.Point(15, 27)
                    cmbgpimslotsel(indx_n).Location = New System.Drawing.Point(18, 49)
                Else
                    lblgpimslotsel(indx_n).Left = lblgpimslotsel(indx_n - 1).Left
                    cmbgpimslotsel(indx_n).Left = cmbgpimslotsel(indx_n - 1).Left
                    lblgpimslotsel(indx_n).Top = cmbgpimslotsel(indx_n - 1).Top + cmbgpimslotsel(indx_n - 1).Height + 10
                    cmbgpimslotsel(indx_n).Top = lblgpimslotsel(indx_n).Top + lblgpimslotsel(indx_n).Height
                End If
                cmbgpimslotsel(indx_n).Visible = False
                lblgpimslotsel(indx_n).Visible = False
                cmbgpimslotsel(indx_n).Font = New System.Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
                lblgpimslotsel(indx_n).Font = New System.Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
                cmbgpimslotsel(indx_n).Size = New System.Drawing.Size(192, 21)
                grpgpim.Controls.Add(cmbgpimslotsel(indx_n))
                grpgpim.Controls.Add(lblgpimslotsel(indx_n))
                indx_n = indx_n + 1
            Loop Until indx_n > 7
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only two XPIM pairs, indices 0 and 1, matching the two XPIM slots named in the GPIM note.
    ''' </summary>
    Private Sub create_xpimselection_combobox()
        ' Two elements, indices 0 and 1.
        ReDim cmbxpimslotsel(1)
        ReDim lblxpimslotsel(1)
        Try
            Dim indx_n As Integer = 0
            Do
                cmbxpimslotsel(indx_n) = New ComboBox()
                cmbxpimslotsel(indx_n).Name = "cmbxpimslotsel" & indx_n + 1
                cmbxpimslotsel(indx_n).Text = "(empty)"
                lblxpimslotsel(indx_n) = New Label()
                lblxpimslotsel(indx_n).Name = "lblxpimslotsel" & indx_n + 1
                If indx_n = 0 Then
                    lblxpimslotsel(indx_n).Location = New System.Drawing.Point(15, 27)
                    cmbxpimslotsel(indx_n).Location = New System.Drawing.Point(18, 49)
                Else
                    lblxpimslotsel(indx_n).Left = lblxpimslotsel(indx_n - 1).Left
                    cmbxpimslotsel(indx_n).Left = cmbxpimslotsel(indx_n - 1).Left
                    lblxpimslotsel(indx_n).Top = cmbxpimslotsel(indx_n - 1).Top + cmbxpimslotsel(indx_n - 1).Height + 10
                    cmbxpimslotsel(indx_n).Top = lblxpimslotsel(indx_n).Top + lblxpimslotsel(indx_n).Height
                End If
                cmbxpimslotsel(indx_n).Visible = False
                lblxpimslotsel(indx_n).Visible = False
                cmbxpimslotsel(indx_n).Font = New System.Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
                lblxpimslotsel(indx_n).Font = New System.Drawing.Font("Arial", 10, Drawing.FontStyle.Regular)
                ' The XPIM boxes are 13 pixels wider than the PIM and GPIM boxes.
                cmbxpimslotsel(indx_n).Size = New System.Drawing.Size(205, 21)
                grpxpim.Controls.Add(cmbxpimslotsel(indx_n))
                grpxpim.Controls.Add(lblxpimslotsel(indx_n))
                indx_n = indx_n + 1
            Loop Until indx_n > 1
        Catch ex As Exception
            ' As with the other builders, a failure leaves the unbuilt XPIM entries as Nothing.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the PIM lists for the dragged model and writes the PIM note. Other models skip the
    ''' query, so every PIM pair stays hidden and unlabelled.
    ''' </summary>
    Private Sub fetch_pimslotdetails()
        Dim ctr As Integer
        Dim strx As String
        Dim retmedi As String = ""
        Dim noofports As Integer
        Dim noofpimslots As Integer
        Try
            If drag_device_cat = "SRX550" Or drag_device_cat = "SRX650" Then
                ' OLE DB matches parameters by position, not by name, so the single ? takes the
                ' one value added below.
                Dim cmdstocklist As New OleDbCommand("SELECT [Device_Models].[device_model], [PIM_SlotInfo].[pim_des],[PIM_SlotInfo].[noof_pimslots], [Media_Info].[media_type], [Media_Info].[noofports] FROM (Device_Models INNER JOIN PIM_SlotInfo ON [Device_Models].[device_id]=[PIM_SlotInfo].[devmodel_id]) INNER JOIN Media_Info ON [PIM_SlotInfo].[pim_id]=[Media_Info].[pimslot_id] where [Device_Models].[device_model] = ?", con)
                ' Passes the model name as a value rather than joining it into the SQL text.
                cmdstocklist.Parameters.AddWithValue("@device_model", drag_device_cat)
                Dim drstocklist As OleDbDataReader
                ' con must already be open. ExecuteReader throws otherwise, which lands in the
                ' Catch below.
                drstocklist = cmdstocklist.ExecuteReader()
                ' The inner joins give one reader row per PIM_SlotInfo and Media_Info match. A
                ' module with two media rows is therefore read, and added, twice.
                Dim typeresult As String
                ctr = 0
                Do While drstocklist.Read()
                    ' Column 1 is pim_des, the module name. A DBNull here cannot convert to String
                    ' and ends in the Catch.
                    typeresult = drstocklist(1)
                    ' A Fixed-Slot row leaves these variables as they were and adds nothing to the
                    ' slot lists.
                    If typeresult <> "Fixed-Slot" Then
                        retmedi = drstocklist(1)
                        noofports = drstocklist(4)
                        ' noof_pimslots is read on every non-fixed row, so the note below uses the
                        ' value from the last such row.
                        noofpimslots = drstocklist(2)
                        strx = drstocklist(3)
                    End If
                    If typeresult <> "Fixed-Slot" Then
                    ' Every module row is added to every slot's list, so each slot offers all
                    ' modules for the model. A noof_pimslots above 6 would run past the six combo
                    ' boxes and end in the Catch.
                    For ctr = 0 To noofpimslots - 1
                        ' Example: if noofpimslots is 6, boxes 0 to 5 each get the name, and boxes
                        ' 3 to 5 are hidden again at once.
                        cmbpimslotsel(ctr).Items.Add(retmedi)
                        cmbpimslotsel(ctr).Visible = True
                        lblpimslotsel(ctr).Visible = True
                        ' Only slots 0 to 2 stay visible, which is the three-slot limit stated in
                        ' the note.
                        If ctr >= 3 Then
                            cmbpimslotsel(ctr).Visible = False
                            lblpimslotsel(ctr).Visible = False
                        End If
                    Next
                    End If
                Loop
                drstocklist.Close()
                ' UBound is 5, so all six labels get PIM1 to PIM6, including hidden ones.
                For ctr = 0 To UBound(lblpimslotsel)
                    lblpimslotsel(ctr).Text = "PIM" & ctr + 1
                Next
                ' Example: SRX650 with 6 PIM slots gives the second note, which states that only 3
                ' are supported.
                If noofpimslots <= 3 Then
                    ' If every row is Fixed-Slot or none is returned, noofpimslots stays 0 and the
                    ' note reads "has 0 PIM slot(s)".
                    lblnote.Text = ipassign_dev & " has " & noofpimslots & " PIM slot(s)"
                Else
                    lblnote.Text = "Note : " & ipassign_dev & " has " & noofpimslots & " PIM slots " & vbNewLine & "However we support only 3 PIM slots"
                End If
            End If
            ' Clears all 16 selection codes so a reopened form starts with no earlier choices.
            For ctr = 0 To 15
                ' interfaces_selected must hold at least 16 entries, or the Catch fires here.
                interfaces_selected(ctr) = ""
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the two XPIM lists from the same GPIM query, keeping only rows whose XPIM column is
    ''' true, and sets the XPIM slot labels.
    ''' </summary>
    Private Sub fetch_xpimslotdetails()
        Dim ctr As Integer
        Dim strx As String
        Dim retmedi As String = ""
        Dim noofports As Integer
        Dim noofpimslots As Integer
        Try
            If drag_device_cat = "SRX550" Or drag_device_cat = "SRX650" Then
                ' The column order differs from the PIM query. Column 3 is the XPIM flag, 4 is
                ' media_type and 5 is noofports.
                Dim cmdstocklist As New OleDbCommand("SELECT [Device_Models].[device_model], [GPIM_SlotInfo].[gpim_des],[GPIM_SlotInfo].[noof_gpimslots],[GPIM_SlotInfo].[XPIM], [Media_Info1].[media_type], [Media_Info1].[noofports] FROM (Device_Models INNER JOIN GPIM_SlotInfo ON [Device_Models].[device_id]=[GPIM_SlotInfo].[devmodel_id]) INNER JOIN Media_Info1 ON [GPIM_SlotInfo].[gpim_id]=[Media_Info1].[pimslot_id] where [Device_Models].[device_model] = ?", con)
                cmdstocklist.Parameters.AddWithValue("@device_model", drag_device_cat)
                Dim drstocklist As OleDbDataReader
                drstocklist = cmdstocklist.ExecuteReader()
                Dim typeresult As String
                Dim xpimflag As Boolean
                ctr = 0
                ' Used only by the SRX650 label arithmetic below.
                Dim rowcntxd As Integer = 0
                Do While drstocklist.Read()
                    typeresult = drstocklist(1)
                    If typeresult <> "Fixed-Slot" Then
                        retmedi = drstocklist(1)
                        noofports = drstocklist(5)
                        noofpimslots = drstocklist(2)
                        strx = drstocklist(4)
                        ' The XPIM column is converted to Boolean. It decides whether
                        ' fetch_xpimslotdetails or fetch_gpimslotdetails takes the row.
                        xpimflag = drstocklist(3)
                    End If
                    ' Only rows flagged XPIM feed the two XPIM boxes; fetch_gpimslotdetails takes
                    ' the rest.
                    If xpimflag = True Then
                        ' Both XPIM boxes get every XPIM module, whatever the slot count in the
                        ' row.
                        For ctr = 0 To 1
                            cmbxpimslotsel(ctr).Items.Add(retmedi)
                            cmbxpimslotsel(ctr).Visible = True
                            lblxpimslotsel(ctr).Visible = True
                        Next
                    End If
                Loop
                drstocklist.Close()
                rowcntxd = 0
                ' SRX550 gives (0+1)*3 = PIM3 and (1+1)*3 = PIM6. SRX650 gives (0+1+0)*2 = PIM2
                ' and (1+1+1)*2 = PIM6, matching slots 2 and 6 in the note.
                For ctr = 0 To UBound(lblxpimslotsel)
                    If drag_device_cat = "SRX550" Then
                        lblxpimslotsel(ctr).Text = "PIM" & (ctr + 1) * 3 ' For 16+8 configuration
                    ElseIf drag_device_cat = "SRX650" Then
                        ' rowcntxd equals ctr on each pass, so the multiplier is 2*ctr+1.
                        lblxpimslotsel(ctr).Text = "PIM" & (ctr + 1 + rowcntxd) * 2 ' For 16+8 configuration(speacial case in SRX650)
                        rowcntxd = rowcntxd + 1
                    End If
                Next
            End If
            ' Repeats the clearing done by the other fetches. Any one of them reaching here leaves
            ' the 16 entries empty.
            For ctr = 0 To 15
                interfaces_selected(ctr) = ""
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Outside the Try, so the title is set even when the query fails.
        lblpimslotsel1.Text = "PIM and GPIM/XPIM Slot Selection for " & devicenet & "(" & ipassign_dev & ")"
    End Sub
    ''' <summary>
    ''' Fills the GPIM lists from rows not flagged XPIM and writes the GPIM note. It runs between
    ''' the PIM and XPIM fetches.
    ''' </summary>
    Private Sub fetch_gpimslotdetails()
        Dim ctr As Integer
        Dim strx As String
        Dim retmedi As String = ""
        Dim noofports As Integer
        Dim noofgpimslots As Integer
        Dim strd As String = ""
        Try
            If drag_device_cat = "SRX550" Or drag_device_cat = "SRX650" Then
                Dim cmdstocklist As New OleDbCommand("SELECT [Device_Models].[device_model], [GPIM_SlotInfo].[gpim_des],[GPIM_SlotInfo].[noof_gpimslots],[GPIM_SlotInfo].[XPIM], [Media_Info1].[media_type], [Media_Info1].[noofports] FROM (Device_Models INNER JOIN GPIM_SlotInfo ON [Device_Models].[device_id]=[GPIM_SlotInfo].[devmodel_id]) INNER JOIN Media_Info1 ON [GPIM_SlotInfo].[gpim_id]=[Media_Info1].[pimslot_id] where [Device_Models].[device_model] = ?", con)
                cmdstocklist.Parameters.AddWithValue("@device_model", drag_device_cat)
                Dim drstocklist As OleDbDataReader
                drstocklist = cmdstocklist.ExecuteReader()
                Dim typeresult As String
                ' xpimflag starts False, so rows before the first non-fixed row count as GPIM.
                Dim xpimflag As Boolean
                ctr = 0
                Do While drstocklist.Read()
                    typeresult = drstocklist(1)
                    If typeresult <> "Fixed-Slot" Then
                        retmedi = drstocklist(1)
                        noofports = drstocklist(5)
                        noofgpimslots = drstocklist(2)
                        strx = drstocklist(4)
                        xpimflag = drstocklist(3)
                    End If
                    ' Non-XPIM rows fill the GPIM boxes; again only the first three are shown.
                    If xpimflag = False Then
                        ' Example: noofgpimslots 4 fills boxes 0 to 3, then hides box 3, leaving
                        ' three shown.
                        For ctr = 0 To noofgpimslots - 1
                            cmbgpimslotsel(ctr).Items.Add(retmedi)
                            cmbgpimslotsel(ctr).Visible = True
                            lblgpimslotsel(ctr).Visible = True
                            If ctr >= 3 Then
                                cmbgpimslotsel(ctr).Visible = False
                                lblgpimslotsel(ctr).Visible = False
                            End If
                        Next
                    End If
                Loop
                drstocklist.Close()
                For ctr = 0 To UBound(lblgpimslotsel)
                    ' UBound is 7, so the labels run PIM1 to PIM8.
                    lblgpimslotsel(ctr).Text = "PIM" & ctr + 1
                Next
                ' strd is appended only in the note for more than three GPIM slots.
                If drag_device_cat = "SRX550" Then
                    strd = "SRX550 services gateway uses 2 XPIM slots , slot 3 and 6"
                ElseIf drag_device_cat = "SRX650" Then
                    strd = "SRX650 services gateway uses 2 XPIM slots , slot 2 and 6"
                End If
                ' Runs after fetch_pimslotdetails, so this GPIM text replaces the PIM note on the
                ' label.
                If noofgpimslots <= 3 Then
                    ' fetch_xpimslotdetails never writes lblnote, so this GPIM text is what the
                    ' form shows.
                    lblnote.Text = ipassign_dev & " has " & noofgpimslots & " GPIM slot(s) or XPIM combinations"
                Else
                    lblnote.Text = "Note : " & ipassign_dev & " has " & noofgpimslots & " GPIM or multiple GPIM and XPIM combinations" & vbNewLine & vbNewLine & "However we support only 3 GPIM / XPIM slots and Only 16 ports are supported out of 24 ports" & vbNewLine & vbNewLine & strd
                End If
            End If
            For ctr = 0 To 15
                interfaces_selected(ctr) = ""
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' fetch_xpimslotdetails sets the same title again afterwards, so the last one to run has
        ' no visible effect on the text.
        lblpimslotsel1.Text = "PIM and GPIM/XPIM Slot Selection for " & devicenet & "(" & ipassign_dev & ")"
    End Sub

    ''' <summary>
    ''' Turns the visible combo box choices into slot codes, then closes the form.
    ''' </summary>
    Private Sub butselandclose_Click(sender As System.Object, e As System.EventArgs) Handles butselandclose.Click
        ' The three procto_ calls append in PIM, GPIM, XPIM order from index 0. At most 6 + 8 + 2
        ' = 16 codes, which fits indices 0 to 15.
        intarrcnt = 0

        ' The call order sets the order of codes in interfaces_selected: PIM first, then GPIM,
        ' then XPIM.
        procto_sel_pimslot()
        procto_sel_gpimslot()
        procto_sel_xpimslot()
        ' Entries past intarrcnt keep the empty strings set by the fetches at load.
        Close()
    End Sub
    ''' <summary>
    ''' Stores one code per PIM box whose text is neither "(empty)" nor blank.
    ''' </summary>
    Private Sub procto_sel_pimslot()

        ' Slot prefixes run 1/0 to 6/0 for SRX550 and SRX650, one per PIM row. Example: row index
        ' 2 set to "2-port T1 PIM" stores "3/0#2-t1".
        Dim arrpim(5) As String
        Dim mtitlepim As Integer
        If drag_device_cat = "SRX550" Or drag_device_cat = "SRX650" Then
            mtitlepim = 1
            ' Count on the label array is 6, giving prefixes 1/0 to 6/0.
            For indx_n As Integer = 0 To lblpimslotsel.Count - 1
                arrpim(indx_n) = mtitlepim & "/" & 0
                mtitlepim = mtitlepim + 1
            Next
        End If
        ' Hidden boxes still count, but they hold "(empty)" unless changed, so they add nothing.
        For indx_n As Integer = 0 To cmbpimslotsel.Count - 1
            Dim strtex As String = cmbpimslotsel(indx_n).Text
            ' "(empty)" is the placeholder text set at creation; it and a blank box both mean no
            ' module chosen.
            If Not (strtex = "(empty)" Or strtex = "") Then
                ' Names not listed here pass through unchanged as the stored code.
                If strtex = "2-port T1 PIM" Then
                    strtex = "2-t1"
                ElseIf strtex = "2-port E1 PIM" Then
                    strtex = "2-e1"
                ElseIf strtex = "2-port Synchronous Serial PIM" Then
                    strtex = "2-se"
                ElseIf strtex = "1-port DS3(T3) PIM" Then
                    strtex = "1-t3"
                ElseIf strtex = "2-port FE PIM" Then
                    strtex = "2-fe"
                ElseIf strtex = "2-port Sonet PIC" Then
                    strtex = "2-so"
                ElseIf strtex = "2-port Serial PIC" Then
                    ' This shares "2-se" with the 2-port synchronous serial PIM, just as both
                    ' gigabit entries below share "1-ge".
                    strtex = "2-se"
                ElseIf strtex = "4-port FE PIC" Then
                    strtex = "4-fe"
                ElseIf strtex = "1-port Gigabit Ethernet PIC" Then
                    strtex = "1-ge"
                ElseIf strtex = "1-port T1 PIM" Then
                    strtex = "1-t1"
                ElseIf strtex = "1-port E1 PIM" Then
                    strtex = "1-e1"
                ElseIf strtex = "1-port Synchronous Serial PIM" Then
                    strtex = "1-se"
                ElseIf strtex = "1-port Gigabit Ethernet SFP" Then
                    strtex = "1-ge"
                End If
                ' Each stored code has the form prefix#code. Example: the first box set to "2-port
                ' FE PIM" stores "1/0#2-fe".
                interfaces_selected(intarrcnt) = arrpim(indx_n) & "#" & strtex
                intarrcnt = intarrcnt + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same process for the GPIM boxes. The prefix is taken from the box's row index, not from a
    ''' physical slot number.
    ''' </summary>
    Private Sub procto_sel_gpimslot()

        ' Holds indices 0 to 5, filled from the six PIM labels.
        Dim arrgpim(5) As String
        Dim mtitlepim As Integer
        If drag_device_cat = "SRX550" Or drag_device_cat = "SRX650" Then
            mtitlepim = 1
            ' The prefix count follows the six PIM labels, giving prefixes 1/0 to 6/0.
            For indx_n As Integer = 0 To lblpimslotsel.Count - 1
                arrgpim(indx_n) = mtitlepim & "/" & 0
                mtitlepim = mtitlepim + 1
            Next
        End If
        For indx_n As Integer = 0 To cmbgpimslotsel.Count - 1
            Dim strtexg As String = cmbgpimslotsel(indx_n).Text
            If Not (strtexg = "(empty)" Or strtexg = "") Then
                ' Any GPIM name not listed here is stored as its full text.
                If strtexg = "2-port CT1 GPIM" Then
                    strtexg = "2-ct1"
                ElseIf strtexg = "2-port CE1 GPIM" Then
                    strtexg = "2-ce1"
                ElseIf strtexg = "4-port CT1 GPIM" Then
                    strtexg = "4-ct1"
                ElseIf strtexg = "4-port CE1 GPIM" Then
                    strtexg = "4-ce1"
                ElseIf strtexg = "8-port Serial GPIM" Then
                    strtexg = "8-se"
                ElseIf strtexg = "1-port DS3(T3) GPIM" Then
                    strtexg = "1-t3"
                End If
                ' Example: the GPIM box at index 1 set to "4-port CE1 GPIM" stores "2/0#4-ce1".
                interfaces_selected(intarrcnt) = arrgpim(indx_n) & "#" & strtexg
                intarrcnt = intarrcnt + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stores codes for the two XPIM boxes, using per-model slot prefixes instead of row positions.
    ''' </summary>
    Private Sub procto_sel_xpimslot()


        ' Only indices 0 and 1 are filled, one per XPIM label.
        Dim arrxpim(5) As String
        Dim mtitlepim As Integer
        ' SRX550 starts at 3 and doubles, giving 3/0 and 6/0. SRX650 starts at 2 and triples,
        ' giving 2/0 and 6/0. These match the XPIM slot labels.
        If drag_device_cat = "SRX550" Or drag_device_cat = "SRX650" Then
            If drag_device_cat = "SRX550" Then
                mtitlepim = 3
            ElseIf drag_device_cat = "SRX650" Then
                mtitlepim = 2
            End If
            ' lblxpimslotsel has two entries, so the multiplier is applied twice, but only the
            ' first two values are stored.
            For indx_n As Integer = 0 To lblxpimslotsel.Count - 1
                arrxpim(indx_n) = mtitlepim & "/" & 0    ' SRX550 slot 3 & 6
                If drag_device_cat = "SRX550" Then
                    mtitlepim = mtitlepim * 2           'for 16+8 configuration
                ElseIf drag_device_cat = "SRX650" Then
                    mtitlepim = mtitlepim * 3           'for 16+8 configuration
                End If
            Next
        End If
        For indx_n As Integer = 0 To cmbxpimslotsel.Count - 1
            Dim strtexg As String = cmbxpimslotsel(indx_n).Text
            If Not (strtexg = "(empty)" Or strtexg = "") Then
                If strtexg = "8-port Gigabit Ethernet SFP XPIM" Then
                    strtexg = "8-ge"
                ElseIf strtexg = "16-port Gigabit Ethernet XPIM" Then
                    strtexg = "16-ge"
                ElseIf strtexg = "24-port Gigabit Ethernet XPIM" Then
                    ' The 24-port XPIM is stored with the 16-port code, in line with the 16-of-24
                    ' port limit stated in the GPIM note.
                    strtexg = "16-ge"
                ElseIf strtexg = "2-port 10-Gigabit Ethernet XPIM" Then
                    strtexg = "2-xe"
                End If
                ' Example: on an SRX650, the second XPIM box set to "2-port 10-Gigabit Ethernet
                ' XPIM" stores "6/0#2-xe".
                interfaces_selected(intarrcnt) = arrxpim(indx_n) & "#" & strtexg
                intarrcnt = intarrcnt + 1
            End If
        Next
    End Sub
End Class
