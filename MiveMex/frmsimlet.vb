' Shows one simlet question: a fixed instruction text, a scenario given to JunosExSim1 through the
' question's Exp_Conf value, and up to five numbered sub-questions, each answered with radio
' buttons (SQtype "S") or check boxes ("M"). Load reads Simlet_Mqus, builds the numbered buttons
' and shows sub-question 1. Each button press saves the shown sub-question's picks into
' Simlet_Ans.AnsSel, scores them into Simlet_SubQus.score, then rebuilds the option controls for
' the chosen sub-question. The fields simsubqid and simsubqtyp name the sub-question on screen and
' pick which option array is live, so the save, score, colour and reset routines all need
' populatesimletsubques to have set them first. Global flags pick exam mode (no answer or
' explanation buttons) or review mode (gblnResOpen or gblnrevbutclk: read-only options, picks
' coloured right or wrong, correct answers marked), and gstrfontcolor picks a black or snow theme.
Imports System.Data.OleDb

Public Class frmsimlet

    Dim simqname As String
    ''' <summary>
    ''' Sub-question on screen. It is set from the numbered button caption, so it runs from 1 to
    ''' noofsimqus, and every Simlet_Ans and Simlet_SubQus query filters on it together with
    ''' gintqid.
    ''' </summary>
    Dim simsubqid As Integer
    ''' <summary>
    ''' "S" means one answer, held in rdotestsim; "M" means several, held in chktestsim. Layout,
    ''' colouring, saving and clearing all branch on this value.
    ''' </summary>
    Dim simsubqtyp As String
    Dim simsubqname As String
    ''' <summary>
    ''' Sub-question count from Simlet_Mqus.noofqus. It decides how many of the five created buttons
    ''' are shown, so it must not exceed five.
    ''' </summary>
    Dim noofsimqus As Integer
    ''' <summary>
    ''' Exp_Conf value of the question, passed to JunosExSim1.load_configfile.
    ''' </summary>
    Dim expconf As String
    Dim strhtmlpath As String
    ''' <summary>
    ''' Built at run time: the sub-question buttons, the options of a single-answer (radio) or
    ''' multiple-answer (check box) sub-question, and the sub-question's text.
    ''' </summary>
    Dim buttestsimques() As Button
    ''' <summary>
    ''' Index i in these arrays matches the i-th Simlet_Ans row in AnsId order, and the colour and
    ''' show-answer routines rely on that match when they walk the same query.
    ''' </summary>
    Dim rdotestsim() As RadioButton
    Dim chktestsim() As CheckBox
    Dim lbltestsimsubques As Label

#Region " For Form Sizing "
    'for jumping to front when form is restored (opened) from task bar
    Const SC_RESTORE As Integer = 0
    ''' <summary>
    ''' WM_SIZE carries the kind of resize in WParam: 0 for a restore (named SC_RESTORE here), 1 for
    ''' minimized and 2 for maximized.
    ''' </summary>
    Const WM_SIZE As Integer = &H5
    Const SIZE_MINIMIZED As Integer = 1
    Const SIZE_MAXIMIZED As Integer = 2

    'this event is used for identification when form is restored (opened) from task bar
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Only a change to maximized or restored triggers a relayout of the text and options;
        ' minimizing needs no layout.
        If m.Msg = WM_SIZE Then 'Form Size changed
            If m.WParam.ToInt64 = SIZE_MINIMIZED Then 'Minimized

            ElseIf m.WParam.ToInt64 = SIZE_MAXIMIZED Then 'Maximized
                setformcontrolsfor_windowstatechange()

            ElseIf m.WParam.ToInt64 = SC_RESTORE Then ' Form Restored (opened) from task bar
                setformcontrolsfor_windowstatechange()

            End If
        End If
        ' Every message still reaches the base handler, so the form keeps its default window
        ' behaviour.
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Rewraps the instruction and sub-question labels to the new panel widths, then restacks the
    ''' options 10 pixels apart below the sub-question label. Example: a label with Top 60 and
    ''' Height 40 puts option 0 at 110, and if that option is 24 high the next one goes to 144.
    ''' </summary>
    Private Sub setformcontrolsfor_windowstatechange()
        Dim i As Integer = 0
        ' Both panels go back to the top first, so the Top values set below are measured from the
        ' unscrolled start of each panel.
        panelsimletinstr.VerticalScroll.Value = 0
        panelansoption.VerticalScroll.Value = 0
        If Not lbltestsimsubques Is Nothing Then
            ' A height of 0 in MaximumSize leaves the height free, so the auto-sized label wraps
            ' at this width and grows downward.
            lbltestsimsubques.MaximumSize = New Size(panelansoption.Width - 50, 0)
        End If
        lblsimletques.MaximumSize = New Size(panelsimletinstr.Width - 30, 0)
        ' GetPreferredSize with the capped width gives the wrapped height for the label's text.
        lblsimletques.Size = lblsimletques.GetPreferredSize(lblsimletques.MaximumSize)
        ' Only the array matching the current type holds live controls; the other keeps the
        ' one-slot placeholder left by populatesimletsubquesansoption.
        If simsubqtyp = "S" Then
            For i = 0 To UBound(rdotestsim)
                If i = 0 Then
                    rdotestsim(i).Top = lbltestsimsubques.Top + lbltestsimsubques.Height + 10
                Else
                    rdotestsim(i).Top = rdotestsim(i - 1).Top + rdotestsim(i - 1).Height + 10
                End If
            Next
        ElseIf simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                If i = 0 Then
                    chktestsim(i).Top = lbltestsimsubques.Top + lbltestsimsubques.Height + 10
                Else
                    chktestsim(i).Top = chktestsim(i - 1).Top + chktestsim(i - 1).Height + 10
                End If
            Next
        End If
    End Sub

#End Region

    Private Sub frmsimlet_Load(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs first because it sets simsubqtyp and creates the option controls that the
        ' disable, explanation and colour steps below work on.
        populatesimlettypeques()
        lblsimqid.Text = gintqid
        fetch_explanation()
        ' Exam mode hides the help buttons. fetch_explanation has already left the explanation
        ' button alone when this flag is set.
        If gblnExamMode = True Then
            butshowans.Visible = False
            butexpln.Visible = False
        End If
        ' Review from results (gblnResOpen) and review by button (gblnrevbutclk) get the same
        ' read-only treatment: options disabled, timer and reset hidden, and the explanation shown
        ' whenever the question has one.
        If gblnResOpen = True Then
            disabletest_simletctls()
            lbltime.Visible = False
            butshowans.Visible = False
            butreset.Visible = False
            butexpln.Text = "Explanation"
            fetch_explanation_inrevmode()
        End If
        If gblnrevbutclk = True Then
            butshowans.Visible = False
            disabletest_simletctls()
            lbltime.Visible = False
            butreset.Visible = False
            lbltime.Visible = False
            butreset.Visible = False
            butexpln.Text = "Explanation"
            fetch_explanation_inrevmode()
        End If
        ' The theme goes last. In review mode it also repaints the picks and the correct answers,
        ' so it must follow the option build.
        If gstrfontcolor = "black" Then
            proctochange_controlcolortoblack()
        ElseIf gstrfontcolor = "snow" Then
            proctochange_controlcolortosnow()
        End If
    End Sub

    ''' <summary>
    ''' Snow theme: pale backgrounds with black text on the panels, labels and live options. In
    ''' review mode the options are first repainted plain, then the stored picks get their right or
    ''' wrong colour, and show_simlettypequesans checks and greens the correct answers; each later
    ''' step overwrites earlier colours on the same option.
    ''' </summary>
    Private Sub proctochange_controlcolortosnow()
        panelsimletinstr.BackColor = Color.Snow
        lblsimlet.BackColor = Color.Snow
        lblsimlet.ForeColor = Color.Black
        lblsimletques.BackColor = Color.Snow
        lblsimletques.ForeColor = Color.Black
        panelansoption.BackColor = Color.Snow
        lblselquesnum.BackColor = Color.Snow
        lblselquesnum.ForeColor = Color.Black
        lbltestsimsubques.BackColor = Color.Snow
        lbltestsimsubques.ForeColor = Color.Black
        If simsubqtyp = "S" Then
            For i = 0 To UBound(rdotestsim)
                rdotestsim(i).ForeColor = Color.Black
                rdotestsim(i).BackColor = Color.Snow
            Next
            If gblnResOpen = True Or gblnrevbutclk = True Then
                For i = 0 To UBound(rdotestsim)
                    rdotestsim(i).ForeColor = Color.Black
                    rdotestsim(i).BackColor = Color.Snow
                Next
                checkfor_testletansforsingletypeques_colorchange()
                show_simlettypequesans()
            End If
        ElseIf simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                chktestsim(i).ForeColor = Color.Black
                chktestsim(i).BackColor = Color.Snow
            Next
            If gblnResOpen = True Or gblnrevbutclk = True Then
                For i = 0 To UBound(chktestsim)
                    chktestsim(i).ForeColor = Color.Black
                    chktestsim(i).BackColor = Color.Snow
                Next
                checkfor_testletansformultipletypeques_colorchange()
                show_simlettypequesans()
            End If
        End If
    End Sub

    ''' <summary>
    ''' For a single-answer sub-question, walks the options in AnsId order, which is the order
    ''' rdotestsim was filled in, so counter i points at the radio button for each row. A stored
    ''' pick (AnsSel not 0) is compared with the AnsId of the first CorrectAns row. Saving writes
    ''' the option's own AnsId into AnsSel, so equal values mean a right pick. Example: AnsSel 3
    ''' with correct AnsId 3 gives PaleGreen; with correct AnsId 2 it gives the (255,106,106)
    ''' colour.
    ''' </summary>
    Private Sub checkfor_testletansforsingletypeques_colorchange()
        Dim cmdtestsimuans As New OleDbCommand("select * from Simlet_Ans where Qid=" & gintqid & " and SubQid = " & simsubqid & " order by AnsId ", con)
        Dim drtestsimuans As OleDbDataReader = cmdtestsimuans.ExecuteReader
        Dim i As Integer
        While drtestsimuans.Read
            Dim cmcheckansmarked As New OleDbCommand("select AnsSel from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and AnsId=? and AnsSel<>0", con)
            ' The row's first column is its AnsId, bound to the ? placeholder.
            cmcheckansmarked.Parameters.AddWithValue("?", drtestsimuans(0))
            Dim drcheckansmarked As OleDbDataReader = cmcheckansmarked.ExecuteReader
            If drcheckansmarked.HasRows Then
                drcheckansmarked.Read()
                Dim cmcorrectans As New OleDbCommand("select AnsId from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and CorrectAns=Yes order by AnsId", con)
                Dim drcorrectans As OleDbDataReader = cmcorrectans.ExecuteReader
                drcorrectans.Read()
                If drcorrectans(0) <> drcheckansmarked(0) Then
                    rdotestsim(i).BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(106, Byte), Integer))
                Else
                    rdotestsim(i).BackColor = Color.PaleGreen
                End If
                drcorrectans.Close()
            End If
            drcheckansmarked.Close()
            ' i advances for every row, picked or not, to keep it in step with the option array.
            i = i + 1
        End While
        drtestsimuans.Close()
    End Sub

    ''' <summary>
    ''' Same walk for a multiple-answer sub-question, but each picked check box is judged by its own
    ''' row's CorrectAns field, so several options can be green at once. Unpicked options keep their
    ''' current colour.
    ''' </summary>
    Private Sub checkfor_testletansformultipletypeques_colorchange()
        Dim cmdtestsimuans As New OleDbCommand("select * from Simlet_Ans where Qid=" & gintqid & " and SubQid = " & simsubqid & " order by AnsId ", con)
        Dim drtestsimuans As OleDbDataReader = cmdtestsimuans.ExecuteReader
        Dim i As Integer
        While drtestsimuans.Read
            Dim cmcheckansmarked As New OleDbCommand("select AnsSel from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and AnsId=? and AnsSel<>0", con)
            cmcheckansmarked.Parameters.AddWithValue("?", drtestsimuans(0))
            Dim drcheckansmarked As OleDbDataReader = cmcheckansmarked.ExecuteReader
            If drcheckansmarked.HasRows Then
                drcheckansmarked.Read()
                ' Several options may be correct, so each pick follows its own option's CorrectAns.
                If drtestsimuans("CorrectAns") <> True Then
                    chktestsim(i).BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(106, Byte), Integer))
                Else
                    chktestsim(i).BackColor = Color.PaleGreen
                End If
            End If
            drcheckansmarked.Close()
            i = i + 1
        End While
        drtestsimuans.Close()
    End Sub

    ''' <summary>
    ''' Black-theme mirror of the snow routine: white text on black, and DimGray option backgrounds
    ''' in review mode before the picks and correct answers are coloured.
    ''' </summary>
    Private Sub proctochange_controlcolortoblack()
        panelsimletinstr.BackColor = Color.Black
        lblsimlet.BackColor = Color.Black
        lblsimlet.ForeColor = Color.White
        lblsimletques.BackColor = Color.Black
        lblsimletques.ForeColor = Color.White
        panelansoption.BackColor = Color.Black
        lblselquesnum.BackColor = Color.Black
        lblselquesnum.ForeColor = Color.White
        lbltestsimsubques.BackColor = Color.Black
        lbltestsimsubques.ForeColor = Color.White
        If simsubqtyp = "S" Then
            For i = 0 To UBound(rdotestsim)
                rdotestsim(i).ForeColor = Color.White
                rdotestsim(i).BackColor = Color.Black
            Next
            If gblnResOpen = True Or gblnrevbutclk = True Then
                For i = 0 To UBound(rdotestsim)
                    rdotestsim(i).ForeColor = Color.White
                    rdotestsim(i).BackColor = Color.DimGray
                Next
                checkfor_testletansforsingletypeques_colorchange()
                show_simlettypequesans()
            End If
        ElseIf simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                chktestsim(i).ForeColor = Color.White
                chktestsim(i).BackColor = Color.Black
            Next
            If gblnResOpen = True Or gblnrevbutclk = True Then
                For i = 0 To UBound(chktestsim)
                    chktestsim(i).ForeColor = Color.White
                    chktestsim(i).BackColor = Color.DimGray
                Next
                checkfor_testletansformultipletypeques_colorchange()
                show_simlettypequesans()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the question's Expln text, where the string NA marks a question with no explanation.
    ''' Outside exam mode the explanation button follows that text; in exam mode the load handler
    ''' hides the button.
    ''' </summary>
    Private Sub fetch_explanation()
        Dim cmdexpln As New OleDbCommand("SELECT Expln FROM Questions where QId = " & gintqid, con)
        Dim drexpln As OleDbDataReader = cmdexpln.ExecuteReader
        drexpln.Read()
        ' A Questions row for gintqid is required here, because the field is read without checking
        ' the result of Read.
        Dim strexpln As String = drexpln("Expln")
        If gblnExamMode <> True Then
            If strexpln <> "NA" Then
                butexpln.Visible = True
            Else
                butexpln.Visible = False
            End If
        End If
        drexpln.Close()
    End Sub

    ''' <summary>
    ''' Review-mode version: shows the explanation button whenever Expln is not NA, whatever the
    ''' exam mode. It returns no value, and callers use it only for this effect.
    ''' </summary>
    Private Function fetch_explanation_inrevmode()
        Dim cmdexpln As New OleDbCommand("SELECT Expln FROM Questions where QId = " & gintqid, con)
        Dim drexpln As OleDbDataReader = cmdexpln.ExecuteReader
        drexpln.Read()
        If CStr(drexpln("Expln")) <> "NA" Then
            butexpln.Visible = True
        Else
            butexpln.Visible = False
        End If
        drexpln.Close()
    End Function

    ''' <summary>
    ''' Looks up tblhtmlfilepath for the given question and returns the second column of the first
    ''' row. When no row matches, the function value is never assigned, so the result is Nothing.
    ''' </summary>
    Private Function checkforhtmlexpln(ByVal intqqid As Integer) As String
        Dim cmdchkhtml As New OleDbCommand("select * from tblhtmlfilepath where Qid=" & intqqid, con)
        Dim drchkhtml As OleDbDataReader = cmdchkhtml.ExecuteReader
        If drchkhtml.HasRows Then
            drchkhtml.Read()
            checkforhtmlexpln = drchkhtml(1)
        End If
        drchkhtml.Close()
    End Function

    ''' <summary>
    ''' Reads the question's name, Exp_Conf and sub-question count from Simlet_Mqus, hands the
    ''' application folder and Exp_Conf to JunosExSim1, then builds the instruction text and the
    ''' numbered buttons. It shows sub-question 1 with its button highlighted. With no Simlet_Mqus
    ''' row the fields keep their defaults, noofsimqus stays 0 and no button is shown, but
    ''' sub-question 1 is still loaded.
    ''' </summary>
    Private Sub populatesimlettypeques()
        panelqid.Visible = True
        panelqid.BringToFront()
        Dim cmdsimlettest As New OleDbCommand("select * from Simlet_Mqus where Qid=" & gintqid, con)
        Dim drsimlettest As OleDbDataReader = cmdsimlettest.ExecuteReader
        If drsimlettest.HasRows Then
            drsimlettest.Read()
            simqname = drsimlettest("QName")
            expconf = drsimlettest("Exp_Conf")
            noofsimqus = drsimlettest("noofqus")
        End If
        ' JunosExSim1 receives the folder and is initialised before the configuration is loaded.
        JunosExSim1.get_applicationpath = My.Application.Info.DirectoryPath
        JunosExSim1.initialize_controls_variables()
        JunosExSim1.load_configfile(expconf)

        drsimlettest.Close()

        panelsimletinstr.Visible = True
        populatesimletinstr()
        panelansoption.Visible = True
        createbuttonfortestsimques()
        ' Sub-question ids start at 1, matching the button captions set below.
        populatesimletsubques(1)
        For i = 0 To noofsimqus - 1
            buttestsimques(i).Visible = True
            ' The caption is the sub-question id; butestsimques_click reads it back into
            ' simsubqid.
            buttestsimques(i).Text = i + 1
            buttestsimques(i).Enabled = True
        Next
        ' Green marks the sub-question on screen; the click handler moves the green to the pressed
        ' button.
        buttestsimques(0).BackColor = Color.PaleGreen
    End Sub

    ''' <summary>
    ''' Fills the fixed instruction label in the global font size and wraps it to the panel width
    ''' less 30 pixels.
    ''' </summary>
    Private Sub populatesimletinstr()
        lblselquesnum.Font = New Font("Microsoft Sans Serif", Gintfontsize, FontStyle.Bold)
        lblsimletques.Text = "This type of question consists of answering multiple questions (Usually, 3 or 4 questions) based on a given scenario. It may consist of a simulation based a network diagram (Exhibit) or just a plain text.  All necessary commands are available for completing the exercise.A network device may be selected by clicking on it or by selecting the device from the drop-down box. Once the required device is selected, it is possible to view the configuration by issuing appropriate commands. " & vbCrLf & vbCrLf & "Task: Refer to the network given by clicking on the Exhibit button. Answer the following questions." & vbCrLf & vbCrLf & "Note: You may switch between the questions by selecting (clicking) the one you want to answer. You will be able to change the answer afterwards."
        lblsimletques.Font = New Font("Microsoft Sans Serif", Gintfontsize, FontStyle.Regular)
        lblsimlet.Font = New Font("Microsoft Sans Serif", gintfontsize, FontStyle.Bold)
        lblsimletques.MaximumSize = New Size(panelsimletinstr.Width - 30, 0)
        lblsimletques.Size = lblsimletques.GetPreferredSize(lblsimletques.MaximumSize)
    End Sub

    ''' <summary>
    ''' Creates hidden, disabled buttons in slots 0 to 4, laid out in a row to the right of
    ''' lblselquesnum, each starting 10 pixels after the previous button's right edge. So at most
    ''' five sub-questions can be offered.
    ''' </summary>
    Private Sub createbuttonfortestsimques()
        Dim i As Integer
        ReDim buttestsimques(5)
        For i = 0 To 4
            buttestsimques(i) = New Button
            buttestsimques(i).Name = "buttestsimques" & (i + 1)
            buttestsimques(i).Visible = False
            buttestsimques(i).Enabled = False
            buttestsimques(i).Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            buttestsimques(i).Size = New Size(40, 27)
            buttestsimques(i).BackColor = Color.FromKnownColor(KnownColor.Control)
            buttestsimques(i).AutoSize = True
            panelansoption.Controls.Add(buttestsimques(i))
            ' MouseDown triggers the switch, so it fires when the button is pressed rather than
            ' when it is released.
            AddHandler buttestsimques(i).MouseDown, AddressOf butestsimques_click
            If i = 0 Then
                buttestsimques(i).Left = lblselquesnum.Left + lblselquesnum.Width + 10
                buttestsimques(i).Top = lblselquesnum.Top
            Else
                buttestsimques(i).Top = lblselquesnum.Top
                buttestsimques(i).Left = buttestsimques(i - 1).Left + buttestsimques(i - 1).Width + 10
            End If
        Next
    End Sub

    ''' <summary>
    ''' Switches sub-questions. It turns Show Answer off, saves and scores the current picks (except
    ''' in review), removes the old controls, loads the pressed sub-question and recolours the
    ''' buttons.
    ''' </summary>
    Private Sub butestsimques_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If butshowans.BackColor = Color.White Then butshowans.BackColor = Color.FromKnownColor(KnownColor.Control)
        Dim butclicked As Button = CType(sender, Button)
        ' Saving has to come before clearing, because it reads the checked state of the controls
        ' that are about to be removed and uses the old simsubqid.
        If gblnrevbutclk = False And gblnResOpen = False Then
            save_Simlettypequesans()
        End If
        cleartestsimansoption_controls()
        ' The button caption converts to the integer id; for example, caption 3 selects SubQid 3.
        simsubqid = butclicked.Text
        For i = 0 To noofsimqus - 1
            If simsubqid = buttestsimques(i).Text Then
                buttestsimques(i).BackColor = Color.PaleGreen
            Else
                buttestsimques(i).BackColor = Color.FromKnownColor(KnownColor.Control)
            End If
        Next

        populatesimletsubques(simsubqid)
        ' Review mode keeps the new options read-only.
        If gblnResOpen = True Or gblnrevbutclk = True Then
            disabletest_simletctls()
        End If
        If gblnResOpen = True Then
            disabletest_simletctls()
        End If
        ' New options are created with snow backgrounds, so the theme is reapplied by reading the
        ' panel's back colour. In review mode this also repaints the picks and correct answers for
        ' the new sub-question.
        If panelansoption.BackColor = Color.Black Then
            proctochange_controlcolortoblack()
        ElseIf panelansoption.BackColor = Color.Snow Then
            proctochange_controlcolortosnow()
        End If
    End Sub

    ''' <summary>
    ''' Takes the sub-question label and the live option controls off the panel. simsubqtyp still
    ''' holds the old type at this point, and that type decides which array is removed.
    ''' </summary>
    Private Sub cleartestsimansoption_controls()
        panelansoption.Controls.Remove(lbltestsimsubques)
        Dim i As Integer
        If simsubqtyp = "S" Then
            For i = 0 To UBound(rdotestsim)
                panelansoption.Controls.Remove(rdotestsim(i))
            Next
        ElseIf simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                panelansoption.Controls.Remove(chktestsim(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Disables every option of the live array, so the picks stay visible but cannot be changed.
    ''' </summary>
    Private Sub disabletest_simletctls()
        Dim i As Integer
        If simsubqtyp = "S" Then
            For i = 0 To UBound(rdotestsim)
                rdotestsim(i).Enabled = False
            Next
        ElseIf simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                chktestsim(i).Enabled = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stores the picks of the sub-question on screen and rescores it. All AnsSel values for the
    ''' sub-question are zeroed first, so an option unpicked since the last save does not stay
    ''' selected. Then each checked option writes its own AnsId, taken from Tag, into AnsSel, so
    ''' non-zero means picked. Example: checking the option tagged 4 sets AnsSel=4 on the row with
    ''' AnsId 4.
    ''' </summary>
    Private Sub save_Simlettypequesans()
        '1st make answer =0
        Dim cmdresetans As New OleDbCommand("update Simlet_Ans set AnsSel=0 where Qid=" & gintqid & " and SubQid=" & simsubqid, con)
        cmdresetans.ExecuteNonQuery()
        Dim i As Integer
        Dim no As Integer
        If simsubqtyp = "S" Then
            For i = 0 To UBound(rdotestsim)
                If rdotestsim(i).Checked = True Then
                    no = Val(rdotestsim(i).Tag)
                    Dim cmdsaveans As New OleDbCommand("update Simlet_Ans set AnsSel =" & no & " where Qid=" & gintqid & " and SubQid = " & simsubqid & " and AnsId=" & no, con)
                    cmdsaveans.ExecuteNonQuery()
                End If
            Next
        ElseIf simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                ' CheckState 1 is Checked, so indeterminate boxes are not saved.
                If chktestsim(i).CheckState = 1 Then
                    no = Val(chktestsim(i).Tag)
                    Dim cmdsaveans As New OleDbCommand("update Simlet_Ans set AnsSel =" & no & " where Qid=" & gintqid & " and SubQid = " & simsubqid & " and AnsId=" & no, con)
                    cmdsaveans.ExecuteNonQuery()
                End If
            Next
        End If
        ' Scoring reads AnsSel back from the table, so it must run after the updates above.
        calculate_simletscore()
    End Sub


    ''' <summary>
    ''' Sets the Attempted flag of the current question in QuestIds.
    ''' </summary>
    Private Sub update_attemptedflag()
        'code to update Attempted Field for particular Qid
        Dim cmdupdate As New OleDbCommand("update QuestIds set Attempted = Yes where Qid=" & gintqid, con)
        cmdupdate.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Scores the current sub-question as 1 or 0 in Simlet_SubQus.score, using the stored AnsSel
    ''' values.
    ''' </summary>
    Private Sub calculate_simletscore()
        Dim drsore As OleDbDataReader
        Dim score As Integer
        Dim correctans As Integer
        Dim selectedans As Integer
        Dim ac As Integer = 0
        Dim ac4m As Integer = 0
        ' Single answer: the first CorrectAns row's AnsSel equals its AnsId only when that option
        ' was saved as picked. Example: correct AnsId 2 with AnsSel 2 scores 1, and AnsSel 0
        ' scores 0. With no correct row the score stays at its default of 0.
        If simsubqtyp = "S" Then ' for single ans type
            Dim cmdcorans As New OleDbCommand("select AnsId,AnsSel from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and CorrectAns =Yes", con)
            drsore = cmdcorans.ExecuteReader
            If drsore.HasRows Then
                drsore.Read()
                correctans = drsore(0)
                selectedans = drsore(1)
                If correctans = selectedans Then
                    score = 1
                Else
                    score = 0
                End If
            End If
            'updation of score
            Dim cmdupdatescore As New OleDbCommand("update Simlet_SubQus set score=" & score & " where Qid=" & gintqid & " and SubQid=" & simsubqid, con)
            cmdupdatescore.ExecuteNonQuery()
            drsore.Close()
        ElseIf simsubqtyp = "M" Then  ' for Multiple ans type
            ' Multiple answer: the score starts at 1 and drops to 0 on any mismatch.
            score = 1
            '1st find count for correct ans =ac
            Dim cmdcac As New OleDbCommand("select count(*) from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and CorrectAns=Yes", con)
            drsore = cmdcac.ExecuteReader
            If drsore.HasRows Then
                drsore.Read()
                ac = drsore(0)
            End If
            drsore.Close()
            '2nd find count for selected ans=ac4m
            Dim cmdcsa As New OleDbCommand("select count(*) from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and AnsSel<>0", con)
            drsore = cmdcsa.ExecuteReader
            If drsore.HasRows Then
                drsore.Read()
                ac4m = drsore(0)
            End If
            drsore.Close()
            ' If the counts of correct and picked options differ, an option was missed or an extra
            ' one picked. Equal counts still need every correct option to be picked. Example:
            ' correct {2,4} and picked {2,3} both count 2, but AnsId 4 has no pick, so the score
            ' is 0; picked {2,4} scores 1.
            If ac <> ac4m Then
                score = 0
            Else
                Dim cmdcorans As New OleDbCommand("select AnsId,AnsSel from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and CorrectAns =Yes", con)
                drsore = cmdcorans.ExecuteReader
                While drsore.Read
                    correctans = drsore(0)
                    Dim cmd4anssel As New OleDbCommand("select count(*) from Simlet_Ans where Qid=" & gintqid & "and SubQid=" & simsubqid & " and AnsId= " & correctans & " and AnsSel<>0", con)
                    Dim dr4anssel As OleDbDataReader = cmd4anssel.ExecuteReader
                    dr4anssel.Read()
                    ' The first correct option without a pick decides the score, and the loop
                    ' stops there.
                    If dr4anssel(0) = 0 Then
                        score = 0
                        Exit While
                    End If
                    dr4anssel.Close()
                End While
            End If
            drsore.Close()
            'updation of score
            Dim cmdupdatescore As New OleDbCommand("update Simlet_SubQus set score=" & score & " where Qid=" & gintqid & " and SubQid=" & simsubqid, con)
            cmdupdatescore.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Makes sqid current and reads its text and type from Simlet_SubQus. It then builds a new
    ''' wrapping label 25 pixels below the button row and builds the options under it. If no row
    ''' matches, the name and type of the previous sub-question are kept.
    ''' </summary>
    Private Sub populatesimletsubques(ByVal sqid As Integer)
        simsubqid = sqid
        Dim cmdsubqes As New OleDbCommand("select * from Simlet_SubQus where Qid=" & gintqid & " and SubQid=" & sqid, con)
        Dim drsubqes As OleDbDataReader = cmdsubqes.ExecuteReader
        If drsubqes.HasRows Then
            drsubqes.Read()
            simsubqname = drsubqes("SubQname")
            simsubqtyp = drsubqes("SQtype")
        End If
        drsubqes.Close()
        lbltestsimsubques = New Label
        lbltestsimsubques.AutoSize = True
        lbltestsimsubques.Size = New System.Drawing.Size(39, 13)
        lbltestsimsubques.Top = lblselquesnum.Top + lblselquesnum.Height + 25
        lbltestsimsubques.Left = lblselquesnum.Left
        lbltestsimsubques.Font = New Font("Microsoft Sans Serif", gintfontsize, FontStyle.Regular)
        lbltestsimsubques.Text = simsubqname
        lbltestsimsubques.MaximumSize = New Size(panelansoption.Width - 50, 0)
        panelansoption.Controls.Add(lbltestsimsubques)
        ' The options are placed relative to this label, so the label must be on the panel and
        ' sized first.
        populatesimletsubquesansoption()
    End Sub

    ''' <summary>
    ''' Builds one radio button or check box for each Simlet_Ans row in AnsId order, with the answer
    ''' text from the second column and the AnsId in Tag, stacked 10 pixels apart. Each option is
    ''' checked if its stored AnsSel is non-zero. In review mode the picks are also coloured, and
    ''' the correct answers are shown at the end.
    ''' </summary>
    Private Sub populatesimletsubquesansoption()
        Dim cmdansoption As New OleDbCommand("select * from Simlet_Ans where Qid=" & gintqid & " and SubQid = " & simsubqid & " order by AnsId ", con)
        Dim drsimletansoption As OleDbDataReader = cmdansoption.ExecuteReader
        ' Both arrays reset to one empty slot, and the loop then grows only the array that matches
        ' simsubqtyp.
        ReDim rdotestsim(0)
        ReDim chktestsim(0)
        Dim cnt As Integer = 0
        While drsimletansoption.Read
            If simsubqtyp = "S" Then
                ' ReDim Preserve grows the array by one slot per row, so index cnt matches the
                ' row's position.
                ReDim Preserve rdotestsim(cnt)
                rdotestsim(cnt) = New RadioButton
                rdotestsim(cnt).AutoSize = True
                rdotestsim(cnt).BackColor = Color.Snow
                rdotestsim(cnt).Size = New System.Drawing.Size(100, 20)
                rdotestsim(cnt).Font = New Font("Microsoft Sans Serif", gintfontsize, FontStyle.Regular)
                rdotestsim(cnt).Left = lbltestsimsubques.Left
                rdotestsim(cnt).Text = drsimletansoption(1)
                ' Tag carries the AnsId that save_Simlettypequesans writes into AnsSel.
                rdotestsim(cnt).Tag = drsimletansoption(0)
                panelansoption.Controls.Add(rdotestsim(cnt))
                If cnt = 0 Then
                    rdotestsim(cnt).Top = lbltestsimsubques.Top + lbltestsimsubques.Height + 10
                Else
                    rdotestsim(cnt).Top = rdotestsim(cnt - 1).Top + rdotestsim(cnt - 1).Height + 10
                End If
                'Here read values of control idno 1.If options present then checkedprop to be set-else defaultly checked prop to be false
                Dim cmdcheckselstates As New OleDbCommand("select AnsSel from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and AnsId=? and AnsSel<>0", con)
                cmdcheckselstates.Parameters.AddWithValue("?", drsimletansoption(0))
                Dim drcheckselstates As OleDbDataReader = cmdcheckselstates.ExecuteReader
                If drcheckselstates.HasRows Then
                    drcheckselstates.Read()
                    ' Checking a radio button clears the other radio buttons in the same panel, so
                    ' at most one stored pick shows.
                    rdotestsim(cnt).Checked = True
                    ' In review, the pick is compared with the first correct AnsId. AnsSel holds
                    ' the picked AnsId, so equal values mean a right pick.
                    If gblnrevbutclk = True Or gblnResOpen = True Then
                        'code to check whether ans selected was correct or wrg & to change color accordingly
                        Dim cmd4corectans As New OleDbCommand("select Ansid from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and CorrectAns=yes order by Ansid", con)
                        Dim dr4correctans As OleDbDataReader = cmd4corectans.ExecuteReader
                        dr4correctans.Read()
                        If drcheckselstates(0) <> dr4correctans(0) Then
                            rdotestsim(cnt).BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(106, Byte), Integer))
                        Else
                            rdotestsim(cnt).BackColor = Color.PaleGreen
                        End If
                        dr4correctans.Close()
                    End If
                End If
                drcheckselstates.Close()
            ElseIf simsubqtyp = "M" Then
                ReDim Preserve chktestsim(cnt)
                chktestsim(cnt) = New CheckBox
                chktestsim(cnt).AutoSize = True
                chktestsim(cnt).BackColor = Color.Snow
                chktestsim(cnt).Size = New System.Drawing.Size(87, 20)
                chktestsim(cnt).Font = New Font("Microsoft Sans Serif", gintfontsize, FontStyle.Regular)
                chktestsim(cnt).Left = lbltestsimsubques.Left
                chktestsim(cnt).Text = drsimletansoption(1)
                chktestsim(cnt).Tag = drsimletansoption(0)
                panelansoption.Controls.Add(chktestsim(cnt))
                If cnt = 0 Then
                    chktestsim(cnt).Top = lbltestsimsubques.Top + lbltestsimsubques.Height + 10
                Else
                    chktestsim(cnt).Top = chktestsim(cnt - 1).Top + chktestsim(cnt - 1).Height + 10
                End If
                'Here read values of control idno 1.If options present then checkstate prop to be set-else checked prop to be unchecked
                Dim cmdcheckselstates As New OleDbCommand("select AnsSel from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and AnsId=? and AnsSel<>0", con)
                cmdcheckselstates.Parameters.AddWithValue("?", drsimletansoption(0))
                Dim drcheckselstates As OleDbDataReader = cmdcheckselstates.ExecuteReader
                If drcheckselstates.HasRows Then
                    drcheckselstates.Read()
                    chktestsim(cnt).CheckState = 1
                    ' Check boxes are coloured here only when gblnrevbutclk is set.
                    If gblnrevbutclk = True Then
                        'code to check whether ans selected was correct or wrg & to change color accordingly
                        Dim cmd4corectans As New OleDbCommand("select Ansid from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " and CorrectAns=yes order by Ansid", con)
                        Dim dr4correctans As OleDbDataReader = cmd4corectans.ExecuteReader
                        dr4correctans.Read()
                        If drcheckselstates(0) <> dr4correctans(0) Then
                            chktestsim(cnt).BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(106, Byte), Integer))
                        Else
                            chktestsim(cnt).BackColor = Color.PaleGreen
                        End If
                        dr4correctans.Close()
                    End If
                End If
                drcheckselstates.Close()
            End If
            cnt = cnt + 1
        End While
        drsimletansoption.Close()
        ' In review mode the correct answers are checked and greened after all options exist.
        If gblnrevbutclk = True Or gblnResOpen = True Then
            show_simlettypequesans()
        End If
    End Sub

    ''' <summary>
    ''' Moves the instruction label left by the scroll amount; for example, NewValue 40 puts it at
    ''' Left -40.
    ''' </summary>
    Private Sub hscrsimletinstr_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
        lblsimletques.Left = 0 - e.NewValue
    End Sub

    Private Sub butsimuexhibit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butsimuexhibit.Click
        ' Passes the exhibit request to JunosExSim1.
        JunosExSim1.load_exhibit()
    End Sub

    ''' <summary>
    ''' Toggles Show Answer, using the button's back colour as its state: Control means off and
    ''' White means on. Turning it on checks and greens the correct answers. Turning it off calls
    ''' deselectans, which also clears the stored picks.
    ''' </summary>
    Private Sub butshowans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butshowans.Click
        If butshowans.BackColor = Color.FromKnownColor(KnownColor.Control) Then
            butshowans.BackColor = Color.White
            show_simlettypequesans()
        ElseIf butshowans.BackColor = Color.White Then
            butshowans.BackColor = Color.FromKnownColor(KnownColor.Control)
            deselectans()
        End If
    End Sub

    ''' <summary>
    ''' Unchecks the shown options, restores their theme colours from the panel's back colour, and
    ''' zeroes AnsSel for the sub-question. For radio buttons only the first checked one needs
    ''' clearing, because only one can be checked at a time.
    ''' </summary>
    Private Sub deselectans()
        If simsubqtyp = "S" Then
            For i = 0 To UBound(rdotestsim)
                If rdotestsim(i).Checked = True Then
                    rdotestsim(i).Checked = False
                    If panelansoption.BackColor = Color.Black Then
                        rdotestsim(i).BackColor = Color.Black
                        rdotestsim(i).ForeColor = Color.White
                    ElseIf panelansoption.BackColor = Color.Snow Then
                        rdotestsim(i).BackColor = Color.Snow
                        rdotestsim(i).ForeColor = Color.Black
                    End If
                    Exit For
                End If
            Next
        ElseIf simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                If chktestsim(i).CheckState = 1 Then
                    chktestsim(i).CheckState = 0
                    If panelansoption.BackColor = Color.Black Then
                        chktestsim(i).BackColor = Color.Black
                        chktestsim(i).ForeColor = Color.White
                    ElseIf panelansoption.BackColor = Color.Snow Then
                        chktestsim(i).BackColor = Color.Snow
                        chktestsim(i).ForeColor = Color.Black
                    End If

                End If
            Next
        End If
        'Updation of AnsSel=0
        Dim cmdupdateselfalse As New OleDbCommand("update Simlet_Ans set AnsSel=0 where Qid=" & gintqid & " and SubQid=" & simsubqid, con)
        cmdupdateselfalse.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Checks the correct options. For "M" all boxes are cleared first, then each row with
    ''' CorrectAns set is checked and greened. For "S" the loop stops at the first correct row, and
    ''' checking it clears any other radio button. If the checked option lies below the panel's
    ''' visible height, the panel scrolls to its end.
    ''' </summary>
    Private Sub show_simlettypequesans()
        Dim i As Integer
        If simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                chktestsim(i).CheckState = 0
            Next
        End If
        i = 0
        Dim cmdshowans As New OleDbCommand("select * from Simlet_Ans where Qid=" & gintqid & " and SubQid=" & simsubqid & " order by AnsId", con)
        Dim drshowans As OleDbDataReader = cmdshowans.ExecuteReader
        While drshowans.Read
            If simsubqtyp = "S" Then
                ' Index i follows the AnsId order used to build the arrays.
                rdotestsim(i).Checked = IIf(drshowans("CorrectAns") = True, True, False)
                If rdotestsim(i).Checked = True Then
                    rdotestsim(i).BackColor = Color.PaleGreen
                    If rdotestsim(i).Top + rdotestsim(i).Height > panelansoption.Height Then
                        panelansoption.VerticalScroll.Value = panelansoption.VerticalScroll.Maximum
                    End If
                    Exit While
                End If
            ElseIf simsubqtyp = "M" Then
                chktestsim(i).Checked = IIf(drshowans("CorrectAns") = True, True, False)
                If chktestsim(i).Checked = True Then
                    chktestsim(i).BackColor = Color.PaleGreen
                    If chktestsim(i).Top + chktestsim(i).Height > panelansoption.Height Then
                        panelansoption.VerticalScroll.Value = panelansoption.VerticalScroll.Maximum
                    End If
                End If
            End If
            i = i + 1
        End While
        drshowans.Close()
    End Sub

    ''' <summary>
    ''' Saves and scores the current sub-question before closing, except in review mode, where
    ''' nothing may change.
    ''' </summary>
    Public Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click

        If gblnrevbutclk = False And gblnResOpen = False Then
            save_Simlettypequesans()
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns Show Answer off, then asks before clearing; any reply other than No resets the answer.
    ''' </summary>
    Private Sub butreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butreset.Click
        If butshowans.BackColor = Color.White Then butshowans.BackColor = Color.FromKnownColor(KnownColor.Control)
        Dim intres As Integer
        intres = MsgBox("Do you want to reset the answer?", MsgBoxStyle.YesNo)
        If intres <> MsgBoxResult.No Then
            procto_unchecksimletans()
        End If
    End Sub

    ''' <summary>
    ''' Clears the stored selection and the score of the current sub-question only.
    ''' </summary>
    Private Sub procto_unchecksimletans()
        ' Unchecks the options the same way as deselectans, restoring theme colours from the
        ' panel's back colour.
        If simsubqtyp = "S" Then
            For i = 0 To UBound(rdotestsim)
                If rdotestsim(i).Checked = True Then
                    rdotestsim(i).Checked = False
                    If panelansoption.BackColor = Color.Black Then
                        rdotestsim(i).BackColor = Color.Black
                        rdotestsim(i).ForeColor = Color.White
                    ElseIf panelansoption.BackColor = Color.Snow Then
                        rdotestsim(i).BackColor = Color.Snow
                        rdotestsim(i).ForeColor = Color.Black
                    End If
                    Exit For
                End If
            Next
        ElseIf simsubqtyp = "M" Then
            For i = 0 To UBound(chktestsim)
                If chktestsim(i).CheckState = 1 Then
                    chktestsim(i).CheckState = 0
                    If panelansoption.BackColor = Color.Black Then
                        chktestsim(i).BackColor = Color.Black
                        chktestsim(i).ForeColor = Color.White
                    ElseIf panelansoption.BackColor = Color.Snow Then
                        chktestsim(i).BackColor = Color.Snow
                        chktestsim(i).ForeColor = Color.Black
                    End If
                End If
            Next
        End If
        'updation in table AnsSel=0
        Dim cmdstatefdupdation As New OleDbCommand("update Simlet_Ans set AnsSel=0 where Qid=" & gintqid & " and SubQid=" & simsubqid, con)
        cmdstatefdupdation.ExecuteNonQuery()
        ' The score is zeroed together with AnsSel, so the cleared sub-question counts as
        ' unanswered.
        Dim cmdupdatescore As New OleDbCommand("update Simlet_SubQus set score=0 where Qid=" & gintqid & " and SubQid=?", con)
        cmdupdatescore.Parameters.AddWithValue("?", simsubqid)
        cmdupdatescore.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Focus follows the mouse, so wheel events reach this panel.
    ''' </summary>
    Private Sub panelsimletinstr_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelsimletinstr.MouseEnter
        panelsimletinstr.Focus()
    End Sub

    Private Sub panelsimletinstr_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelsimletinstr.MouseWheel
        ' Each wheel notch moves the scroll value by 2, clamped to the scroll range. Example:
        ' Value 1 with the wheel turned up would give -1, so Minimum is used instead.
        If e.Delta > 0 Then
            If panelsimletinstr.VerticalScroll.Value - 2 >= panelsimletinstr.VerticalScroll.Minimum Then
                panelsimletinstr.VerticalScroll.Value -= 2
            Else
                panelsimletinstr.VerticalScroll.Value = panelsimletinstr.VerticalScroll.Minimum
            End If
        Else
            If panelsimletinstr.VerticalScroll.Value + 2 <= panelsimletinstr.VerticalScroll.Maximum Then
                panelsimletinstr.VerticalScroll.Value += 2
            Else
                panelsimletinstr.VerticalScroll.Value = panelsimletinstr.VerticalScroll.Maximum
            End If
        End If
    End Sub

    Private Sub panelansoption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelansoption.MouseEnter
        panelansoption.Focus()
    End Sub

    Private Sub panelansoption_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelansoption.MouseWheel
        ' Same 2-step wheel scrolling, clamped to the range, for the options panel.
        If e.Delta > 0 Then
            If panelansoption.VerticalScroll.Value - 2 >= panelansoption.VerticalScroll.Minimum Then
                panelansoption.VerticalScroll.Value -= 2
            Else
                panelansoption.VerticalScroll.Value = panelansoption.VerticalScroll.Minimum
            End If
        Else
            If panelansoption.VerticalScroll.Value + 2 <= panelansoption.VerticalScroll.Maximum Then
                panelansoption.VerticalScroll.Value += 2
            Else
                panelansoption.VerticalScroll.Value = panelansoption.VerticalScroll.Maximum
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens frmhtmlflashcard as a modal dialog, and once it closes gives focus back to
    ''' JunosExSim1.
    ''' </summary>
    Private Sub butexpln_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butexpln.Click
        Dim frmexpln As New frmhtmlflashcard()
        frmexpln.ShowDialog()
        frmexpln.Text = "Flash Card"
        JunosExSim1.Focus()
    End Sub

End Class
