Imports Syreza

''' <summary>Jobs 1 and 10 to 14: the start behind the trial check and the main window's settings.</summary>
Public Class StartTests

    ''' <summary>
    ''' On a first start the version form comes up. A wrong key is answered with one message, and
    ''' then the main window still opens and INFO.Regist stays False.
    ''' </summary>
    <Fact>
    Public Sub FirstStartShowsVersionFormThenMainWindowAndRefusesAWrongKey()
        NewUser()
        Dim ui As New UI
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormVersion Then Return False
                      Dim v As FormVersion = CType(f, FormVersion)
                      v.txtUser.Text = "someone.example"
                      v.txtPass.Text = "12345"
                      Return ui.Press(f, v.btnRegist)
                  End Function)
        ui.AnswerMessage("OK")
        StartMain(ui)
        Dim sTitle As String = ""
        OnMain(ui, Sub(f)
                       sTitle = f.Text
                       f.Close()
                   End Sub)
        RunMain(ui)
        Assert.Equal({"レジストキーが不正です。"}, ui.Messages)
        Assert.Equal("SqlLoader支援", sTitle)
        Assert.False(Global.SqlLoaderPlus.mdlSyreza.INFO.Regist)
    End Sub

    <Fact>
    Public Sub EndedTrialStopsTheStart()
        NewUser()
        IO.File.WriteAllText(IniPath, "")
        ' The trial entries are written as the program writes them, by its own String_CtoA.
        Dim oEncode As Reflection.MethodInfo = GetType(Form1).Assembly.GetType("SqlLoaderPlus.mdlSyreza").GetMethod("String_CtoA", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' The start dates are set two months back. A fresh start shows its limit one month ahead,
        ' so this date is past the limit.
        Dim sStart As String = CStr(oEncode.Invoke(Nothing, {Now.Date.AddMonths(-2).ToShortDateString}))
        Const sKey As String = "HKEY_CURRENT_USER\Software\Microsoft\MSworks\SLP"
        My.Computer.Registry.SetValue(sKey, "N", oEncode.Invoke(Nothing, {"SqlLoaderPlus"}))
        My.Computer.Registry.SetValue(sKey, "V", oEncode.Invoke(Nothing, {"1.0.0"}))
        My.Computer.Registry.SetValue(sKey, "D", sStart)
        My.Computer.Registry.SetValue(sKey, "DL", sStart)
        Dim ui As New UI
        ui.AnswerMessage("OK")
        ' After the expired-trial message the version form is closed, and Get_Syreza_Init must
        ' return False.
        ui.Answer(Function(f) TypeOf f Is FormVersion AndAlso ui.Press(f, CType(f, FormVersion).btnClose))
        Dim bStart As Boolean = True
        Try
            ui.Run(Sub() bStart = Global.SqlLoaderPlus.mdlSyreza.Get_Syreza_Init(New Form))
        Finally
            ' The registry entries are cleared even if the run throws, so later tests start a
            ' fresh trial.
            NewUser()
        End Try
        Assert.False(bStart)
        Assert.Equal({"シェアウェアの試用期限が過ぎました。"}, ui.Messages)
    End Sub

    <Fact>
    Public Sub VersionMenuShowsTitleVersionAndTrialLimit()
        Dim ui As New UI
        StartMain(ui)
        OnMain(ui, Sub(f) f.mnuVersion.PerformClick())
        Dim sShown As String = ""
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormVersion Then Return False
                      Dim v As FormVersion = CType(f, FormVersion)
                      sShown = v.lblTitle.Text & "|" & v.lblVersion.Text & "|" & v.lblLimit.Text
                      Return ui.Press(f, v.btnClose)
                  End Function)
        OnMain(ui, Sub(f) f.Close())
        RunMain(ui)
        Assert.StartsWith("SqlLoader支援|Version 1.0.0", sShown)
        ' On a fresh start the shown limit is today plus one month.
        Assert.Contains("試用期限: " & Now.Date.AddMonths(1).ToShortDateString, sShown)
    End Sub

    ''' <summary>
    ''' The settings are changed, then read on a second start that keeps SqlLoaderPlus.ini. txtBad
    ''' is expected to stay at the data folder because only txtLog was set again. pnlCtl is disabled
    ''' with chkCtl off. Column 1 keeps its width of 121.
    ''' </summary>
    <Fact>
    Public Sub OptionsAndColumnWidthsAreKeptForTheNextStart()
        Dim sFolder As String = NewFolder("kept"), sLog As String = NewFolder("kept-log")
        Dim ui As New UI
        StartMain(ui)
        OnMain(ui, Sub(f)
                       f.txtDat.Text = sFolder
                       f.txtLog.Text = sLog
                       f.txtFormat_Date.Text = "dd.mm.yyyy"
                       f.rdbTruncate.Checked = True
                       f.chkDatMaker.Checked = True
                       f.chkCtl.Checked = False
                       f.lvwTable.Columns(0).Width = 150
                       f.Close()
                   End Sub)
        RunMain(ui)
        Dim ui2 As New UI
        ' bKeepSettings is True so that the ini written on close is not deleted.
        StartMain(ui2, False, True)
        Dim sRead As String = ""
        OnMain(ui2, Sub(f)
                        sRead = String.Join("|", f.txtDat.Text, f.txtLog.Text, f.txtBad.Text, f.txtFormat_Date.Text, f.txtFormat_Time.Text, f.rdbTruncate.Checked, f.rdbInsert.Checked, _
                                            f.chkDatMaker.Checked, f.chkCtl.Checked, f.pnlCtl.Enabled, f.lvwTable.Columns(0).Width, f.lvwTable.Columns(1).Width)
                        f.Close()
                    End Sub)
        RunMain(ui2)
        Assert.Equal(String.Join("|", sFolder, sLog, sFolder, "dd.mm.yyyy", "yyyy/mm/dd hh24:mi:ss.ff(n)", True, False, True, False, False, 150, 121), sRead)
    End Sub

    ''' <summary>
    ''' The tray icon carries the main window's menu. Its window item brings a minimized window back
    ''' to Normal, and its end item closes the main window, which lets RunMain return.
    ''' </summary>
    <Fact>
    Public Sub TrayIconShowsTheMainWindowsMenuThatRestoresAndEnds()
        Dim ui As New UI
        StartMain(ui)
        Dim bShown As Boolean, oMenu As ContextMenuStrip = Nothing, oState As FormWindowState
        OnMain(ui, Sub(f)
                       bShown = f.niTaskTray.Visible AndAlso f.niTaskTray.Icon IsNot Nothing
                       oMenu = f.niTaskTray.ContextMenuStrip
                       f.WindowState = FormWindowState.Minimized
                       f.cmsTaskTrayWindow.PerformClick()
                       oState = f.WindowState
                       f.cmsEnd.PerformClick()
                   End Sub)
        RunMain(ui)
        Assert.True(bShown)
        Assert.Equal("cmsTaskTray", oMenu.Name)
        Assert.Equal(FormWindowState.Normal, oState)
    End Sub

    <Fact>
    Public Sub FocusedOptionShowsItsHintAndSaveFolderGoesToLogBadAndDsc()
        Dim sFolder As String = NewFolder("hints")
        Dim ui As New UI
        StartMain(ui)
        Dim sHint As String = "", sAfter As String = "", sFolders As String = ""
        OnMain(ui, Sub(f)
                       ' grpOption is enabled by hand because without a logon it stays disabled.
                       f.grpOption.Enabled = True
                       f.txtFormat_Date.Focus()
                       sHint = f.tssInfo.Text
                       f.chkBat.Focus()
                       sAfter = f.tssInfo.Text
                       ' Setting the data folder copies it into the log, bad and discard boxes.
                       f.txtDat.Text = sFolder
                       sFolders = String.Join("|", f.txtLog.Text, f.txtBad.Text, f.txtDsc.Text)
                       f.Close()
                   End Sub)
        RunMain(ui)
        Assert.Equal("データファイル生成時にフォーマットを変換する。", sHint)
        Assert.Equal("SQL*Loader起動バッチファイル(_SqlLoaderPlus.bat)を作成する。", sAfter)
        Assert.Equal(String.Join("|", sFolder, sFolder, sFolder), sFolders)
    End Sub

    ''' <summary>
    ''' The paths are entered in the options dialog. A new OracleConnect made after the close must
    ''' read them back, and the sqlldr path must appear in OracleSetting.ini.
    ''' </summary>
    <Fact>
    Public Sub OraclePathsAreSavedAndReadBackAtTheNextStart()
        Dim sTns As String = IO.Path.Combine(NewFolder("paths"), "tnsnames.ora")
        IO.File.WriteAllText(sTns, "XE =" & vbCrLf)
        Dim ui As New UI
        StartMain(ui)
        OnMain(ui, Sub(f) f.mnuOption.PerformClick())
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormOraclePath Then Return False
                      Dim p As FormOraclePath = CType(f, FormOraclePath)
                      p.txtSqlPlus.Text = "/opt/oracle/bin/sqlplus.exe"
                      p.txtSqlPlusW.Text = "/opt/oracle/bin/sqlplusw.exe"
                      p.txtSqlLoader.Text = "/opt/oracle/bin/sqlldr.exe"
                      p.txtTnsNames.Text = sTns
                      Return ui.Press(f, p.btnOK)
                  End Function)
        OnMain(ui, Sub(f) f.Close())
        RunMain(ui)
        Dim oPath As OraclePath = Nothing
        Dim ui2 As New UI
        ui2.Run(Sub() oPath = New OracleConnect().OraclePath)
        Assert.Equal(String.Join("|", "/opt/oracle/bin/sqlplus.exe", "/opt/oracle/bin/sqlplusw.exe", "/opt/oracle/bin/sqlldr.exe", sTns), _
                     String.Join("|", oPath.SqlPlus, oPath.SqlPlusW, oPath.SqlLoader, oPath.TnsNamesOra))
        Assert.Contains("SqlLoader=/opt/oracle/bin/sqlldr.exe", IO.File.ReadAllText(OracleIniPath))
    End Sub

End Class
