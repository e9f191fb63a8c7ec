Imports Syreza

''' <summary>Jobs 6 to 9: a control file read back into FormView, its INSERT and Excel exports and its options.</summary>
Public Class ViewTests

    ''' <summary>A control file and its data file as a user writes them by hand.</summary>
    Private Shared Function WriteControlFile() As String
        ' The control file carries a comment after a tab on the INTO TABLE line and on each field
        ' line; the view test reads the table comment 商品 from there, and the Excel test expects
        ' the field comments as a second header row.
        Dim sFolder As String = NewFolder("ctl")
        IO.File.WriteAllText(IO.Path.Combine(sFolder, "ITEMS.ctl"), String.Join(vbCrLf, "LOAD DATA", "INFILE 'items.dat'", "APPEND", _
            "INTO TABLE ITEMS" & vbTab & "-- 商品", "FIELDS TERMINATED BY "","" OPTIONALLY ENCLOSED BY '""'", "TRAILING NULLCOLS", "(", _
            "  ""ID""," & vbTab & "-- 番号", "  ""NAME"" CHAR(20)," & vbTab & "-- 名前", "  ""SOLD"" DATE ""yyyy/mm/dd""," & vbTab & "-- 売上日", _
            "  ""PRICE""" & vbTab & "-- 価格", ")", ""))
        ' The three data rows cover these cases: a quoted field holding the separator, doubled
        ' quotes inside a quoted field (read back as say "hi"), the bare word SYSDATE, an empty
        ' last field, and an empty quoted field followed by an empty date. The trailing empty
        ' string makes the file end with a line break.
        IO.File.WriteAllText(IO.Path.Combine(sFolder, "items.dat"), String.Join(vbCrLf, "1,""pen, blue"",2024/01/31,120", _
            "2,""say ""hi"""",SYSDATE,", "3,"""",,80", ""))
        ' The data file sits in the same folder as the control file, under the name its INFILE
        ' line gives.
        Return IO.Path.Combine(sFolder, "ITEMS.ctl")
    End Function

    ''' <summary>Opens the control file through ツール → 制御ファイル読み込み and its file dialog.</summary>
    Private Shared Sub OpenView(ByVal ui As UI, ByVal sCtl As String)
        StartMain(ui)
        OnMain(ui, Sub(f) f.mnuCTLReader.PerformClick())
        ' AnswerOpen only queues a step; the dialog is handled once it is the newest visible form
        ' at a timer tick.
        AnswerOpen(ui, sCtl)
    End Sub

    ''' <summary>Picks the file in the open dialog, as a user types its path and presses Open.</summary>
    Private Shared Sub AnswerOpen(ByVal ui As UI, ByVal sPath As String)
        ' Returning False for any other form leaves this step at the head of the queue, so later
        ' steps wait until the open dialog appears.
        ui.Answer(Function(f)
                      If f.Text <> "ファイルを開く" Then Return False
                      ' The combo box with the DropDown style is the one whose text can be typed;
                      ' setting Text stands in for typing the path.
                      Descendants(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sPath
                      ' ui.Press clicks Open only after the tick has returned, and the dialog
                      ' stays in Busy until then, so no other step is tried on it.
                      Return ui.Press(f, Descendants(f).OfType(Of Button).First(Function(b) b.Text = "Open"))
                  End Function)
    End Sub

    Private Shared Function Descendants(ByVal oControl As Control) As IEnumerable(Of Control)
        ' Depth first, each control before its own children, so controls nested at any depth are
        ' found, not only the form's direct children.
        Return oControl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    Private Shared Function Grid(ByVal v As FormView) As String
        Dim lRows As New List(Of String)
        For y As Integer = 0 To v.dgvData.RowCount - 1
            ' Cells are joined with "|" and rows with vbLf; a cell whose Value is Nothing is shown
            ' as "-".
            lRows.Add(String.Join("|", Enumerable.Range(0, v.dgvData.ColumnCount).Select(Function(x) IsNothingEx(v.dgvData.Item(x, y).Value, "-"))))
        Next
        Return String.Join(vbLf, lRows)
    End Function

    <Fact>
    Public Sub ControlFileAndItsDataOpenInTheView()
        Dim sCtl As String = WriteControlFile()
        Dim ui As New UI
        OpenView(ui, sCtl)
        Dim sShown As String = ""
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormView Then Return False
                      Dim v As FormView = CType(f, FormView)
                      sShown = v.txtTableName.Text & ";" & v.txtTableComment.Text & ";" & _
                               String.Join("|", v.dgvData.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText)) & vbLf & Grid(v)
                      Return ui.Later(f, Sub() f.Close())
                  End Function)
        OnMain(ui, Sub(f) f.Close())
        RunMain(ui)
        ' The expected text ends with an all-"-" row after the three data rows, so RowCount counts
        ' one row more than the data file has. Empty fields show as empty strings, not "-".
        Assert.Equal("ITEMS;商品;ID|NAME|SOLD|PRICE" & vbLf & "1|pen, blue|2024/01/31|120" & vbLf & "2|say ""hi""|SYSDATE|" & vbLf & "3|||80" & vbLf & "-|-|-|-", sShown)
    End Sub

    <Fact>
    Public Sub InsertExportWritesStatementsWithOrWithoutTheColumnList()
        ' Its result is kept and passed to Opened for the last assertion.
        Dim sOpened As String = RecordOpens()
        Dim sOut As String = NewFolder("insert")
        Dim sCtl As String = WriteControlFile()
        Dim ui As New UI
        OpenView(ui, sCtl)
        IO.File.Delete(IniPath)
        ' The settings file is written afresh with only the output folder set, so the first export
        ' uses the other options' defaults, which give the name INSERT_ITEMS_商品.sql and the column
        ' list.
        Set_OptionSetting(New clsFormViewSetting With {.txtOutputDir = sOut}, IniPath)
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormView Then Return False
                      Return ui.Later(f, Sub()
                                             CType(f, FormView).mnuInsert.PerformClick()
                                             ' These settings are saved after the first export and
                                             ' before the second view opens, so only the second
                                             ' export writes ITEMS-plain.sql without the column
                                             ' list; %T% becomes the table name.
                                             Dim o As New clsFormViewSetting With {.txtOutputDir = sOut, .chkInsertColumnName = False, .txtInsertFileName = "%T%-plain.sql"}
                                             Set_OptionSetting(o, IniPath)
                                             f.Close()
                                         End Sub)
                  End Function)
        OnMain(ui, Sub(f) f.mnuCTLReader.PerformClick())
        AnswerOpen(ui, sCtl)
        ' This is the second view, opened from the main form by the two steps before it.
        ui.Answer(Function(f) TypeOf f Is FormView AndAlso ui.Later(f, Sub()
                                                                          CType(f, FormView).mnuInsert.PerformClick()
                                                                          f.Close()
                                                                      End Sub))
        OnMain(ui, Sub(f) f.Close())
        RunMain(ui)
        Dim sWith As String = IO.File.ReadAllText(IO.Path.Combine(sOut, "INSERT_ITEMS_商品.sql"))
        Assert.StartsWith("-- ******************************************", sWith)
        ' The expected rows show each rule: a date field with a mask goes into TO_DATE with that
        ' mask, SYSDATE is kept bare, text is put in single quotes, and empty fields become NULL.
        Assert.EndsWith(String.Join(Environment.NewLine, _
            "INSERT INTO ITEMS(ID,NAME,SOLD,PRICE) VALUES (1,'pen, blue',TO_DATE('2024/01/31','yyyy/mm/dd'),120);", _
            "INSERT INTO ITEMS(ID,NAME,SOLD,PRICE) VALUES (2,'say ""hi""',SYSDATE,NULL);", _
            "INSERT INTO ITEMS(ID,NAME,SOLD,PRICE) VALUES (3,NULL,NULL,80);", ""), sWith)
        Assert.Contains(Environment.NewLine & "INSERT INTO ITEMS VALUES (1,'pen, blue',TO_DATE('2024/01/31','yyyy/mm/dd'),120);" & Environment.NewLine, _
                        IO.File.ReadAllText(IO.Path.Combine(sOut, "ITEMS-plain.sql")))
        ' Only the text before the first vbLf that Opened returns is compared with the path of the
        ' first export.
        Assert.Equal(IO.Path.Combine(sOut, "INSERT_ITEMS_商品.sql") & vbLf, Opened(sOpened).Split({vbLf}, 2, StringSplitOptions.None)(0) & vbLf)
    End Sub

    <Fact>
    Public Sub ExcelExportSavesTheHeaderRowsAndTheRowsAndGivesTheClipboardBack()
        Dim sOut As String = NewFolder("excel")
        Dim ui As New UI
        OpenView(ui, WriteControlFile())
        ' With both header options on, the file gets the column names and then the field comments
        ' as two header rows; %T%.xls gives ITEMS.xls.
        Dim oSetting As New clsFormViewSetting With {.txtOutputDir = sOut, .txtExcelFileName = "%T%.xls", .chkExcelColumnName = True, .chkExcelColumnCommnet = True}
        Dim sClipboard As String = ""
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormView Then Return False
                      Return ui.Later(f, Sub()
                                             ' The clipboard calls need an STA thread, and the
                                             ' Later action runs on the one UI uses. The clipboard
                                             ' is set before the export and read after it, so the
                                             ' assertion holds only if the export leaves "mine"
                                             ' there.
                                             Clipboard.SetText("mine")
                                             CType(f, FormView).mnuExcel.PerformClick()
                                             sClipboard = Clipboard.GetText
                                             f.Close()
                                         End Sub)
                  End Function)
        OnMain(ui, Sub(f) f.Close())
        IO.File.Delete(IniPath)
        Set_OptionSetting(oSetting, IniPath)
        ' This test starts Form1 with Application.Run inside ui.Run rather than through RunMain.
        ui.Run(Sub() Application.Run(Global.SqlLoaderPlus.My.MyProject.Forms.Form1))
        Assert.Equal(String.Join(vbCrLf, "ID" & vbTab & "NAME" & vbTab & "SOLD" & vbTab & "PRICE", "番号" & vbTab & "名前" & vbTab & "売上日" & vbTab & "価格", _
                                 "1" & vbTab & "pen, blue" & vbTab & "2024/01/31" & vbTab & "120", "2" & vbTab & "say ""hi""" & vbTab & "SYSDATE" & vbTab, _
                                 "3" & vbTab & vbTab & vbTab & "80", ""), IO.File.ReadAllText(IO.Path.Combine(sOut, "ITEMS.xls")))
        Assert.Equal("mine", sClipboard)
    End Sub

    <Fact>
    Public Sub OptionsDialogChangesTheSettingsAndTheNextViewKeepsThem()
        Dim sOut As String = NewFolder("options")
        Dim sCtl As String = WriteControlFile()
        Dim ui As New UI
        OpenView(ui, sCtl)
        Dim sShown As String = ""
        ' If the options dialog shows before this action returns, the view stays in Busy, but the
        ' dialog is then the newest visible form, so the next step reaches it.
        ui.Answer(Function(f) TypeOf f Is FormView AndAlso ui.Later(f, Sub() CType(f, FormView).mnuSetting.PerformClick()))
        ui.Answer(Function(f)
                      If Not TypeOf f Is FormViewOption Then Return False
                      Dim o As FormViewOption = CType(f, FormViewOption)
                      ' sShown holds the values the dialog showed before they are changed.
                      sShown = String.Join("|", o.txtInsertFileName.Text, o.txtExcelFileName.Text, o.chkInsertColumnName.Checked, o.chkExcelColumnCommnet.Checked)
                      o.txtOutputDir.Text = sOut
                      ' The assertion expects 商品-ITEMS.sql, so %C% becomes the table comment and
                      ' %T% the table name.
                      o.txtInsertFileName.Text = "%C%-%T%.sql"
                      o.chkInsertColumnName.Checked = False
                      o.chkExcelColumnCommnet.Checked = False
                      Return ui.Press(f, o.btnOK)
                  End Function)
        ui.Answer(Function(f) TypeOf f Is FormView AndAlso ui.Later(f, Sub() f.Close()))
        OnMain(ui, Sub(f) f.mnuCTLReader.PerformClick())
        AnswerOpen(ui, sCtl)
        ' The view reopened after OK exports with the saved options: no column list, into sOut.
        ui.Answer(Function(f) TypeOf f Is FormView AndAlso ui.Later(f, Sub()
                                                                          CType(f, FormView).mnuInsert.PerformClick()
                                                                          f.Close()
                                                                      End Sub))
        OnMain(ui, Sub(f) f.Close())
        RunMain(ui)
        Assert.Equal("INSERT_%T%_%C%.sql|%T%_%C%.xls|True|True", sShown)
        ' The settings file holds one key=value line for each option, including the two changed
        ' here.
        Dim sIni As String = IO.File.ReadAllText(IniPath)
        Assert.Contains("txtInsertFileName=%C%-%T%.sql", sIni)
        Assert.Contains("chkExcelColumnCommnet=False", sIni)
        Assert.Contains(Environment.NewLine & "INSERT INTO ITEMS VALUES (3,NULL,NULL,80);", IO.File.ReadAllText(IO.Path.Combine(sOut, "商品-ITEMS.sql")))
    End Sub

    <Fact>
    Public Sub ExportsOfAViewWithoutRowsGiveTheirErrorMessage()
        ' A control file that names no column and no data file: the grid has no rows at all.
        RecordOpens()
        Dim sCtl As String = IO.Path.Combine(NewFolder("empty"), "NONE.ctl")
        ' No INFILE and an empty field list.
        IO.File.WriteAllText(sCtl, String.Join(vbCrLf, "LOAD DATA", "INSERT", "INTO TABLE NONE", "(", ")", ""))
        Dim ui As New UI
        OpenView(ui, sCtl)
        ui.Answer(Function(f) TypeOf f Is FormView AndAlso ui.Later(f, Sub() CType(f, FormView).mnuInsert.PerformClick()))
        ' AnswerMessage records each message text in ui.Messages, so both exports must show a
        ' message box for the assertion to find two texts.
        ui.AnswerMessage("OK")
        ui.Answer(Function(f) TypeOf f Is FormView AndAlso ui.Later(f, Sub() CType(f, FormView).mnuExcel.PerformClick()))
        ui.AnswerMessage("OK")
        ui.Answer(Function(f) TypeOf f Is FormView AndAlso ui.Later(f, Sub() f.Close()))
        OnMain(ui, Sub(f) f.Close())
        RunMain(ui)
        Assert.Equal({"データがありません。", "データがありません。"}, ui.Messages)
    End Sub

End Class
