Imports Syreza

''' <summary>Jobs 2 to 5: log on, the table list, picking tables and making the files, against MariaDB.</summary>
Public Class DbTests

    ''' <summary>
    ''' The test starts as a new user so no logon is saved yet. It drives the logon dialog three
    ''' times: once with an empty host, which is refused; once to add entries; once to delete one
    ''' and connect. It then checks what the ini keeps and starts again to read the logon back.
    ''' </summary>
    <Fact>
    Public Sub LogonDialogKeepsLogonsListsHostsRefusesAnEmptyHostAndConnectsOnEnter()
        ' NewUser deletes both ini files, so the host list and the logon list can only come from
        ' the tnsnames.ora written next.
        NewUser()
        ' The tnsnames.ora names XE before ORCL, and the host combo is expected to list them in
        ' that order.
        UseTnsNames()
        Dim ui As New UI
        ' bLogon is True, so StartMain leaves the logon dialog to the answers below instead of
        ' cancelling it.
        StartMain(ui, True)
        Dim sHosts As String = "", sUser As String = ""
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormOracle Then Return False
                      Dim o As FormOracle = CType(f, FormOracle)
                      ' The host items are read before anything is typed, so they show only what
                      ' tnsnames.ora gave.
                      sHosts = String.Join("|", o.cboHost.Items.Cast(Of String))
                      ' An emptied host makes Connect show the "no host string" message, which the
                      ' next AnswerMessage takes.
                      o.cboHost.Text = ""
                      Return ui.Press(f, o.btnConnect)
                  End Function)
        ui.AnswerMessage("OK")
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormOracle Then Return False
                      Dim o As FormOracle = CType(f, FormOracle)
                      Return ui.Later(f, Sub()
                                             ' The typed "scott" is expected back as "SCOTT", so
                                             ' the user box upper-cases what is typed.
                                             UI.Type(o.txtUser, "scott")
                                             sUser = o.txtUser.Text
                                             ' The "other" entry is added only to be deleted by
                                             ' the third answer, and the ini is checked to have no
                                             ' trace of it.
                                             o.txtName.Text = "other"
                                             o.txtPass.Text = "x"
                                             o.cboHost.Text = "ORCL"
                                             o.btnAdd.PerformClick()
                                             ' The same name is added twice, and the second add
                                             ' raises the overwrite question that the following
                                             ' AnswerMessage answers OK.
                                             o.txtName.Text = "scott@XE"
                                             o.txtUser.Text = "SCOTT"
                                             o.txtPass.Text = "TIGER"
                                             o.cboHost.Text = "XE"
                                             o.btnAdd.PerformClick()
                                             o.btnAdd.PerformClick()
                                         End Sub)
                  End Function)
        ui.AnswerMessage("OK")
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormOracle Then Return False
                      Dim o As FormOracle = CType(f, FormOracle)
                      Return ui.Later(f, Sub()
                                             ' Deleting "other" and pressing Enter on "scott@XE"
                                             ' connects with that saved logon, which the target
                                             ' text confirms as SCOTT/TIGER@XE.
                                             o.lstHost.SelectedItem = "other"
                                             o.btnDel.PerformClick()
                                             o.lstHost.SelectedItem = "scott@XE"
                                             UI.Send(o.lstHost, &H100, Keys.Enter)
                                         End Sub)
                  End Function)
        ' The main window is closed once the logon dialog has returned and the tables are listed.
        ui.Answer(Function(f) TypeOf f Is Form1 AndAlso CType(f, Form1).OracleConnect.IsConnect)
        ' The target text is read inside the main window's action because the window is closed at
        ' once after.
        Dim sTarget As String = ""
        OnMain(ui, Sub(f)
                       sTarget = f.txtTarget.Text
                       f.Close()
                   End Sub)
        RunMain(ui)
        Assert.Equal("XE|ORCL", sHosts)
        Assert.Equal({"ホスト文字列が入力されていません", "すでに登録済みです。上書きしますか？"}, ui.Messages)
        Assert.Equal("SCOTT", sUser)
        Assert.Equal("SCOTT/TIGER@XE", sTarget)
        ' Only OracleSetting.ini holds logons; StartMain deletes only SqlLoaderPlus.ini.
        Dim sIni As String = IO.File.ReadAllText(OracleIniPath)
        Assert.Contains("0:Key=scott@XE", sIni)
        ' The password is kept encrypted, and read back below.
        Assert.Matches("0:Val=SCOTT\|[A-Za-z0-9+/=]{20,}\|XE", sIni)
        Assert.DoesNotContain("TIGER", sIni)
        Assert.DoesNotContain("other", sIni)

        ' The next start reads the logon back and fills the fields from it.
        Dim ui2 As New UI
        ' StartMain keeps OracleSetting.ini, so this second start sees the logon saved by the
        ' first.
        StartMain(ui2, True)
        Dim sFields As String = ""
        ui2.Answer(Function(f)
                       If Not TypeOf f Is FormOracle Then Return False
                       Dim o As FormOracle = CType(f, FormOracle)
                       ' The list items and the four fields are joined, so a single string shows
                       ' the list and the decrypted password (TIGER) together.
                       sFields = String.Join("|", o.lstHost.Items.Cast(Of String)) & ":" & String.Join("|", o.txtName.Text, o.txtUser.Text, o.txtPass.Text, o.cboHost.Text)
                       Return ui2.Press(f, o.btnCancel)
                   End Function)
        OnMain(ui2, Sub(f) f.Close())
        RunMain(ui2)
        Assert.Equal("scott@XE:scott@XE|SCOTT|TIGER|XE", sFields)
    End Sub

    ''' <summary>
    ''' The listed tables are written as "name=comment". DEPT's comment is expected as a single
    ''' space. After a disconnect, the list, the target and the count must be empty, and the three
    ''' option panels disabled.
    ''' </summary>
    <Fact>
    Public Sub ConnectListsTheTablesWithCommentsAndDisconnectClearsThem()
        UseTnsNames()
        Dim ui As New UI
        StartMain(ui, True)
        ' Logon answers No to the question about keeping the logon, so nothing is added to the
        ' saved list.
        Logon(ui)
        Dim sListed As String = "", sCleared As String = ""
        OnMain(ui, Sub(f)
                       sListed = String.Join("|", f.lvwTable.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "=" & i.SubItems(1).Text)) & _
                                 ";" & f.txtTarget.Text & ";" & f.grpTable.Enabled & f.grpOption.Enabled & f.pnlMake.Enabled
                       ' Two items are selected before disconnecting, so a count that was not
                       ' reset would show as "2個" instead of "0個".
                       f.lvwTable.Items(0).Selected = True
                       f.lvwTable.Items(2).Selected = True
                       ' Pressing Connect while connected disconnects.
                       f.OracleConnect.btnConnect.PerformClick()
                       sCleared = f.lvwTable.Items.Count & ";" & f.txtTarget.Text & ";" & f.grpTable.Enabled & f.grpOption.Enabled & f.pnlMake.Enabled & ";" & f.lblCount.Text
                       f.Close()
                   End Sub)
        RunMain(ui)
        Assert.Equal("DEPT= |DOCS=文書|EMP=社員;SCOTT/TIGER@XE;TrueTrueTrue", sListed)
        Assert.Equal("0;;FalseFalseFalse;0個", sCleared)
    End Sub

    ''' <summary>
    ''' Each step records the selected names and the count label. Select-all gives "3個" and clear
    ''' gives "0個". Selecting DOCS and inverting leaves DEPT,EMP at "2個". Ctrl+A selects all three
    ''' again.
    ''' </summary>
    <Fact>
    Public Sub TablesAreSelectedClearedInvertedCountedAndRemovedWithDelete()
        UseTnsNames()
        Dim ui As New UI
        StartMain(ui, True)
        Logon(ui)
        Dim lSteps As New List(Of String)
        OnMain(ui, Sub(f)
                       Dim Selected = Function() String.Join(",", f.lvwTable.SelectedItems.Cast(Of ListViewItem).Select(Function(i) i.Text)) & " " & f.lblCount.Text
                       f.btnSelAll.PerformClick()
                       lSteps.Add(Selected())
                       f.btnCanAll.PerformClick()
                       lSteps.Add(Selected())
                       f.lvwTable.Items(1).Selected = True
                       f.btnReverse.PerformClick()
                       lSteps.Add(Selected())
                       UI.KeyDown(f.lvwTable, Keys.Control Or Keys.A)
                       lSteps.Add(Selected())
                       ' With DOCS deselected, Delete removes DEPT and EMP, leaving only DOCS, and
                       ' the count of selected items falls to "0個".
                       f.lvwTable.Items(1).Selected = False
                       UI.KeyDown(f.lvwTable, Keys.Delete)
                       lSteps.Add(String.Join(",", f.lvwTable.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)) & " " & f.lblCount.Text)
                       f.Close()
                   End Sub)
        RunMain(ui)
        Assert.Equal({"DEPT,DOCS,EMP 3個", " 0個", "DEPT,EMP 2個", "DEPT,DOCS,EMP 3個", "DOCS 0個"}, lSteps)
    End Sub

    ''' <summary>Starts the main window logged on, with the sqlldr and sqlplus paths set.</summary>
    Private Shared Function StartLoggedOn() As UI
        ' The tool paths are written into OracleSetting.ini before the start, so the batch files
        ' made later carry them, as the make test asserts.
        UseTnsNames()
        Set_ini_String("PATH", "SqlLoader", "C:\ora\bin\sqlldr.exe", OracleIniPath)
        Set_ini_String("PATH", "SqlPlus", "C:\ora\bin\sqlplus.exe", OracleIniPath)
        Dim ui As New UI
        StartMain(ui, True)
        Logon(ui)
        Return ui
    End Function

    ''' <summary>
    ''' Each Make press fails one check before the last one reaches the database. The five answers
    ''' are matched in order: no table selected, no output checked, "No" to creating the missing
    ''' folder, then the re-set-folder notice, then the database error. Messages(0) is the logon
    ''' question that Logon answered.
    ''' </summary>
    <Fact>
    Public Sub MakeChecksTheSelectionTheOutputsAndTheSaveFolderFirstAndShowsADatabaseError()
        ' The folder is one level below a new folder, so it does not exist; answering No must
        ' leave it uncreated.
        Dim sFolder As String = IO.Path.Combine(NewFolder("checks"), "missing")
        Dim sRefused As String = NewFolder("refused")
        Dim ui As UI = StartLoggedOn()
        OnMain(ui, Sub(f)
                       f.btnMake.PerformClick()
                       f.btnSelAll.PerformClick()
                       f.chkCtl.Checked = False
                       f.chkDat.Checked = False
                       f.chkBat.Checked = False
                       f.btnMake.PerformClick()
                       f.chkCtl.Checked = True
                       f.txtDat.Text = sFolder
                       f.btnMake.PerformClick()
                       ' A DATE mask that the database refuses: the worker's error is answered, and the make ends.
                       f.txtDat.Text = sRefused
                       ' "ff(n)" is the default time mask, and here it is given as the DATE mask,
                       ' which the database rejects.
                       f.txtFormat_Date.Text = "yyyy-mm-dd hh24:mi:ss.ff(n)"
                       f.chkDat.Checked = True
                       ' Only DEPT and EMP stay selected. The expected files show DEPT made whole
                       ' and EMP stopped after its control file.
                       f.lvwTable.Items(1).Selected = False
                       ' The folder opener is switched off, so the error path cannot open
                       ' anything.
                       f.chkOpenFolder.Checked = False
                       f.btnMake.PerformClick()
                       f.Close()
                   End Sub)
        ui.AnswerMessage("OK")
        ui.AnswerMessage("OK")
        ui.AnswerMessage("No")
        ui.AnswerMessage("OK")
        ui.AnswerMessage("OK")
        RunMain(ui)
        Assert.Equal({"入力されたログイン情報はリストに存在していません。追加してしますか？", "対象が選択されていません", "制御ファイル・データファイル・実行バッチファイル" & vbNewLine & "いずれかにチェックを入れてください。", _
                      "Datファイルの出力先が存在しません。" & vbNewLine & "フォルダを作成しますか？", "Datファイルの出力先を設定しなおしてください。"}, ui.Messages.Take(5))
        Assert.False(IO.Directory.Exists(sFolder))
        Assert.StartsWith("Invalid argument error: date format not recognized", ui.Messages(5))
        Assert.Equal({"DEPT.ctl", "DEPT.dat", "EMP.ctl"}, IO.Directory.GetFiles(sRefused).Select(Function(s) IO.Path.GetFileName(s)).OrderBy(Function(s) s))
    End Sub

    ''' <summary>
    ''' RecordOpens puts the recorder on PATH before the make, so opening the folder can be checked.
    ''' The output folder does not exist yet, and the first Yes creates it.
    ''' </summary>
    <Fact>
    Public Sub MakeWritesTheControlDataAndBatchFilesAndOpensTheFolder()
        Dim sOpened As String = RecordOpens()
        Dim sFolder As String = IO.Path.Combine(NewFolder("make"), "out")
        Dim ui As UI = StartLoggedOn()
        OnMain(ui, Sub(f)
                       ' A table comment as the database may hold it, with cmd's special characters.
                       f.lvwTable.FindItemWithText("DEPT").SubItems(1).Text = "部門 <A&B> 100%"
                       f.btnSelAll.PerformClick()
                       f.txtDat.Text = sFolder
                       f.chkDatMaker.Checked = True
                       f.chkOpenFolder.Checked = True
                       f.rdbReplace.Checked = True
                       f.btnMake.PerformClick()
                   End Sub)
        ui.AnswerMessage("Yes")
        Dim sNotice As String = ""
        ui.Answer(Function(f)
                      If f.GetType.Name <> "MessageBoxForm" Then Return False
                      ' The progress dialog's label is read while the unsupported-type question is
                      ' up, which is when the notice is expected there.
                      sNotice = Global.SqlLoaderPlus.My.MyProject.Forms.frmDialog.ProgressBar1.lblValue.Text
                      ' Answering Yes continues past the CLOB column, so DOCS is still listed in
                      ' the batch echoes.
                      Return ui.PressMessage(f, "Yes")
                  End Function)
        OnMain(ui, Sub(f) f.Close())
        RunMain(ui)
        ' Messages(0) is the logon question and Messages(1) the create-folder question, so the
        ' CLOB question is Messages(2).
        Assert.Equal("未サポートの型を検出しました。" & vbNewLine & "DOCS.CONTENT(CLOB)" & vbNewLine & "処理を続行しますか？", ui.Messages(2))
        Assert.Equal("シェアウェア「未レジスト」", sNotice)
        ' The recorder appends its arguments and a line feed, so a single open of the folder gives
        ' the path followed by vbLf.
        Assert.Equal(sFolder & vbLf, Opened(sOpened))
        ' Three tabs separate a column line from its "-- comment". DEPTNO has no comment, so it
        ' gets neither the tabs nor the comment.
        Dim T As String = vbTab & vbTab & vbTab
        ' REPLACE comes from rdbReplace. The last column has no trailing comma. The empty last
        ' element of the join makes the file end with CRLF.
        Assert.Equal(String.Join(vbCrLf, "LOAD DATA", "INFILE 'EMP.dat'", "REPLACE", "INTO TABLE EMP" & T & "-- 社員", _
            "FIELDS TERMINATED BY "","" OPTIONALLY ENCLOSED BY '""'", "TRAILING NULLCOLS", "(", _
            "  ""EMPNO""," & T & "-- 社員番号", "  ""ENAME"" CHAR(10)," & T & "-- 社員名", "  ""JOB"" CHAR(9)," & T & "-- 職種", _
            "  ""MGR""," & T & "-- 上司", "  ""HIREDATE"" DATE ""yyyy/mm/dd""," & T & "-- 入社日", "  ""SAL""," & T & "-- 給与", _
            "  ""COMM""," & T & "-- 歩合", "  ""DEPTNO"",", "  ""UPDATED_AT"" TIMESTAMP ""yyyy/mm/dd hh24:mi:ss.ff6""" & T & "-- 更新日時", ")", ""), _
            IO.File.ReadAllText(IO.Path.Combine(sFolder, "EMP.ctl")))
        ' Numbers are bare and text is quoted, with a quote inside doubled ("ab""c"). A comma
        ' inside quotes stays in the field. Empty fields stay empty. The trailing "" of the split
        ' means each row, the last included, ends with CRLF.
        Assert.Equal({"7369,""SMITH"",""CLERK"",7902,1980/12/17,800.00,,20,2024/01/02 03:04:05.123456", _
                      "7499,""ab""""c"",""SALESMAN"",7698,1981/02/20,1600.50,300,30,2024/12/31 23:59:59.000001", _
                      "7521,""x,y"","""",,,1250.00,0.25,,", _
                      "7839,""山田"",""PRESIDENT"",,1981/11/17,5000.00,,10,2025/06/30 12:00:00.000000", ""}, _
                     Split(IO.File.ReadAllText(IO.Path.Combine(sFolder, "EMP.dat")), vbCrLf))
        Dim sBat As String = IO.File.ReadAllText(IO.Path.Combine(sFolder, "_SqlLoaderPlus.bat"))
        ' LOG_DIR ends with a backslash because the command line below joins it straight to the
        ' file name.
        Assert.Contains(vbCrLf & "SET ORA_SQLLDR=C:\ora\bin\sqlldr.exe" & vbCrLf & "SET LOG_DIR=" & sFolder & "\" & vbCrLf, sBat)
        ' In the comment, < & > gain a ^ and % is doubled, so echo prints them as text.
        Dim sEchoes As String = vbCrLf & "echo   DEPT (部門 ^<A^&B^> 100%%)" & vbCrLf & "echo   DOCS (文書)" & vbCrLf & "echo   EMP (社員)" & vbCrLf
        Assert.Contains(sEchoes, sBat)
        Assert.Contains(vbCrLf & "%ORA_SQLLDR% %TARGET% control=EMP.ctl log=%LOG_DIR%EMP.log bad=%BAD_DIR%EMP.bad discard=%DSC_DIR%EMP.dsc" & vbCrLf, sBat)
        ' ":EXIT" closes a finished batch, and the stop test relies on its absence.
        Assert.EndsWith(vbCrLf & "PAUSE" & vbCrLf & ":EXIT" & vbCrLf & vbCrLf, sBat)
        Dim sMakerBat As String = IO.File.ReadAllText(IO.Path.Combine(sFolder, "_DatMaker.bat"))
        Assert.Contains(vbCrLf & "SET ORA_SQLPLS=C:\ora\bin\sqlplus.exe" & vbCrLf & "SET TARGET=SCOTT/TIGER@XE" & vbCrLf, sMakerBat)
        Assert.Contains(sEchoes, sMakerBat)
        Dim sMaker As String = IO.File.ReadAllText(IO.Path.Combine(sFolder, "DatMaker.sql"))
        ' Text columns are wrapped in quotes with REPLACE doubling any inner quote, which gives
        ' the quoting seen in EMP.dat.
        Assert.Contains(vbCrLf & "spool EMP.dat" & vbCrLf & "Select EMPNO || ',' || " & vbCrLf & "'""' || REPLACE(""ENAME"",'""','""""') || '""' || ',' || " & vbCrLf, sMaker)
        Assert.Contains(vbCrLf & "TO_CHAR(UPDATED_AT,'yyyy/mm/dd hh24:mi:ss.ff6') as sSQL" & vbCrLf, sMaker)
    End Sub

    ''' <summary>
    ''' DOCS and EMP are selected so that the CLOB question comes up before EMP is reached. Stop is
    ''' clicked while that question waits. The two Yes answers take the stop question and the
    ''' unsupported-type question.
    ''' </summary>
    <Fact>
    Public Sub StopButtonCancelsTheMake()
        Dim sOpened As String = RecordOpens()
        Dim sFolder As String = NewFolder("stop")
        Dim ui As UI = StartLoggedOn()
        OnMain(ui, Sub(f)
                       f.lvwTable.Items(1).Selected = True
                       f.lvwTable.Items(2).Selected = True
                       ' NewFolder has already made the folder, so no create question comes up
                       ' here.
                       f.txtDat.Text = sFolder
                       f.chkOpenFolder.Checked = True
                       f.btnMake.PerformClick()
                   End Sub)
        ' While the worker waits on the unsupported-type question, the stop button is clicked.
        ui.Answer(Function(f) f.GetType.Name = "MessageBoxForm" AndAlso _
                      ui.Later(f, Sub() UI.Click(Global.SqlLoaderPlus.My.MyProject.Forms.frmDialog.btnStop)))
        ui.AnswerMessage("Yes")
        ui.AnswerMessage("Yes")
        OnMain(ui, Sub(f) f.Close())
        RunMain(ui)
        ' Messages(0) is the logon question, and the stop question is expected next.
        Assert.Equal("処理を中断しますか？", ui.Messages(1))
        ' DOCS.ctl is written before the question, but after the stop neither DOCS.dat nor
        ' anything for EMP is written.
        Assert.True(IO.File.Exists(IO.Path.Combine(sFolder, "DOCS.ctl")))
        Assert.False(IO.File.Exists(IO.Path.Combine(sFolder, "DOCS.dat")))
        Assert.False(IO.File.Exists(IO.Path.Combine(sFolder, "EMP.ctl")))
        Assert.DoesNotContain(":EXIT", IO.File.ReadAllText(IO.Path.Combine(sFolder, "_SqlLoaderPlus.bat")))
        ' The opener is checked but must not run after a stop; Opened waits its full five seconds
        ' and returns an empty string.
        Assert.Equal("", Opened(sOpened))
    End Sub

End Class
