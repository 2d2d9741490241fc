Partial Public Class frmipv4properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Choosing a manual address forces manual DNS. Automatic DNS is cleared and disabled and
    ''' manual DNS is checked, so automatic DNS cannot sit alongside a manual address. Every
    ''' address, mask, gateway and DNS box and its label is then enabled.
    ''' </summary>
    Private Sub optusefolloipadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optusefolloipadd.Click
        ' Unchecking the automatic address option keeps the two address choices exclusive. The
        ' handler does this itself, so after it runs only the manual address option is selected.
        optipaddautomatically.Checked = False
        ' Automatic DNS is unchecked before it is disabled, so a disabled option is not left
        ' selected behind the manual DNS choice.
        optdnsserveraddauto.Checked = False
        optdnsserveraddauto.Enabled = False
        ' Checked is written only when it would change. Either way, manual DNS ends up checked,
        ' and that is the state the DNS boxes enabled further down are meant for.
        If optusefollodnsserveradd.Checked = False Then
            optusefollodnsserveradd.Checked = True
        End If
        ' The octet boxes are enabled one by one, four per group. A new group of boxes would need
        ' its own lines here as well as its own handlers.
        txtstartipadd1.Enabled = True
        txtstartipadd2.Enabled = True
        txtstartipadd3.Enabled = True
        txtstartipadd4.Enabled = True
        txtsubnetmask1.Enabled = True
        txtsubnetmask2.Enabled = True
        txtsubnetmask3.Enabled = True
        txtsubnetmask4.Enabled = True
        txtdefgate1.Enabled = True
        txtdefgate2.Enabled = True
        txtdefgate3.Enabled = True
        txtdefgate4.Enabled = True
        ' The captions are enabled together with their boxes, so a label and its field share the
        ' same enabled state.
        lblstartipaddress.Enabled = True
        lblsubnetmask.Enabled = True
        lbldefgateway.Enabled = True
        ' The DNS boxes are enabled here too. Manual DNS was forced on above, so its boxes must
        ' accept input even though no DNS option was clicked.
        txtprefdns1.Enabled = True
        txtprefdns2.Enabled = True
        txtprefdns3.Enabled = True
        txtprefdns4.Enabled = True
        txtaltdns1.Enabled = True
        txtaltdns2.Enabled = True
        txtaltdns3.Enabled = True
        txtaltdns4.Enabled = True
        lblprefdnsserver.Enabled = True
        lblaltdnsserver.Enabled = True
    End Sub


    ''' <summary>
    ''' Choosing automatic addressing is the reverse of optusefolloipadd_Click. It re-enables
    ''' automatic DNS, selects it, and clears manual DNS.
    ''' </summary>
    Private Sub optipaddautomatically_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optipaddautomatically.Click
        ' This mirrors how optusefolloipadd_Click unchecks the automatic option, so only one
        ' address choice stays checked.
        optusefolloipadd.Checked = False
        ' Automatic DNS is re-enabled before it is checked, because the manual path leaves it
        ' disabled. Checking it while disabled would show a selected option the user cannot
        ' change.
        optdnsserveraddauto.Enabled = True
        If optdnsserveraddauto.Checked = False Then
            optdnsserveraddauto.Checked = True
        End If
        ' Manual DNS is cleared after automatic DNS is set, so of the two DNS options only the
        ' automatic one is checked when this handler returns.
        optusefollodnsserveradd.Checked = False
        ' The manual path enables every box inline, but here that work is handed to
        ' enabledisipaddctls. It is called last, after all four options already hold their new
        ' values.
        enabledisipaddctls()
    End Sub

    ''' <summary>
    ''' Only Right is handled in the first alternate DNS box. Left does nothing, so the arrow keys
    ''' cannot step back from this group into the preferred DNS boxes.
    ''' </summary>
    Private Sub txtaltdns1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtaltdns1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtaltdns2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' This is the same filter as every other octet box. "a" is dropped, while "7" and Backspace
    ''' pass. The Else branch is empty, so accepted characters reach the box unchanged.
    ''' </summary>
    Private Sub txtaltdns1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtaltdns1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' The check runs on every edit but only acts at three or more characters. "300" reads as 300,
    ''' fails the upper bound and empties the box. "200" moves focus to the second alternate box.
    ''' </summary>
    Private Sub txtaltdns1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtaltdns1.TextChanged
        If Len(txtaltdns1.Text) >= 3 Then
            If Val(txtaltdns1.Text) >= 0 And Val(txtaltdns1.Text) <= 255 Then
                txtaltdns2.Focus()
            Else
                ' The message box is modal, so the box is cleared and refocused only after the
                ' user dismisses it.
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtaltdns1.Text = ""
                ' Focus is set back explicitly because the message box took it. The user then
                ' retypes the same octet instead of the next one.
                txtaltdns1.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' The middle boxes handle both arrows. Right goes to the third alternate box and Left to the
    ''' first. The caret position is not checked, so Left leaves the box even from the middle of
    ''' "10".
    ''' </summary>
    Private Sub txtaltdns2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtaltdns2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtaltdns3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtaltdns1.Focus()
        End If
    End Sub

    Private Sub txtaltdns2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtaltdns2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' Typing "8", "8", "8" raises this handler three times. Only the third call, with "888",
    ''' passes the length test, and 888 exceeds 255, so the box is emptied and keeps focus.
    ''' </summary>
    Private Sub txtaltdns2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtaltdns2.TextChanged
        If Len(txtaltdns2.Text) >= 3 Then
            If Val(txtaltdns2.Text) >= 0 And Val(txtaltdns2.Text) <= 255 Then
                txtaltdns3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtaltdns2.Text = ""
                txtaltdns2.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right moves on to the last alternate box and Left back to the second. The neighbours are
    ''' named directly, so reordering the boxes means editing each KeyDown handler.
    ''' </summary>
    Private Sub txtaltdns3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtaltdns3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtaltdns4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtaltdns2.Focus()
        End If
    End Sub

    Private Sub txtaltdns3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtaltdns3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub

    ''' <summary>
    ''' For example, "254" is in range and advances to the fourth alternate box. "256" shows the
    ''' message and empties this box.
    ''' </summary>
    Private Sub txtaltdns3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtaltdns3.TextChanged
        If Len(txtaltdns3.Text) >= 3 Then
            If Val(txtaltdns3.Text) >= 0 And Val(txtaltdns3.Text) <= 255 Then
                txtaltdns4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtaltdns3.Text = ""
                txtaltdns3.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' The last alternate DNS box only handles Left, because no box follows it.
    ''' </summary>
    Private Sub txtaltdns4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtaltdns4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtaltdns3.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The last box filters keys like the others. The only difference in this group's last box lies
    ''' in where its TextChanged and KeyDown handlers send focus.
    ''' </summary>
    Private Sub txtaltdns4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtaltdns4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub

    ''' <summary>
    ''' A full last alternate DNS box hands focus to butok, which ends the chain.
    ''' </summary>
    Private Sub txtaltdns4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtaltdns4.TextChanged
        If Len(txtaltdns4.Text) >= 3 Then
            If Val(txtaltdns4.Text) >= 0 And Val(txtaltdns4.Text) <= 255 Then
                butok.Focus()
            Else
                ' An out-of-range last octet keeps focus in this box instead of reaching butok, so
                ' the user cannot move to butok through this chain until the value is between 0
                ' and 255.
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtaltdns4.Text = ""
                txtaltdns4.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' The preferred DNS group starts here. Right moves to its second box, but Left is ignored, so
    ''' the arrows do not lead back to the last gateway box even though Right from that box lands
    ''' here.
    ''' </summary>
    Private Sub txtprefdns1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtprefdns1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtprefdns2.Focus()
        End If

    End Sub


    ''' <summary>
    ''' Each octet box repeats this filter. A character added to the allowed set would have to be
    ''' added in every KeyPress handler.
    ''' </summary>
    Private Sub txtprefdns1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefdns1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' Focus reaches this box when the last gateway box fills with a valid value. A valid
    ''' three-digit value here continues to the second preferred DNS box.
    ''' </summary>
    Private Sub txtprefdns1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtprefdns1.TextChanged
        If Len(txtprefdns1.Text) >= 3 Then
            If Val(txtprefdns1.Text) >= 0 And Val(txtprefdns1.Text) <= 255 Then
                txtprefdns2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtprefdns1.Text = ""
                txtprefdns1.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right goes to the third preferred DNS box and Left to the first. Neither key crosses into
    ''' another group from this middle box.
    ''' </summary>
    Private Sub txtprefdns2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtprefdns2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtprefdns3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtprefdns1.Focus()
        End If
    End Sub


    Private Sub txtprefdns2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefdns2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub


    ''' <summary>
    ''' For example, "100" advances to the third preferred DNS box. Two-digit values such as "53"
    ''' stay here until the user presses Right or clicks elsewhere.
    ''' </summary>
    Private Sub txtprefdns2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtprefdns2.TextChanged
        If Len(txtprefdns2.Text) >= 3 Then
            If Val(txtprefdns2.Text) >= 0 And Val(txtprefdns2.Text) <= 255 Then
                txtprefdns3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtprefdns2.Text = ""
                txtprefdns2.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right goes to the last preferred DNS box and Left back to the second one.
    ''' </summary>
    Private Sub txtprefdns3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtprefdns3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtprefdns4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtprefdns2.Focus()
        End If
    End Sub


    Private Sub txtprefdns3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefdns3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' A valid three-digit value advances to the fourth preferred DNS box. A too-large value such
    ''' as "999" is rejected and cleared.
    ''' </summary>
    Private Sub txtprefdns3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtprefdns3.TextChanged
        If Len(txtprefdns3.Text) >= 3 Then
            If Val(txtprefdns3.Text) >= 0 And Val(txtprefdns3.Text) <= 255 Then
                txtprefdns4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtprefdns3.Text = ""
                txtprefdns3.Focus()
            End If

        Else
        End If
    End Sub

    ''' <summary>
    ''' The last preferred DNS box only handles Left. Right does not cross into the alternate DNS
    ''' group, but a full box does.
    ''' </summary>
    Private Sub txtprefdns4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtprefdns4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtprefdns3.Focus()
        End If
    End Sub


    ''' <summary>
    ''' The filter matches the other boxes. Right in this box does not move on, so leaving it needs
    ''' a full value, a click or the Tab order.
    ''' </summary>
    Private Sub txtprefdns4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefdns4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub

    ''' <summary>
    ''' A full last preferred DNS box advances to the first alternate DNS box.
    ''' </summary>
    Private Sub txtprefdns4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtprefdns4.TextChanged
        If Len(txtprefdns4.Text) >= 3 Then
            If Val(txtprefdns4.Text) >= 0 And Val(txtprefdns4.Text) <= 255 Then
                ' This is the link between the two DNS groups. A user typing twelve digits, such
                ' as "008008008008", moves through all four preferred boxes and lands in the first
                ' alternate box.
                txtaltdns1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtprefdns4.Text = ""
                txtprefdns4.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' The Right arrow moves to the next octet box. The first box of a group has no Left handling.
    ''' </summary>
    Private Sub txtstartipadd1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtstartipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartipadd2.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Setting Handled drops any typed character that is neither a digit nor a control character.
    ''' Control characters pass so that Backspace still edits the box.
    ''' </summary>
    Private Sub txtstartipadd1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartipadd1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' The range check and the auto-advance only start once the box holds three or more characters.
    ''' One- and two-digit octets stay in place until the user moves on. A valid three-digit value
    ''' such as "192" jumps to the next box, while "256" shows the message and clears the box.
    ''' Clearing raises TextChanged again with empty text, which fails the length test and does
    ''' nothing, so the handler does not loop.
    ''' </summary>
    Private Sub txtstartipadd1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtstartipadd1.TextChanged
        If Len(txtstartipadd1.Text) >= 3 Then
            ' Val reads the text as a Double, so "012" reads as 12, is accepted, and advances
            ' focus.
            If Val(txtstartipadd1.Text) >= 0 And Val(txtstartipadd1.Text) <= 255 Then
                ' Moving focus inside TextChanged sends the next keystroke to the second box.
                ' Typing "192168" therefore fills two octets, "192" and "168", without any key
                ' between them.
                txtstartipadd2.Focus()
            Else
                ' The same message is used by every group, including mask, gateway and DNS boxes,
                ' even though it names an ip address.
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtstartipadd1.Text = ""
                txtstartipadd1.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right moves to the third address box and Left to the first. The caret position is not
    ''' checked, so Left leaves the box even from the middle of "168".
    ''' </summary>
    Private Sub txtstartipadd2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtstartipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtstartipadd1.Focus()
        End If
    End Sub


    ''' <summary>
    ''' The filter works on each key press only. It decides what reaches the box, and TextChanged
    ''' then decides what the accepted text means.
    ''' </summary>
    Private Sub txtstartipadd2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartipadd2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub


    ''' <summary>
    ''' For example, "168" advances to the third address box. "300" clears this box and keeps the
    ''' user in it.
    ''' </summary>
    Private Sub txtstartipadd2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtstartipadd2.TextChanged
        If Len(txtstartipadd2.Text) >= 3 Then
            If Val(txtstartipadd2.Text) >= 0 And Val(txtstartipadd2.Text) <= 255 Then
                txtstartipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtstartipadd2.Text = ""
                txtstartipadd2.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right goes to the last address box and Left back to the second one.
    ''' </summary>
    Private Sub txtstartipadd3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtstartipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtstartipadd2.Focus()
        End If
    End Sub


    Private Sub txtstartipadd3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' A valid three-digit value advances to the last address box. Its own handler then carries
    ''' focus across into the mask group.
    ''' </summary>
    Private Sub txtstartipadd3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtstartipadd3.TextChanged
        If Len(txtstartipadd3.Text) >= 3 Then
            If Val(txtstartipadd3.Text) >= 0 And Val(txtstartipadd3.Text) <= 255 Then
                txtstartipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtstartipadd3.Text = ""
                txtstartipadd3.Focus()
            End If

        Else
        End If
    End Sub

    ''' <summary>
    ''' From the last address box, Right continues into the first mask box, so arrow keys cross from
    ''' one group to the next. Left goes back to the third address box.
    ''' </summary>
    Private Sub txtstartipadd4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtstartipadd4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtstartipadd3.Focus()
        ElseIf e.KeyCode = Keys.Right Then
            ' Focusing the first mask box by arrow key also raises its GotFocus handler. If all
            ' four address boxes hold text, a mask suggestion is written at this point.
            txtsubnetmask1.Focus()
        End If
    End Sub


    Private Sub txtstartipadd4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else

        End If
    End Sub

    ''' <summary>
    ''' A full last address box advances to the first mask box, which also triggers the mask
    ''' suggestion.
    ''' </summary>
    Private Sub txtstartipadd4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtstartipadd4.TextChanged
        If Len(txtstartipadd4.Text) >= 3 Then
            If Val(txtstartipadd4.Text) >= 0 And Val(txtstartipadd4.Text) <= 255 Then
                ' Focusing the first mask box raises its GotFocus handler before this line
                ' returns. That handler may write a suggested mask and, through the mask boxes'
                ' TextChanged handlers, move focus further, all while this handler is still
                ' running.
                txtsubnetmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                ' Clearing this box empties the fourth address octet. The mask suggestion then
                ' stops running, because it needs text in all four address boxes.
                txtstartipadd4.Text = ""
                txtstartipadd4.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Each time this box gains focus, it suggests a classful mask from the first address octet.
    ''' The suggestion overwrites any mask already typed. It only runs once all four address boxes
    ''' hold text.
    ''' </summary>
    Private Sub txtsubnetmask1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.GotFocus
        ' Because all four boxes must be non-empty, an address entered as "10", "", "", "" leaves
        ' the mask boxes untouched when focus arrives.
        If txtstartipadd1.Text <> "" And txtstartipadd2.Text <> "" And txtstartipadd3.Text <> "" And txtstartipadd4.Text <> "" Then
            Dim strstartip As String = txtstartipadd1.Text
            ' The first box holds a single octet with no dots, so Split returns one element.
            ' getstartipfrom(0) is therefore the whole box text, e.g. "172".
            Dim getstartipfrom() As String = Split(strstartip, ".")
            ' The string is compared with numbers through implicit conversion, so "10" counts as
            ' 10. An octet from 0 to 127 gives 255.0.0.0.
            If getstartipfrom(0) >= 0 And getstartipfrom(0) <= 127 Then
                ' When this assignment changes the box text to "255", the box's TextChanged
                ' handler moves focus to the second mask box. Each later 255 passes focus on the
                ' same way, so after a suggestion focus can end up as far along as the fourth mask
                ' box.
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 0
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf getstartipfrom(0) >= 128 And getstartipfrom(0) <= 191 Then
                ' An octet from 128 to 191 gives 255.255.0.0. For "172", the two "255" writes pass
                ' focus on twice, and focus stops in the third mask box.
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 0
                txtsubnetmask4.Text = 0
            ElseIf getstartipfrom(0) >= 192 And getstartipfrom(0) <= 223 Then
                txtsubnetmask1.Text = 255
                txtsubnetmask2.Text = 255
                txtsubnetmask3.Text = 255
                txtsubnetmask4.Text = 0
            Else

            End If
        End If
    End Sub

    ''' <summary>
    ''' Right goes to the second mask box. Only the first mask box has a GotFocus handler here, so
    ''' no suggestion runs when focus arrives in the second.
    ''' </summary>
    Private Sub txtsubnetmask1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask2.Focus()
        End If
    End Sub

    Private Sub txtsubnetmask1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' This handler also runs for text written by the suggestion. Writing "255" here is what passes
    ''' focus to the second mask box during GotFocus.
    ''' </summary>
    Private Sub txtsubnetmask1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask1.TextChanged
        If Len(txtsubnetmask1.Text) >= 3 Then
            If Val(txtsubnetmask1.Text) >= 0 And Val(txtsubnetmask1.Text) <= 255 Then
                txtsubnetmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask1.Text = ""
                txtsubnetmask1.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right goes to the third mask box and Left back to the first. Left reaches the first mask box
    ''' and raises its GotFocus handler again, so a suggestion can overwrite the mask.
    ''' </summary>
    Private Sub txtsubnetmask2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubnetmask1.Focus()
        End If
    End Sub


    Private Sub txtsubnetmask2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub


    ''' <summary>
    ''' A valid "255", whether typed or written by the suggestion, moves focus to the third mask
    ''' box. "0" stays here because it is a single character.
    ''' </summary>
    Private Sub txtsubnetmask2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask2.TextChanged
        If Len(txtsubnetmask2.Text) >= 3 Then
            If Val(txtsubnetmask2.Text) >= 0 And Val(txtsubnetmask2.Text) <= 255 Then
                txtsubnetmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask2.Text = ""
                txtsubnetmask2.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right goes to the last mask box and Left back to the second one.
    ''' </summary>
    Private Sub txtsubnetmask3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubnetmask2.Focus()
        End If
    End Sub


    Private Sub txtsubnetmask3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub


    ''' <summary>
    ''' For example, "255" advances to the fourth mask box. "256" is rejected, even though the value
    ''' is only checked against the octet range and not against the other mask boxes.
    ''' </summary>
    Private Sub txtsubnetmask3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask3.TextChanged
        If Len(txtsubnetmask3.Text) >= 3 Then
            If Val(txtsubnetmask3.Text) >= 0 And Val(txtsubnetmask3.Text) <= 255 Then
                txtsubnetmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask3.Text = ""
                txtsubnetmask3.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' From the last mask box, Right crosses into the first gateway box.
    ''' </summary>
    Private Sub txtsubnetmask4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtsubnetmask3.Focus()
        ElseIf e.KeyCode = Keys.Right Then
            txtdefgate1.Focus()
        End If
    End Sub


    ''' <summary>
    ''' The filter is the same as in the other boxes. Mask values are typed as decimal octets such
    ''' as "255" or "0", not as a prefix length.
    ''' </summary>
    Private Sub txtsubnetmask4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' A full last mask box advances to the first gateway box.
    ''' </summary>
    Private Sub txtsubnetmask4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsubnetmask4.TextChanged
        If Len(txtsubnetmask4.Text) >= 3 Then
            If Val(txtsubnetmask4.Text) >= 0 And Val(txtsubnetmask4.Text) <= 255 Then
                ' This links the mask and gateway groups. A valid last mask octet such as "128"
                ' moves focus to the first gateway box.
                txtdefgate1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask4.Text = ""
                txtsubnetmask4.Focus()
            End If
        Else
        End If
    End Sub


    ''' <summary>
    ''' Left is not handled, so the arrows do not return from here to the last mask box. Right moves
    ''' to the second gateway box.
    ''' </summary>
    Private Sub txtdefgate1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate2.Focus()
        End If
    End Sub


    Private Sub txtdefgate1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' A valid three-digit value, such as "192", advances to the second gateway box. An
    ''' out-of-range value is cleared and keeps focus.
    ''' </summary>
    Private Sub txtdefgate1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate1.TextChanged
        If Len(txtdefgate1.Text) >= 3 Then
            If Val(txtdefgate1.Text) >= 0 And Val(txtdefgate1.Text) <= 255 Then
                txtdefgate2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtdefgate1.Text = ""
                txtdefgate1.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right goes to the third gateway box and Left back to the first one.
    ''' </summary>
    Private Sub txtdefgate2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdefgate1.Focus()
        End If
    End Sub


    Private Sub txtdefgate2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' For example, "168" advances to the third gateway box. Values of one or two digits are
    ''' accepted without a range check until a third digit is typed.
    ''' </summary>
    Private Sub txtdefgate2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate2.TextChanged
        If Len(txtdefgate2.Text) >= 3 Then
            If Val(txtdefgate2.Text) >= 0 And Val(txtdefgate2.Text) <= 255 Then
                txtdefgate3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtdefgate2.Text = ""
                txtdefgate2.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Right goes to the last gateway box and Left back to the second one.
    ''' </summary>
    Private Sub txtdefgate3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdefgate2.Focus()
        End If
    End Sub


    Private Sub txtdefgate3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' A valid three-digit value advances to the last gateway box. Its TextChanged handler then
    ''' crosses into the preferred DNS group.
    ''' </summary>
    Private Sub txtdefgate3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate3.TextChanged
        If Len(txtdefgate3.Text) >= 3 Then
            If Val(txtdefgate3.Text) >= 0 And Val(txtdefgate3.Text) <= 255 Then
                txtdefgate4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtdefgate3.Text = ""
                txtdefgate3.Focus()
            End If
        Else
        End If

    End Sub

    ''' <summary>
    ''' From the last gateway box, Right crosses into the first preferred DNS box.
    ''' </summary>
    Private Sub txtdefgate4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdefgate3.Focus()
        ElseIf e.KeyCode = Keys.Right Then
            txtprefdns1.Focus()
        End If
    End Sub


    ''' <summary>
    ''' The filter matches the other octet boxes. Only where focus goes after this box sets it apart
    ''' from the rest of the group.
    ''' </summary>
    Private Sub txtdefgate4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else


        End If
    End Sub

    ''' <summary>
    ''' A full last gateway box advances to the first preferred DNS box.
    ''' </summary>
    Private Sub txtdefgate4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdefgate4.TextChanged
        If Len(txtdefgate4.Text) >= 3 Then
            If Val(txtdefgate4.Text) >= 0 And Val(txtdefgate4.Text) <= 255 Then
                ' This links the gateway and DNS groups. A valid last gateway octet such as "254"
                ' moves focus to the first preferred DNS box.
                txtprefdns1.Focus()
            Else
                ' An invalid last gateway octet is cleared here, and focus stays in the gateway
                ' group instead of moving to the DNS boxes.
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtdefgate4.Text = ""
                txtdefgate4.Focus()
            End If
        Else
        End If

    End Sub

End Class
