' Lets the user assign an IP address and mask to one interface of the device held in devicenet,
' storing them in the IP_Info table through the shared connection con. On load, the device's rows
' fill three list boxes (interface, address, mask) whose positions line up row by row, and the
' first row's interface name is shown in lblintname. Clicking an interface records its name and
' its list position in list_sel_index. The assign button then checks the text boxes and rejects an
' address already held by another row. It then updates the table and rewrites that list position
' in place.
Imports System
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Security
Partial Public Class frmIPassign

    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclose.Click
        'close the form
        ipassign_dev = ""
        Me.Close()
    End Sub

    '<summary>
    'restriction for typing any action other then number and 'DOT' ('.')
    'ipadd and maskadd text holds only numbers or 'DOT'
    '</summary>
    Private Sub txtipaddress_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipaddress.KeyPress
        ' Backspace (ChrW(8)) stays allowed so the user can still erase. Any key other than a
        ' digit, '.' or backspace is dropped by setting Handled; the second "." only repeats a
        ' character already allowed.
        Dim strold As String = "0123456789." & ChrW(8) & "."
        If (strold.Contains(e.KeyChar) = False) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as the address box, so the mask box accepts only digits, dots and backspace.
    ''' </summary>
    Private Sub txtmaskaddress_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtmaskaddress.KeyPress
        Dim strold As String = "0123456789." & ChrW(8) & "."
        If (strold.Contains(e.KeyChar) = False) Then
            e.Handled = True
        End If
    End Sub

    Private Function validate_data() As Boolean
        ' The result starts True and becomes False (0 in the first branch, the same value) only
        ' when a field is empty or lblintname still reads "X", meaning no interface was chosen;
        ' the caller tests it against 0.
        validate_data = True
        If (txtipaddress.Text = "" Or txtmaskaddress.Text = "") Then
            MsgBox("Please fill in the IP and MASK address fields")
            validate_data = 0
        ElseIf (lblintname.Text = "X") Then
            MsgBox("Please select the Interface Name" & vbCrLf & "for which IP Address to be assigned")
            txtipaddress.Text = ""
            txtmaskaddress.Text = ""
            validate_data = False
        Else
        End If
    End Function

    Private Sub frmIPassign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'loading the form
        lstintname.Items.Clear()
        lstipaddress.Items.Clear()
        lstmaskaddress.Items.Clear()

        'getting the interface names for the device from the IP_info table
        Dim cmdloadint As OleDbCommand = New OleDbCommand("select mediatype,ipadd,maskadd from IP_Info where hostname = ? ", con)
        ' OleDb binds "?" placeholders by position, so this single parameter supplies the hostname
        ' value.
        cmdloadint.Parameters.AddWithValue("?", devicenet)

        Dim rdrloadint As OleDbDataReader = cmdloadint.ExecuteReader()

        ' Only the first row is read, to show its interface name; with no rows, lblintname keeps
        ' the text it already has.
        If rdrloadint.HasRows = True Then
            rdrloadint.Read()
            lblintname.Text = rdrloadint.Item(0)
        End If
        ' The reader is closed before load_interfaces opens a second reader on the same
        ' connection, since an OleDb connection serves one open reader at a time.
        rdrloadint.Close()
        load_interfaces()
    End Sub
    'loading the table in the form page
    Private Sub load_interfaces()
        Dim cmdloadint As OleDbCommand = New OleDbCommand("select mediatype,ipadd,maskadd from IP_Info where hostname = ? ", con)
        cmdloadint.Parameters.AddWithValue("?", devicenet)

        Dim rdrloadint As OleDbDataReader = cmdloadint.ExecuteReader()

        ' Each row adds exactly one item to each list, so index k in all three lists refers to the
        ' same table row; cmdipassign_Click relies on this alignment when it replaces entries.
        While rdrloadint.Read

            Dim i, m As String
            Dim n As String = rdrloadint.Item(0)
            ' An empty or "UA" value is displayed as "Unassigned"; for example, the row ("eth0",
            ' "UA", "") shows eth0 / Unassigned / Unassigned.
            If (rdrloadint.Item(1) = "" Or rdrloadint.Item(1) = "UA") Then
                i = "Unassigned"
            Else
                i = rdrloadint.Item(1)
            End If
            If (rdrloadint.Item(2) = "" Or rdrloadint.Item(2) = "UA") Then
                m = "Unassigned"
            Else
                m = rdrloadint.Item(2)
            End If
            lstintname.Items.Add(n)
            lstipaddress.Items.Add(i)
            lstmaskaddress.Items.Add(m)

        End While

        rdrloadint.Close()
    End Sub

    'setting the interface name in the interface name label
    Dim list_sel_index As Integer
    ''' <summary>
    ''' Blank text or no selection leaves both the label and list_sel_index unchanged. Otherwise the
    ''' clicked position is stored for cmdipassign_Click to use when it rewrites the matching
    ''' address and mask entries.
    ''' </summary>
    Private Sub lstintname_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstintname.Click
        If lstintname.Text <> "" And (lstintname.SelectedIndex > -1) Then
            lblintname.Text = lstintname.Text
            list_sel_index = lstintname.SelectedIndex
        End If
    End Sub

    Private Sub cmdipassign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdipassign.Click
        ' Without a selection, index 0 is used and lblintname keeps whatever it already shows,
        ' such as the first row's interface set on load.
        If (lstintname.Items.Count > 0) Then
            If (lstintname.SelectedIndex > -1) Then
                list_sel_index = lstintname.SelectedIndex
                lblintname.Text = lstintname.Text
            Else
                list_sel_index = 0
            End If
        Else
            list_sel_index = 0
        End If
        If (validate_data() = 0) Then
            Exit Sub
        End If
        '<summary>
        'gets the interface name ,ipaddress and maskaddress form the form
        ' assigns the address to the interface related to the device 
        'by storing it to the table (IP_info)
        '</summary>
        Dim strintname As String = lblintname.Text
        Dim stripaddress As String = txtipaddress.Text
        Dim strmaskaddress As String = txtmaskaddress.Text
        ' The mask goes through the same dotted-quad check as the address. The two results choose
        ' one of four branches, and each failure clears only the box or boxes that failed.
        Dim stripadd As Boolean = CheckValidate_ipaddress(stripaddress)
        Dim strmadd As Boolean = CheckValidate_ipaddress(strmaskaddress)

        If stripadd = False And strmadd = False Then
            MsgBox("Invalid IP address and Mask address")
            txtipaddress.Text = ""
            txtmaskaddress.Text = ""
            txtipaddress.Focus()
        ElseIf stripadd = False And strmadd = True Then
            MsgBox("Invalid IP address")
            txtipaddress.Text = ""
            txtipaddress.Focus()
        ElseIf stripadd = True And strmadd = False Then
            MsgBox("Invalid Mask address")
            txtmaskaddress.Text = ""
            txtmaskaddress.Focus()
        Else
            'ip repeat checks if repeatition of ipaddress occures between interfaces in a single device
            'check about the repeatition of the ip address that being assingned
            Dim checkrepeat As Boolean = check_iprepeat(stripaddress, strintname)
            If (checkrepeat = True) Then
                MsgBox("This IP address is already assigned")
                txtipaddress.Text = ""
                txtmaskaddress.Text = ""
                txtipaddress.Focus()
            Else

                ' Parameters are added in placeholder order (address, mask, host, interface);
                ' reordering the AddWithValue calls would write values into the wrong columns or
                ' match the wrong row.
                Dim cmdipassign As OleDbCommand = New OleDbCommand("UPDATE IP_Info SET  ipadd  = ?, maskadd = ? where hostname = ? and mediatype = ?", con)
                cmdipassign.Parameters.AddWithValue("?", txtipaddress.Text)
                cmdipassign.Parameters.AddWithValue("?", txtmaskaddress.Text)
                cmdipassign.Parameters.AddWithValue("?", devicenet)
                cmdipassign.Parameters.AddWithValue("?", strintname)
                cmdipassign.ExecuteNonQuery()
                txtipaddress.Text = ""
                txtmaskaddress.Text = ""

                If lstipaddress.Items.Item(list_sel_index) <> "" Then
                    lstipaddress.Items.Remove(list_sel_index)
                End If
                If lstmaskaddress.Items.Item(list_sel_index) <> "" Then
                    lstmaskaddress.Items.Remove(list_sel_index)
                End If
                'removes the entry of ip address and maskaddress from the list
                'while assigning
                lstipaddress.Items.RemoveAt(list_sel_index)
                lstipaddress.Items.Insert(list_sel_index, stripaddress)
                lstmaskaddress.Items.RemoveAt(list_sel_index)
                lstmaskaddress.Items.Insert(list_sel_index, strmaskaddress)
            End If
        End If


    End Sub

    Private Function CheckValidate_ipaddress(ByVal strFindin As String) As Boolean
        'checks the format of ip address
        Dim ipregex As New Regex("^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|25[0-5]|2[0-4]\d)$")
        CheckValidate_ipaddress = True
        If ipregex.IsMatch(strFindin) Then

        Else
            CheckValidate_ipaddress = False
        End If
    End Function
    Private Function check_iprepeat(ByVal stripadd As String, ByVal strintname As String) As Boolean
        'check if the same ipadd is being assigned to interfaces in the same device
        Dim str As Boolean = False

        ' Matches any row holding this address whose host or interface differs, which covers other
        ' interfaces on this device and interfaces on other devices. The interface's own row is
        ' excluded, so saving its current address again returns False.
        Dim cmdchkrpt As OleDbCommand = New OleDbCommand("select * from IP_Info where ipadd = ? And (hostname <> ? Or mediatype <> ?) ", con)
        cmdchkrpt.Parameters.AddWithValue("?", stripadd)
        cmdchkrpt.Parameters.AddWithValue("?", devicenet)
        cmdchkrpt.Parameters.AddWithValue("?", strintname)
        Dim rdrchkrpt As OleDbDataReader = cmdchkrpt.ExecuteReader()
        ' HasRows alone decides the result; the row that is read is never inspected.
        If rdrchkrpt.HasRows() = True Then
            rdrchkrpt.Read()
            str = True
            rdrchkrpt.Close()
        Else
            rdrchkrpt.Close()
        End If
        check_iprepeat = str
    End Function

    Private Function condto_checkipandmask(ByVal straddress As String, ByVal strtxt As String) As Boolean
        Dim str As Boolean
        Dim ipadd() As String
        Dim i As Integer

        str = True
        ' Splitting on '.' must yield exactly four parts (UBound 3). The loop then converts
        ' indexes 0 through 2 with CDbl and returns False at the first part outside 0 to 255,
        ' after showing a message.
        ipadd = Split(straddress, ".", , vbBinaryCompare)
        If Not (UBound(ipadd) = 3) Then
            MsgBox("wrong " & strtxt & " address format")
        Else
            For i = 0 To UBound(ipadd) - 1

                If ((CDbl(ipadd(i)) >= 0 And CDbl(ipadd(i)) <= 255)) Then
                    str = True

                Else
                    str = False
                    MsgBox("Invalid IP address")
                    Exit For
                End If

            Next
        End If

        condto_checkipandmask = str
    End Function


End Class
