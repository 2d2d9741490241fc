' Builds a PIC slot picker at load time: two group boxes each get four label-and-combo pairs, one
' per PIC slot of FPC0 and FPC1, stacked in a column. Every combo is filled with the same PIM
' descriptions, read from the database for the current device model, and the shared
' interfaces_selected array is cleared. When the select button is clicked, each filled slot is
' written back to that array as a slot address plus a short PIC code, and the form closes.
Imports System.IO.File
Imports System.IO.Stream
Imports System.IO.FileStream
Public Class frmfpcselect
    ''' <summary>
    ''' Each of these arrays is sized to five entries, but only indices 0 to 3 hold controls; loops
    ''' elsewhere stop at UBound - 1, so the empty last entry is never touched.
    ''' </summary>
    Dim cmbfpc0() As ComboBox
    Dim lblfpc0() As Label
    Dim cmbfpc1() As ComboBox
    Dim lblfpc1() As Label


    Private Sub create_comboboxandlablesfor_fpc0()
        ReDim cmbfpc0(4)
        ReDim lblfpc0(4)

        ' Only slot 0 gets fixed coordinates. Each later label sits 10 pixels below the previous
        ' combo's bottom edge, and its combo sits flush under that label, so the column follows
        ' whatever heights the font produces.
        For zz As Integer = 0 To 3
            cmbfpc0(zz) = New ComboBox
            lblfpc0(zz) = New Label
            cmbfpc0(zz).Name = "cmbfpc0pic" + CStr(zz)
            lblfpc0(zz).Name = "lblfpc0pic" + CStr(zz)
            cmbfpc0(zz).Text = "(empty)"
            lblfpc0(zz).Text = "PIC" + CStr(zz)
            If zz = 0 Then
                lblfpc0(zz).Location = New Point(16, 28)
                cmbfpc0(zz).Location = New Point(16, 52)
            Else

                lblfpc0(zz).Left = lblfpc0(zz - 1).Left
                cmbfpc0(zz).Left = cmbfpc0(zz - 1).Left
                lblfpc0(zz).Top = cmbfpc0(zz - 1).Top + cmbfpc0(zz - 1).Height + 10
                cmbfpc0(zz).Top = lblfpc0(zz).Top + lblfpc0(zz).Height
            End If
            cmbfpc0(zz).Visible = True
            lblfpc0(zz).Visible = True
            lblfpc0(zz).AutoSize = True
            lblfpc0(zz).Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
            cmbfpc0(zz).Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
            cmbfpc0(zz).Size = New Size(192, 21)

            grpfpc1.Controls.Add(lblfpc0(zz))
            grpfpc1.Controls.Add(cmbfpc0(zz))
        Next


    End Sub

    ''' <summary>
    ''' This uses the same layout as the FPC0 routine, but its controls go into grpfpc2 instead of
    ''' grpfpc1.
    ''' </summary>
    Private Sub create_comboboxandlablesfor_fpc1()
        ReDim cmbfpc1(4)
        ReDim lblfpc1(4)

        For zz As Integer = 0 To 3
            cmbfpc1(zz) = New ComboBox
            lblfpc1(zz) = New Label
            cmbfpc1(zz).Name = "cmbfpc1pic" + CStr(zz)
            lblfpc1(zz).Name = "lblfpc1pic" + CStr(zz)
            cmbfpc1(zz).Text = "(empty)"
            lblfpc1(zz).Text = "PIC" + CStr(zz)
            If zz = 0 Then
                lblfpc1(zz).Location = New Point(16, 28)
                cmbfpc1(zz).Location = New Point(16, 52)
            Else

                lblfpc1(zz).Left = lblfpc1(zz - 1).Left
                cmbfpc1(zz).Left = cmbfpc1(zz - 1).Left
                lblfpc1(zz).Top = cmbfpc1(zz - 1).Top + cmbfpc1(zz - 1).Height + 10
                cmbfpc1(zz).Top = lblfpc1(zz).Top + lblfpc1(zz).Height
            End If
            cmbfpc1(zz).Visible = True
            lblfpc1(zz).Visible = True
            lblfpc1(zz).AutoSize = True
            lblfpc1(zz).Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
            cmbfpc1(zz).Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
            cmbfpc1(zz).Size = New Size(192, 21)

            grpfpc2.Controls.Add(lblfpc1(zz))
            grpfpc2.Controls.Add(cmbfpc1(zz))
        Next
    End Sub


    Private Sub frmfpcselect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        create_comboboxandlablesfor_fpc0()
        create_comboboxandlablesfor_fpc1()
        ' fill_thecombobox walks the arrays the two calls above allocate, so it must come after
        ' them.
        fill_thecombobox()
        booldoinvoke = False

    End Sub

    Private Sub fill_thecombobox()
        Dim str1 As String

        lblpicslotsel.Text = "PIC Slot Selection for " + devicenet + "(" + ipassign_dev + ")" + vbNewLine + " It has two FPCs (FPC0 and FPC1) , four PICs in each FPCs"

        ' The query joins device models to their PIM slots and those slots to media rows; column 1
        ' of each row is the PIM description. A PIM with several media rows comes back once per
        ' row.
        Dim qry As New OleDb.OleDbCommand("SELECT [Device_Models].[device_model], [PIM_SlotInfo].[pim_des],[PIM_SlotInfo].[noof_pimslots], [Media_Info].[media_type], [Media_Info].[noofports] FROM (Device_Models INNER JOIN PIM_SlotInfo ON [Device_Models].[device_id]=[PIM_SlotInfo].[devmodel_id]) INNER JOIN Media_Info ON [PIM_SlotInfo].[pim_id]=[Media_Info].[pimslot_id] where [Device_Models].[device_model] = ?", con)
        ' OleDb binds ? placeholders by position, so the parameter name is not matched against
        ' anything; a Nothing drag_device_cat is passed as an empty string.
        qry.Parameters.AddWithValue("@device_model", If(drag_device_cat, ""))

        Dim dtr As OleDb.OleDbDataReader = qry.ExecuteReader
        While dtr.Read
            str1 = dtr.Item(1)
            ' UBound - 1 is 3 here, covering exactly the four created combos.
            For index As Integer = 0 To UBound(cmbfpc0) - 1
                cmbfpc0(index).Items.Add(str1)
            Next
            For index As Integer = 0 To UBound(cmbfpc1) - 1
                cmbfpc1(index).Items.Add(str1)
            Next
        End While
        dtr.Close()
        ' Clears all 16 entries, so unselected slots, and indices 8 to 15 that the select button
        ' never writes, read as empty.
        For xx As Integer = 0 To 15
            interfaces_selected(xx) = ""
        Next

    End Sub

    Private Sub butselandclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butselandclose.Click
        ' lblfpc0 has five entries, so temp starts as 0/0 to 0/4. The resize to nine entries lets
        ' the next loop overwrite index 4 onward with 1/0 to 1/3, leaving indices 0 to 3 for FPC0
        ' and 4 to 7 for FPC1.
        Dim temp(lblfpc0.Count - 1) As String
        Dim tempstr_fpc0, tempstr_fpc1 As String

        For zz As Integer = 0 To UBound(temp)
            temp(zz) = "0/" + CStr(zz)
        Next
        ReDim Preserve temp(UBound(temp) + 4)
        Dim y As Integer = 4
        For zz As Integer = 0 To UBound(cmbfpc1) - 1
            temp(y) = "1/" + CStr(zz)
            y += 1
        Next

        Dim j As Integer = 0
        For zz As Integer = 0 To UBound(cmbfpc0) - 1
            tempstr_fpc0 = cmbfpc0(zz).Text
            ' (empty) is the initial placeholder; a slot still showing it, or left blank, is
            ' skipped and keeps the empty string set on load.
            If tempstr_fpc0 <> "(empty)" And tempstr_fpc0 <> "" Then

                ' Known descriptions shrink to short codes; any other text is stored unchanged.
                If tempstr_fpc0 = "2-port Sonet PIC" Then
                    tempstr_fpc0 = "2-so"
                ElseIf tempstr_fpc0 = "2-port Serial PIC" Then
                    tempstr_fpc0 = "2-se"
                ElseIf tempstr_fpc0 = "4-port FE PIC" Then
                    tempstr_fpc0 = "4-fe"
                ElseIf tempstr_fpc0 = "1-port Gigabit Ethernet PIC" Then
                    tempstr_fpc0 = "1-ge"
                End If
                ' For example, FPC0 slot 2 set to 4-port FE PIC stores 0/2#4-fe at index 2.
                interfaces_selected(zz) = temp(zz) + "#" + tempstr_fpc0
            End If
        Next
        j = 4
        For zz As Integer = 0 To UBound(cmbfpc1) - 1
            tempstr_fpc1 = cmbfpc1(zz).Text
            If tempstr_fpc1 <> "(empty)" And tempstr_fpc1 <> "" Then

                If tempstr_fpc1 = "2-port Sonet PIC" Then
                    tempstr_fpc1 = "2-so"
                ElseIf tempstr_fpc1 = "2-port Serial PIC" Then
                    tempstr_fpc1 = "2-se"
                ElseIf tempstr_fpc1 = "4-port FE PIC" Then
                    tempstr_fpc1 = "4-fe"
                ElseIf tempstr_fpc1 = "1-port Gigabit Ethernet PIC" Then
                    tempstr_fpc1 = "1-ge"
                End If

                ' j runs from 4 to 7 alongside zz, so FPC1 slot 1 set to 2-port Serial PIC stores
                ' 1/1#2-se at index 5.
                interfaces_selected(j) = temp(j) + "#" + tempstr_fpc1
            End If

            j += 1
        Next
        Me.Close()


    End Sub
End Class
