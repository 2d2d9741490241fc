''' <summary>
''' Shows a basic networking lab manual as a PDF inside Panel1 beside a tree of sections and labs,
''' and moves the PDF to a named destination when a node is clicked. On load, the tree is built from
''' lab_basic_network.txt in the application folder. The embedded Acrobat control is then created
''' and opened on the manual. Clicking a top-level section maps its text to a destination through a
''' fixed table. Clicking a lab re-reads the same text file to find that lab's labpath entry. The
''' adobereader field is shared by the loader and the click handler, so clicks rely on the load
''' having created it.
''' </summary>
Public Class frmnetworkess
    Dim adobereader As AxAcroPDFLib.AxAcroPDF
    ''' <summary>
    ''' Clears the shared blnisfrunning flag only when the close is started by the user; closes for
    ''' any other reason, such as Windows shutting down, leave it unchanged.
    ''' </summary>
    Private Sub frmnetworkess_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing

                blnisfrunning = False
        End Select
    End Sub


    Private Sub frmnetworkess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The tree is filled before the PDF control is created, so the lab list is already in
        ' place even if the viewer reports a COM error.
        Call proctoadd_labnametotreeviewcontrol()


        Call procto_disp_labmanual()
    End Sub
    ''' <summary>
    ''' Reads key=value lines. A sectionname line adds a top-level node, NumberOfLabs sets the cap
    ''' for the current section, and each labname line adds a child under the latest section until
    ''' the cap is reached. Example: NumberOfLabs=3 followed by four labname lines adds only the
    ''' first three. Only the key is trimmed, so node text keeps any spaces after the '=', and the
    ''' click handler removes them with Trim.
    ''' </summary>
    Private Sub proctoadd_labnametotreeviewcontrol()

        Dim strlabfilename As String = ""
        Dim intnumberoflabs As Integer = 0
        Dim intcnt As Integer = 0
        Dim strfilename As String
        strfilename = "lab_basic_network.txt"
        Dim strline As String = ""
        strlabfilename = App_path() & "\" & strfilename
        If System.IO.File.Exists(strlabfilename) Then


            Dim Filestrm As New System.IO.FileStream(strlabfilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim Strmrdr As New System.IO.StreamReader(Filestrm)
            Try
            Dim arrline() As String
            Dim nodlab As TreeNode
            Dim intindex As Integer = 0

            Do Until Strmrdr.Peek = -1
                strline = Strmrdr.ReadLine()
                strline = Trim(strline)
                arrline = Split(strline, "=")
                arrline(0) = Trim(arrline(0))
                Select Case arrline(0)

                    Case "sectionname"
                        intcnt = 0
                        ' intindex counts the sections seen so far, so intindex - 1 is the index
                        ' of the node added on the next line.
                        intindex = intindex + 1
                        trlabexercise.Nodes.Add(arrline(1))

                        'Maintaining a counter variable so that it would increment based on the number of labs 
                    Case "NumberOfLabs"
                        ' This line must come before the section's labname lines; otherwise the
                        ' previous section's count, or 0 at the start of the file, applies.
                        intnumberoflabs = CInt(arrline(1))

                    Case "labname"
                        If intcnt < intnumberoflabs Then
                            nodlab = trlabexercise.Nodes.Item(intindex - 1)
                            nodlab.Nodes.Add(arrline(1))

                            intcnt = intcnt + 1
                        End If


                End Select
            Loop
            Finally
                Strmrdr.Close()
            End Try
        End If

    End Sub
    Private Sub procto_disp_labmanual()
        Try
            adobereader = New AxAcroPDFLib.AxAcroPDF
            Me.Panel1.Controls.Add(adobereader)

            adobereader.Visible = True
            adobereader.Dock = DockStyle.Fill

            adobereader.CreateControl()

            ' The ActiveX control needs CreateControl before LoadFile can be called. The manual's
            ' path is fixed relative to the application folder.
            adobereader.LoadFile(App_path() & "\Basic-Networking-Lab-Manual.pdf")


            adobereader.gotoFirstPage()
            adobereader.Refresh()

        Catch ex As System.Runtime.InteropServices.COMException

            ' A COM failure, for example when the Acrobat component is unavailable, is shown to
            ' the user instead of stopping the form load.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a section title to its named destination in the PDF. A title that is not in the table
    ''' leaves the result as Nothing.
    ''' </summary>
    Private Function functoretbookmarkname(ByVal strlabname As String) As String
        If strlabname = "Introduction" Then
            functoretbookmarkname = "Introduction"
        ElseIf strlabname = "Numbering Systems and Conversion" Then
            functoretbookmarkname = "NumberingSystemsandConversion"
        ElseIf strlabname = "IPV4Addressing" Then
            functoretbookmarkname = "ipv4addressing"
        ElseIf strlabname = "Subnetting" Then
            functoretbookmarkname = "subnetting"
        ElseIf strlabname = "DHCP (Dynamic Host Configuration Protocol)" Then
            functoretbookmarkname = "DHCP"
        ElseIf strlabname = "DOS Utilities for Troubleshooting Network problems" Then
            functoretbookmarkname = "DOS"
        ElseIf strlabname = "Frequently used TCP/IP Protocols" Then
            functoretbookmarkname = "Frequently"
        ElseIf strlabname = "Connectors and Cabling" Then
            functoretbookmarkname = "Connectors"
        ElseIf strlabname = "Appendix" Then
            functoretbookmarkname = "Appendix"
        ElseIf strlabname = "Additional Resources" Then
            functoretbookmarkname = "AdditionalResources"


        End If


    End Function
    ''' <summary>
    ''' Scans the text file for the labname line equal to strlabname, then takes the first labpath
    ''' line after it; only lines with exactly one '=' count. The labpath value is split on spaces,
    ''' its second token is kept and that token's first character is dropped, so 'x #lab1' gives
    ''' '#lab1' and then 'lab1'. Returns an empty string when the file or the lab is not found.
    ''' </summary>
    Private Function functo_retlabpath(ByVal strlabname As String) As String
        Dim strsplittext(), strsplittext1() As String
        Dim strtext As String = ""
        Dim strtext1 As String = ""
        Dim strfilename As String = ""
        Dim strlabpath = ""
        Dim strlabpath1 = ""
        Dim blnlabflag As Boolean


        strfilename = "lab_basic_network.txt"
        strtext1 = App_path() & "\" & strfilename
        If System.IO.File.Exists(strtext1) Then


            Dim Filestrm As New System.IO.FileStream(strtext1, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim Strmrdr As New System.IO.StreamReader(Filestrm)

            Try
            Do Until Strmrdr.Peek = -1
                strtext = Strmrdr.ReadLine()
                strtext = Trim(strtext)
                strsplittext = Split(strtext, "=")
                If UBound(strsplittext) = 1 Then
                    strsplittext(0) = Trim(strsplittext(0))

                    strsplittext(1) = Trim(strsplittext(1))
                    Select Case strsplittext(0)
                        Case "labname"
                            ' The flag is never reset, so once it is set, the next labpath line is
                            ' used even if it follows a later labname.
                            If strsplittext(1) = strlabname Then
                                blnlabflag = True
                            Else
                            End If
                        Case "labpath"


                            If blnlabflag Then
                                strtext1 = Trim(strsplittext(1))
                                strsplittext1 = Split(strtext1, " ")
                                strlabpath1 = Trim(strsplittext1(1))
                                strlabpath = Mid(strlabpath1, 2)
                                Exit Do
                            Else
                                'do nothing
                            End If

                        Case Else

                    End Select

                Else
                    'do nothing
                End If

            Loop
            Finally
                Strmrdr.Close()
            End Try
        End If
        functo_retlabpath = strlabpath
    End Function

    Private Sub trlabexercise_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trlabexercise.NodeMouseClick
        Dim strnodname As String = ""
        Dim strnodname1 As String
        Dim strlabpath As String = ""
        ' Top-level nodes are sections resolved through the fixed table; child nodes are labs
        ' resolved from the text file.
        If e.Node.Parent Is Nothing Then
            strnodname1 = e.Node.Text
            strnodname1 = Trim(strnodname1)
            strnodname = functoretbookmarkname(strnodname1)

            adobereader.setNamedDest(strnodname)
        ElseIf e.Node.Parent IsNot Nothing Then
            strnodname = e.Node.Text
            strnodname = Trim(strnodname)
            strlabpath = functo_retlabpath(strnodname)

            adobereader.setNamedDest(strlabpath)

        End If
    End Sub

    Private Sub mnuexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuexit.Click
        Me.Close()


    End Sub
End Class
