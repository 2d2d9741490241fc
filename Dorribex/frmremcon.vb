''' <summary>
''' Lists the connected interfaces of the host held in devicenet and lets the user pick one to
''' remove, passing the choice back through the shared selinterface variable. Loading clears
''' selinterface and booldoinvoke. Confirming a removal sets selinterface before the form closes, so
''' a caller that reads it afterwards sees an empty string unless an interface was chosen.
''' </summary>
Public Class frmremcon

    'Process to close the form
    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclose.Click

        Me.Close()

    End Sub

    'Process form load and display connected interface

    Private Sub frmremcon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cmdsel As New OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        ' OleDb parameters are positional, so the single ? is filled by the one value added.
        ' Concatenating with an empty string turns a Nothing devicenet into an empty string.
        cmdsel = New OleDb.OleDbCommand("select mediatype from IP_Info where hostname = ? and connected = true ", con)
        cmdsel.Parameters.AddWithValue("hostname", "" & devicenet)
        rdr = cmdsel.ExecuteReader
        While rdr.Read
            lstRemInt.Items.Add(rdr.Item(0))
        End While
        rdr.Close()
        If cmdremove.Enabled = False Then
            cmdremove.Enabled = True
        End If
        booldoinvoke = False
        selinterface = ""

    End Sub

    Private Sub cmdremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdremove.Click
        Dim intans As Integer
        Dim struserint As String
        intans = MessageBox.Show("Are you sure you want to remove the connection?", "Remove Connection", MessageBoxButtons.YesNo)
        If intans = Windows.Forms.DialogResult.Yes Then
            If lstRemInt.Items.Count = 0 Then


                MsgBox("There is no interface to remove")
                cmdremove.Enabled = False
                selinterface = ""
            Else
                ' Text is empty when no item is selected, and the next check reports that case to
                ' the user.
                struserint = lstRemInt.Text

                If struserint = "" Then
                    MsgBox("please select the interface to be removed")

                Else
                    selinterface = struserint
                    cmdremove.Enabled = False
                    lstRemInt.Items.RemoveAt(lstRemInt.SelectedIndex)
                    Me.Close()

                End If

            End If


        End If

    End Sub

End Class
