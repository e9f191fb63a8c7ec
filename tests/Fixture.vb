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
    ''' closes the version form if it opens, and cancels the logon dialog unless bLogon.
    ''' </summary>
    Public Sub StartMain(ByVal ui As UI, Optional ByVal bLogon As Boolean = False)
        ui.CloseVersionForm()
        If Not bLogon Then ui.Answer(Function(f) TypeOf f Is FormOracle AndAlso ui.Press(f, CType(f, FormOracle).btnCancel))
    End Sub

    ''' <summary>Runs an action on the main window once it is on top.</summary>
    Public Sub OnMain(ByVal ui As UI, ByVal oAction As Action(Of Form1))
        ui.Answer(Function(f) TypeOf f Is Form1 AndAlso ui.Later(f, Sub() oAction(CType(f, Form1))))
    End Sub

    Public Sub RunMain(ByVal ui As UI)
        ui.Run(Sub() Application.Run(Global.SqlLoaderPlus.My.MyProject.Forms.Form1))
    End Sub

End Module
