' Builds a dialog of up to six module-slot drop-downs for the device model in drag_device_cat,
' fills them from an OLE DB join of device models, slot info and media info, and turns the user's
' picks into slot-address strings. On load, create_comboboxcontrols must run before
' load_slotdetails, because the latter fills and reveals the controls the former puts into two
' parallel arrays. load_slotdetails also blanks the first sixteen entries of interfaces_selected.
' cmdok_Click then writes one "slot#code" entry per chosen slot into that array and closes the
' form. Models outside the two handled groups keep hidden, unfilled controls.
Imports System.Data.OleDb
Public Class frmslotsel
    ''' <summary>
    ''' Parallel arrays: index i in both belongs to the same slot, and the entries are Nothing until
    ''' create_comboboxcontrols fills them.
    ''' </summary>
    Dim cmbpimslotsel() As ComboBox
    Dim lblpimslotsel() As Label

    Private Sub create_comboboxcontrols()
        ' Indices 0 to 5 give six slots, and later loops take this bound through UBound and Count.
        ReDim cmbpimslotsel(5)
        ReDim lblpimslotsel(5)
        Try
            Dim i As Integer = 0
            For i = 0 To 5
                cmbpimslotsel(i) = New ComboBox
                cmbpimslotsel(i).Name = "cmbpimslotsel" + CStr(i + 1)
                ' "(empty)" is the placeholder that cmdok_Click treats as no selection.
                cmbpimslotsel(i).Text = "(empty)"

                lblpimslotsel(i) = New Label
                lblpimslotsel(i).Name = "lblpimslotsel" + CStr(i + 1)
                If i = 0 Then
                    lblpimslotsel(i).Location = New Point(55, 64)
                    cmbpimslotsel(i).Location = New Point(55, 92)
                Else
                    lblpimslotsel(i).Left = lblpimslotsel(i - 1).Left
                    cmbpimslotsel(i).Left = cmbpimslotsel(i - 1).Left
                    ' Each label sits 10 pixels below the previous combo and its combo sits
                    ' directly under it, so with a combo height of 21 the second label's top is 92
                    ' + 21 + 10 = 123.
                    lblpimslotsel(i).Top = cmbpimslotsel(i - 1).Top + cmbpimslotsel(i - 1).Height + 10
                    cmbpimslotsel(i).Top = lblpimslotsel(i).Top + lblpimslotsel(i).Height
                End If
                ' All pairs start hidden, and load_slotdetails reveals only as many as the model's
                ' slot count.
                cmbpimslotsel(i).Visible = False
                lblpimslotsel(i).Visible = False
                cmbpimslotsel(i).Font = New Font("Arial", 10, FontStyle.Regular)
                lblpimslotsel(i).Font = New Font("Arial", 10, FontStyle.Regular)
                cmbpimslotsel(i).Size = New Size(192, 21)
                Me.Panel1.Controls.Add(cmbpimslotsel(i))
                Me.Panel1.Controls.Add(lblpimslotsel(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub frmslotsel_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        create_comboboxcontrols()
        load_slotdetails()
        booldoinvoke = False
    End Sub
    Private Sub load_slotdetails()
        Dim slotcount As Integer
        Dim mediatype As String
        Dim pimdes As String = ""
        Dim noofports As Integer
        Dim noofpimslots As Integer
        Try
            Dim pimslottype As String
            ' Models whose slots are labelled PIM and addressed as n/0 in cmdok_Click; the same
            ' list appears there, and the two must stay in step.
            If drag_device_cat = "J2320" Or drag_device_cat = "J2350" Or drag_device_cat = "J4350" Or drag_device_cat = "J6350" Or drag_device_cat = "SRX210" Or drag_device_cat = "SRX220" Or drag_device_cat = "SRX240" Then
                ' Columns come back as 0 model, 1 slot description, 2 slot count, 3 media type and
                ' 4 port count, one row per slot-info and media pairing for the chosen model.
                Dim cmdquery22 As New OleDbCommand("SELECT [Device_Models].[device_model], [PIM_SlotInfo].[pim_des],[PIM_SlotInfo].[noof_pimslots], [Media_Info].[media_type], [Media_Info].[noofports] FROM (Device_Models INNER JOIN PIM_SlotInfo ON [Device_Models].[device_id]=[PIM_SlotInfo].[devmodel_id]) INNER JOIN Media_Info ON [PIM_SlotInfo].[pim_id]=[Media_Info].[pimslot_id] where [Device_Models].[device_model] = ?", con)
                cmdquery22.Parameters.AddWithValue("@device_model", drag_device_cat)
                Using sdrquery As OleDbDataReader = cmdquery22.ExecuteReader()
                slotcount = 0
                While sdrquery.Read()
                    pimslottype = sdrquery.Item(1)
                    ' Fixed-Slot rows add no choice, and the values from the last non-fixed row
                    ' outlive the loop and feed the note text below.
                    If pimslottype <> "Fixed-Slot" Then
                        pimdes = sdrquery.Item(1)
                        noofports = sdrquery.Item(4)
                        noofpimslots = sdrquery.Item(2)
                        mediatype = sdrquery.Item(3)
                    Else
                        Continue While
                    End If
                    ' Every modular-slot row adds its description to each slot's list, so each slot
                    ' offers the same set of modules.
                    For slotcount = 0 To noofpimslots - 1
                        cmbpimslotsel(slotcount).Items.Add(pimdes)
                        cmbpimslotsel(slotcount).Visible = True
                        lblpimslotsel(slotcount).Visible = True
                        ' From the fourth slot (index 3) on, the pair is shown but disabled, so a
                        ' model reporting 4 slots shows a greyed fourth entry, in line with the
                        ' three-slot note below.
                        If slotcount >= 3 Then
                            cmbpimslotsel(slotcount).Enabled = False
                            lblpimslotsel(slotcount).Enabled = False
                        End If
                    Next
                End While
                End Using

                ' All six labels get PIM1 to PIM6, including hidden ones, so the numbering is
                ' 1-based here.
                For slotcount = 0 To UBound(lblpimslotsel)
                    lblpimslotsel(slotcount).Text = "PIM" & CStr(slotcount + 1)
                Next
                ' With 3 or fewer slots the note just states the count; with more it adds that
                ' only three are supported.
                If noofpimslots <= 3 Then
                    lblnote.Text = ipassign_dev & " has " & CStr(noofpimslots) & " PIM slot(s)"
                Else
                    lblnote.Text = "Note : " & ipassign_dev & " has " & CStr(noofpimslots) & " PIM slots " & vbCrLf & "However we support only 3 PIM slots"
                End If
                lblpimslotsel1.Text = "PIM Slot Selection for " & devicenet & "(" & ipassign_dev & ")"

            ElseIf drag_device_cat = "M7i" Then
                pimdes = ""
                noofports = 0
                noofpimslots = 0
                mediatype = ""
                pimslottype = ""
                ' PIC names are zero-based to match the 0/n addresses from cmdok_Click, and since
                ' the loop stops one short of the last index, only PIC0 to PIC4 are named.
                For slotcount = 0 To UBound(lblpimslotsel) - 1
                    lblpimslotsel(slotcount).Text = "PIC" & CStr(slotcount)
                Next
                Dim cmdquery22 As New OleDbCommand("SELECT [Device_Models].[device_model], [PIM_SlotInfo].[pim_des],[PIM_SlotInfo].[noof_pimslots], [Media_Info].[media_type], [Media_Info].[noofports] FROM (Device_Models INNER JOIN PIM_SlotInfo ON [Device_Models].[device_id]=[PIM_SlotInfo].[devmodel_id]) INNER JOIN Media_Info ON [PIM_SlotInfo].[pim_id]=[Media_Info].[pimslot_id] where [Device_Models].[device_model] = ?", con)
                cmdquery22.Parameters.AddWithValue("@device_model", drag_device_cat)
                Using sdrquery As OleDbDataReader = cmdquery22.ExecuteReader()

                While sdrquery.Read()
                    pimslottype = sdrquery.Item(1)
                    If pimslottype <> "Fixed-Slot" Then
                        pimdes = sdrquery.Item(1)
                        noofports = sdrquery.Item(4)
                        noofpimslots = sdrquery.Item(2)
                        mediatype = sdrquery.Item(3)
                    Else
                        Continue While
                    End If
                    For slotcount = 0 To CInt(noofpimslots) - 1
                        cmbpimslotsel(slotcount).Items.Add(pimdes)
                        cmbpimslotsel(slotcount).Visible = True
                        lblpimslotsel(slotcount).Visible = True
                        ' The cut-off here is strictly above 3, so the first four slots (indices 0
                        ' to 3) stay usable.
                        If slotcount > 3 Then
                            cmbpimslotsel(slotcount).Enabled = False
                            lblpimslotsel(slotcount).Enabled = False
                        End If
                    Next
                End While
                ' The PIC branch hides the note and puts the slot count in the heading instead.
                lblnote.Visible = False
                lblpimslotsel1.Text = "PIC Slot Selection for " & devicenet & "(" & ipassign_dev & "). It has " & CStr(noofpimslots) & " PIC slots"

                End Using

            End If
            ' Blanking these entries on load means slots left empty stay blank after OK.
            For slotcount = 0 To 15
                interfaces_selected(slotcount) = ""
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdok_Click(sender As System.Object, e As System.EventArgs) Handles cmdok.Click
        Dim arraylength As Integer
        Dim i As Integer
        Dim selnodes(5) As String
        ' Logical PIM numbers start at 1, giving 1/0, 2/0 up to 6/0.
        Dim pimsel_logical = 1
        Dim pimvaluesel As String
        If drag_device_cat = "J2320" Or drag_device_cat = "J2350" Or drag_device_cat = "J4350" Or drag_device_cat = "J6350" Or drag_device_cat = "SRX210" Or drag_device_cat = "SRX220" Or drag_device_cat = "SRX240" Then
            For i = 0 To lblpimslotsel.Count() - 1
                selnodes(i) = pimsel_logical & "/0"
                pimsel_logical = pimsel_logical + 1
            Next
        ElseIf drag_device_cat = "M7i" Then
            For i = 0 To lblpimslotsel.Count() - 1
                ' M7i slots are addressed 0/0 to 0/5.
                selnodes(i) = "0/" & CStr(i)
            Next
        End If
        For arraylength = 0 To cmbpimslotsel.Count() - 1
            pimvaluesel = cmbpimslotsel(arraylength).Text

            ' The placeholder and a blank entry both mean no module in this slot, so its output
            ' entry stays blank.
            If pimvaluesel <> "(empty)" And pimvaluesel <> "" Then
                ' Maps display names to short codes; two pairs share a code ("2-se" and "1-ge"),
                ' and any name not listed passes through unchanged.
                If pimvaluesel = "2-port T1 PIM" Then
                    pimvaluesel = "2-t1"
                ElseIf pimvaluesel = "2-port E1 PIM" Then
                    pimvaluesel = "2-e1"
                ElseIf pimvaluesel = "2-port Synchronous Serial PIM" Then
                    pimvaluesel = "2-se"
                ElseIf pimvaluesel = "1-port DS3(T3) PIM" Then
                    pimvaluesel = "1-t3"
                ElseIf pimvaluesel = "2-port FE PIM" Then
                    pimvaluesel = "2-fe"
                ElseIf pimvaluesel = "2-port Sonet PIC" Then
                    pimvaluesel = "2-so"
                ElseIf pimvaluesel = "2-port Serial PIC" Then
                    pimvaluesel = "2-se"
                ElseIf pimvaluesel = "4-port FE PIC" Then
                    pimvaluesel = "4-fe"
                ElseIf pimvaluesel = "1-port Gigabit Ethernet PIC" Then
                    pimvaluesel = "1-ge"
                ElseIf pimvaluesel = "1-port T1 PIM" Then
                    pimvaluesel = "1-t1"
                ElseIf pimvaluesel = "1-port E1 PIM" Then
                    pimvaluesel = "1-e1"
                ElseIf pimvaluesel = "1-port Synchronous Serial PIM" Then
                    pimvaluesel = "1-se"
                ElseIf pimvaluesel = "1-port Gigabit Ethernet SFP" Then
                    pimvaluesel = "1-ge"
                End If
                ' Output index matches slot index, so choosing "2-port T1 PIM" in the first slot
                ' of an SRX210 stores "1/0#2-t1" in interfaces_selected(0).
                interfaces_selected(arraylength) = selnodes(arraylength) & "#" & pimvaluesel
            End If
        Next
        ' Closing ends the dialog only after every slot has been written.
        Me.Close()

    End Sub

End Class
