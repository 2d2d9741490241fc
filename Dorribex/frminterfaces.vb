''' <summary>
''' Lets the user pick an interface from lstFreeInterfaces and, depending on the shared endcon flag
''' in modjunosnetdes, either stores it as frominterface (endcon False) or writes both ends of a
''' link into IP_Info (endcon True). Every exit through either button clears endcon.
''' </summary>
Public Class frminterfaces
    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclose.Click
        ' Tells the caller that no interface was chosen.
        modjunosnetdes.concancel = True
        modjunosnetdes.endcon = False
        Me.Close()
    End Sub
    Private Sub cmdselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdselect.Click
        modjunosnetdes.selinterface = lstFreeInterfaces.Text

        ' lstFreeInterfaces.Text is empty when nothing is selected, so the form stays open.
        If modjunosnetdes.selinterface = "" Then
            MsgBox("Please Select the interface")
            Exit Sub
        End If

        If modjunosnetdes.endcon = False Then
            modjunosnetdes.frominterface = modjunosnetdes.selinterface
        End If

        If modjunosnetdes.endcon = True Then
            Dim cmd As System.Data.OleDb.OleDbCommand
            modjunosnetdes.new_connection = True

            ' OleDb binds the ? placeholders by position, so the AddWithValue calls must stay in
            ' this order.
            cmd = New System.Data.OleDb.OleDbCommand("UPDATE IP_Info SET  todevice  = ?, tointerface = ?,lineno = ?,connected = true where hostname = ? and mediatype = ?", modsim.con)
            cmd.Parameters.AddWithValue("@todevice", modjunosnetdes.fromdevice & "")
            cmd.Parameters.AddWithValue("@tointerface", modjunosnetdes.frominterface & "")
            cmd.Parameters.AddWithValue("@lineno", modjunosnetdes.ln & "")
            cmd.Parameters.AddWithValue("@hostname", modjunosnetdes.condev & "")
            cmd.Parameters.AddWithValue("@mediatype", modjunosnetdes.selinterface & "")
            cmd.ExecuteNonQuery()

            ' Writes the mirror row so both ends point at each other and share lineno ln.
            cmd = New System.Data.OleDb.OleDbCommand("UPDATE IP_Info SET  todevice  = ?, tointerface = ?,lineno = ?,connected = true where hostname = ? and mediatype = ?", modsim.con)
            cmd.Parameters.AddWithValue("@todevice", modjunosnetdes.condev & "")
            cmd.Parameters.AddWithValue("@tointerface", modjunosnetdes.selinterface & "")
            cmd.Parameters.AddWithValue("@lineno", modjunosnetdes.ln & "")
            cmd.Parameters.AddWithValue("@hostname", modjunosnetdes.fromdevice & "")
            cmd.Parameters.AddWithValue("@mediatype", modjunosnetdes.frominterface & "")
            cmd.ExecuteNonQuery()

        End If
        ' Cleared after either branch, so the next pick is stored as frominterface.
        modjunosnetdes.endcon = False
        Me.Close()
    End Sub
End Class
