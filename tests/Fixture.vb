Imports Syreza

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Paths and starts shared by the tests.</summary>
Friend Module Fixture

    Public ReadOnly ExeDir As String = Application.StartupPath
    Public ReadOnly IniPath As String = IO.Path.Combine(ExeDir, "SqlLoaderPlus.ini")
    Public ReadOnly OracleIniPath As String = IO.Path.Combine(ExeDir, "OracleSetting.ini")

    ''' <summary>A new user: no ini files and no trial entries in the registry.</summary>
    Public Sub NewUser()
        IO.File.Delete(IniPath)
        IO.File.Delete(OracleIniPath)
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\MSworks", False)
    End Sub

    ''' <summary>A new empty folder under the temp folder.</summary>
    Public Function NewFolder(ByVal sName As String) As String
        Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath, "slp-tests", sName)
        If IO.Directory.Exists(sPath) Then IO.Directory.Delete(sPath, True)
        IO.Directory.CreateDirectory(sPath)
        Return sPath
    End Function

    ''' <summary>
    ''' Opens the main window as the program does (its default instance, behind the trial check),
    ''' from the default settings unless bKeepSettings, closes the version form if it opens, and
    ''' cancels the logon dialog unless bLogon.
    ''' </summary>
    Public Sub StartMain(ByVal ui As UI, Optional ByVal bLogon As Boolean = False, Optional ByVal bKeepSettings As Boolean = False)
        If Not bKeepSettings Then IO.File.Delete(IniPath)
        ui.CloseVersionForm()
        If Not bLogon Then ui.Answer(Function(f) TypeOf f Is FormOracle AndAlso ui.Press(f, CType(f, FormOracle).btnCancel))
    End Sub

    ''' <summary>Runs an action on the main window once it is on top.</summary>
    Public Sub OnMain(ByVal ui As UI, ByVal oAction As Action(Of Form1))
        ui.Answer(Function(f) TypeOf f Is Form1 AndAlso ui.Later(f, Sub() oAction(CType(f, Form1))))
    End Sub

    ''' <summary>Points the host list at a tnsnames.ora with the hosts XE and ORCL.</summary>
    Public Sub UseTnsNames()
        Dim sTns As String = IO.Path.Combine(NewFolder("tns"), "tnsnames.ora")
        IO.File.WriteAllText(sTns, "# test hosts" & vbCrLf & "XE =" & vbCrLf & "  (DESCRIPTION = (ADDRESS = (HOST = localhost)))" & vbCrLf & "ORCL =" & vbCrLf & "  (DESCRIPTION = (ADDRESS = (HOST = localhost)))" & vbCrLf)
        Set_ini_String("PATH", "TnsNames", sTns, OracleIniPath)
    End Sub

    ''' <summary>Logs on as SCOTT/TIGER@XE in the logon dialog, without keeping the logon.</summary>
    Public Sub Logon(ByVal ui As UI)
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormOracle Then Return False
                      Dim o As FormOracle = CType(f, FormOracle)
                      o.txtName.Text = "test"
                      o.txtUser.Text = "SCOTT"
                      o.txtPass.Text = "TIGER"
                      o.cboHost.Text = "XE"
                      Return ui.Press(f, o.btnConnect)
                  End Function)
        ui.AnswerMessage("No")
        ' The next steps wait till the logon dialog has returned and the tables are listed.
        ui.Answer(Function(f) TypeOf f Is Form1 AndAlso CType(f, Form1).OracleConnect.IsConnect)
    End Sub

    ''' <summary>
    ''' Puts a recorder on PATH as xdg-open, so that what the program opens is noted in the file
    ''' whose path it returns.
    ''' </summary>
    Public Function RecordOpens() As String
        Dim sDir As String = NewFolder("opener")
        Dim sOpener As String = IO.Path.Combine(sDir, "xdg-open")
        IO.File.Copy(IO.Path.Combine(ExeDir, "OpenRecorder.exe"), sOpener)
        Process.Start(New ProcessStartInfo("chmod", "+x " & sOpener) With {.UseShellExecute = False}).WaitForExit()
        Dim sRecord As String = IO.Path.Combine(sDir, "opened.txt")
        IO.File.WriteAllText(sRecord, "")
        Environment.SetEnvironmentVariable("OPEN_RECORD", sRecord)
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(sDir) Then
            Environment.SetEnvironmentVariable("PATH", sDir & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
        Return sRecord
    End Function

    ''' <summary>What the recorder noted; it runs on its own, so this waits up to five seconds for it.</summary>
    Public Function Opened(ByVal sRecord As String) As String
        Dim dEnd As Date = Now.AddSeconds(5)
        Do While IO.File.ReadAllText(sRecord) = "" AndAlso Now < dEnd
            Threading.Thread.Sleep(100)
        Loop
        Return IO.File.ReadAllText(sRecord)
    End Function

    Public Sub RunMain(ByVal ui As UI)
        ui.Run(Sub() Application.Run(Global.SqlLoaderPlus.My.MyProject.Forms.Form1))
    End Sub

End Module
