' Fills four parallel list boxes with one row per IP_Info record for the device named in
' modjunosnetdes.devicenet, read over the shared modsim.con connection. Every record adds exactly
' one item to each list, so the lists stay index-aligned.
Imports System.Windows.Forms
Imports System.Data.OleDb
Public Class frmdevicestats

    Private Sub cmdclose_Click(sender As Object, e As EventArgs) Handles cmdclose.Click
        Me.Close()
    End Sub

    Private Sub lstInterfaces_Click(sender As Object, e As EventArgs) Handles lstInterfaces.Click
        
    End Sub

    Private Sub frmdevicestats_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      
        Dim msg As String
        Dim msg1 As String = ""
        lblDeviceName.Text = modjunosnetdes.devicenet & "(" & modjunosnetdes.ipassign_dev & ") Interface Configuration Details "
        Dim myCmd2 As New System.Data.OleDb.OleDbCommand("select * from IP_Info where hostname = ?", modsim.con)
        ' OleDb matches the ? placeholders by position, so the parameter name is not used;
        ' appending "" turns a Nothing device name into an empty string.
        myCmd2.Parameters.AddWithValue("@hostname", modjunosnetdes.devicenet & "")
        Dim myReader As OleDbDataReader = myCmd2.ExecuteReader()
        Try
        Do While myReader.Read()
            lstInterfaces.Items.Add(myReader(0))
            If (myReader(1) = "" Or myReader(1) = "UA") Then
                lstIpAddress.Items.Add("unassigned")
            Else
                lstIpAddress.Items.Add(myReader(1))
            End If
            If (myReader(2) = "" Or myReader(2) = "UA") Then
                lstMaskAddress.Items.Add("unassigned")
            Else
                lstMaskAddress.Items.Add(myReader(2))
            End If
            Dim substr As String
            ' Column 4 acts as a connected flag: connected rows show columns 5 and 6 joined by a
            ' comma, or a prompt when column 5 is empty.
            If (myReader(4) = True) Then
                If (myReader(5) = "") Then
                    msg = "Please Click on the interface to view Subinterface details"
                    msg1 = ""
                Else
                    msg = myReader(5)
                    msg1 = myReader(6)
                End If
                substr = msg & "," & msg1
                lstConnections.Items.Add(substr)
            Else
                substr = "not connected"
                lstConnections.Items.Add(substr)


            End If

            
        Loop

        Finally
            ' Closing the reader frees the shared connection for later commands.
            myReader.Close()
            myCmd2.Dispose()
        End Try
       
    End Sub
End Class
