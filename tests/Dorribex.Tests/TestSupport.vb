Imports System.Reflection
Imports Dorribex

''' <summary>
''' Set-up shared by the tests: a fresh copy of the program's database beside the program, the
''' shared connection opened as the program's start opens it, and the viewer registered as an
''' installed reader would be.
''' </summary>
Public Module TestSupport
    Public ReadOnly AppDir As String = Path.GetDirectoryName(GetType(frmroutsim).Assembly.Location)

    Public Sub FreshDatabase()
        If modsim.con IsNot Nothing Then modsim.con.Close()
        File.Copy(Path.Combine(AppDir, "junos_cmds.pristine"), Path.Combine(AppDir, "junos_cmds.mdb"), True)
        modsim.procto_accdatabase()
    End Sub
End Module
