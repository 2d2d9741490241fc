Namespace Global.JuniperExSim

    ''' <summary>
    ''' The router console as a control of the exam windows: a frmroutsim shown inside it with only its
    ''' console row, each member handing on to the console's own routine.
    ''' </summary>
    Public Class JunosExSim
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly frmconsole As New Dorribex.frmroutsim

        ''' <summary>
        ''' The application folder, set by the exam window before it initialises the console, which
        ''' finds its database and lab files there through App_path.
        ''' </summary>
        Public Property get_applicationpath As String

        Public Sub New()
            frmconsole.TopLevel = False
            frmconsole.FormBorderStyle = FormBorderStyle.None
            frmconsole.Dock = DockStyle.Fill
            ' The picture, buttons, clock and lab rows have fixed heights; only the console row stays.
            For Each rowstyle As RowStyle In frmconsole.TableLayoutPanel1.RowStyles
                If rowstyle.SizeType = SizeType.Absolute Then rowstyle.Height = 0
            Next
            Controls.Add(frmconsole)
        End Sub

        ''' <summary>
        ''' Opens the simulator's database when no window of the program has, then shows the console,
        ''' whose Load puts the default lab and the welcome text in place.
        ''' </summary>
        Public Sub initialize_controls_variables()
            If Dorribex.modsim.con Is Nothing Then Dorribex.modsim.procto_accdatabase()
            frmconsole.Show()
        End Sub

        ''' <summary>Loads a lab exported by the designer, by its name in exp_conf; no name keeps the default lab.</summary>
        Public Sub load_expfile(ByVal strfname As String)
            If strfname <> "" Then frmconsole.load_exportedfile(Dorribex.modsim.App_path() & "\exp_conf\" & strfname)
        End Sub

        ''' <summary>Loads a saved configuration, by its name in user_conf; no name keeps the default lab.</summary>
        Public Sub load_configfile(ByVal strfname As String)
            If strfname <> "" Then frmconsole.load_configuration(Dorribex.modsim.App_path() & "\user_conf\" & strfname)
        End Sub

        ''' <summary>The network diagram of the loaded lab, where a device can be picked.</summary>
        Public Sub load_exhibit()
            frmconsole.cmdnetwdgm_Click(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The whole console text.</summary>
        Public Function copytofile() As String
            Return frmconsole.txtconsole.Text
        End Function

        ''' <summary>The commands typed, a "user@&lt;device&gt;&lt;prompt&gt;&lt;command&gt;" line each.</summary>
        Public Function copytofile1() As String
            Return frmconsole.strconsoleres1
        End Function

        ''' <summary>Replaces the console text with strcontent and a fresh prompt to go on from.</summary>
        Public Sub DispSimufcont(ByVal strcontent As String)
            frmconsole.txtconsole.SelectionStart = 0
            frmconsole.txtconsole.SelectionLength = Len(frmconsole.txtconsole.Text)
            frmconsole.txtconsole.SelectedText = strcontent & vbCrLf & Dorribex.modsim.cli_prompt
        End Sub

        ''' <summary>Back to the welcome text and a prompt, with no typed commands kept.</summary>
        Public Sub cleartextcontent()
            Dorribex.modsim.frm_load_labs = True
            frmconsole.proctoset_txtcontents()
        End Sub

        ''' <summary>Shows the answer text in the console in place of what is there.</summary>
        Public Sub Dispshans(ByVal strans As String)
            DispSimufcont(strans)
        End Sub
    End Class
End Namespace
