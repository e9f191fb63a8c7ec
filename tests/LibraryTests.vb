Imports Syreza

''' <summary>The Syreza controls and the helpers that the jobs rest on.</summary>
Public Class LibraryTests

    ''' <summary>
    ''' A 3×3 grid is pasted from row 1, column 1. Item takes the column first and then the row.
    ''' "a|b|c" fills only the two columns left and "c" is dropped. "d" goes to row 2 and "e" is
    ''' dropped since AllowUserToAddRows is False. The grid must not be left in edit mode.
    ''' </summary>
    <Fact>
    Public Sub GridPastesTheClipboardFromTheCurrentCellAndDeleteEmptiesTheSelection()
        Dim sPasted As String = "", sDeleted As String = ""
        Dim ui As New UI
        ui.Run(Sub()
                   Dim oForm As New Form
                   Dim oGrid As New DataGridViewEx With {.AllowUserToAddRows = False}
                   oForm.Controls.Add(oGrid)
                   oForm.Show()
                   oGrid.Init(3, 3)
                   oGrid.CurrentCell = oGrid.Item(1, 1)
                   Clipboard.SetText("a" & vbTab & "b" & vbTab & "c" & vbCrLf & "d" & vbCrLf & "e" & vbCrLf)
                   ' Control_L and v, pressed on the keyboard.
                   UI.PressKeys(oGrid, &HFFE3, &H76)
                   ' Rows are joined by "," and cells by "|", and a Nothing value shows as "-".
                   Dim Cells = Function() String.Join(",", Enumerable.Range(0, 3).Select(Function(y) String.Join("|", Enumerable.Range(0, 3).Select(Function(x) IsNothingEx(oGrid.Item(x, y).Value, "-")))))
                   sPasted = Cells() & " " & oGrid.IsCurrentCellInEditMode
                   oGrid.ClearSelection()
                   ' The two deleted cells come back as "" rather than "-", so Delete sets empty
                   ' text, not Nothing.
                   oGrid.Item(1, 1).Selected = True
                   oGrid.Item(2, 1).Selected = True
                   UI.KeyDown(oGrid, Keys.Delete)
                   sDeleted = Cells()
                   oForm.Close()
               End Sub)
        Assert.Equal("-|-|-,-|a|b,-|d|- False", sPasted)
        Assert.Equal("-|-|-,-||,-|d|-", sDeleted)
    End Sub

    ''' <summary>
    ''' In folder mode a missing path is an error, while an existing folder and an empty box are
    ''' not. In file mode an existing folder is an error.
    ''' </summary>
    <Fact>
    Public Sub BrowseBoxMarksAPathThatDoesNotExist()
        Dim sFolder As String = NewFolder("browse")
        Dim lErrors As New List(Of Boolean)
        Dim ui As New UI
        ui.Run(Sub()
                   Dim oBox As New TextBoxBrowser With {.DropType = TextBoxBrowser.tDrop.Folder, .ErrorColor = Color.Red}
                   For Each sPath In {IO.Path.Combine(sFolder, "missing"), sFolder, ""}
                       oBox.Text = sPath
                       lErrors.Add(oBox.IsPathError)
                   Next
                   oBox.DropType = TextBoxBrowser.tDrop.File
                   oBox.Text = sFolder
                   lErrors.Add(oBox.IsPathError)
               End Sub)
        Assert.Equal({True, False, False, True}, lErrors)
    End Sub

    ''' <summary>
    ''' With the pattern "%9%", typing "a1b2" keeps only the digits "12".
    ''' </summary>
    <Fact>
    Public Sub TextBoxKeepsOnlyTheCharactersThatItsPatternTakes()
        Dim sText As String = "", sPasted As String = ""
        Dim ui As New UI
        ui.Run(Sub()
                   Dim oForm As New Form
                   Dim oBox As New TextBoxEx With {.FormatPattern = "%9%", .FormatCase = TextBoxEx.FormatCases.Upper}
                   ' With FormatTAB off, a pasted tab is dropped and the rest upper-cased, so
                   ' "a\tb" becomes "AB".
                   Dim oNoTab As New TextBoxEx With {.FormatTAB = False, .FormatCase = TextBoxEx.FormatCases.Upper, .Top = 30}
                   oForm.Controls.AddRange({oBox, oNoTab})
                   oForm.Show()
                   UI.Type(oBox, "a1b2")
                   sText = oBox.Text
                   ' Ctrl+V, pressed on the keyboard, goes through the same rules as typing.
                   Clipboard.SetText("a" & vbTab & "b")
                   UI.PressKeys(oNoTab, &HFFE3, &H76)
                   sPasted = oNoTab.Text
                   oForm.Close()
               End Sub)
        Assert.Equal("12", sText)
        Assert.Equal("AB", sPasted)
    End Sub

    ''' <summary>
    ''' At Value 50 the fill is half the width: 50 of 100, then 100 of 200 after the bar widens.
    ''' Maximum 0 with Value 0 must give a zero-width fill.
    ''' </summary>
    <Fact>
    Public Sub ProgressBarFillFollowsTheValueTheWidthAndAnEmptyRange()
        Dim lWidths As New List(Of Integer)
        Dim ui As New UI
        ui.Run(Sub()
                   Dim oForm As New Form
                   Dim oBar As New ProgressBarEx With {.Width = 100}
                   oForm.Controls.Add(oBar)
                   oForm.Show()
                   oBar.Value = 50
                   lWidths.Add(oBar.picValue.Width)
                   oBar.Width = 200
                   lWidths.Add(oBar.picValue.Width)
                   oBar.Maximum = 0
                   oBar.Value = 0
                   lWidths.Add(oBar.picValue.Width)
                   oForm.Close()
               End Sub)
        Assert.Equal({50, 100, 0}, lWidths)
    End Sub

    ''' <summary>
    ''' A folder and a text file are dropped together. Only the file must come through, since the
    ''' folder's content cannot be listed, and the cursor must be restored after the drop.
    ''' </summary>
    <Fact>
    Public Sub ListDropsTheFilesOfAFolderWhoseSubfolderCannotBeRead()
        Dim sFolder As String = NewFolder("drop")
        Dim sFile As String = IO.Path.Combine(sFolder, "a.txt")
        IO.File.WriteAllText(sFile, "")
        Dim sSub As String = IO.Path.Combine(sFolder, "sub")
        IO.Directory.CreateDirectory(sSub)
        ' A subfolder named in Shift_JIS (資料), as an archive from Windows leaves it: Mono cannot read it.
        Dim aUnread() As Byte = Text.Encoding.UTF8.GetBytes(sSub & "/").Concat({CByte(&H8E), CByte(&H91), CByte(&H97), CByte(&HBF), CByte(0)}).ToArray
        ' The folder is made through libc with raw bytes, so the name reaches the file system
        ' exactly as given.
        mkdir(aUnread, &O755)
        Dim sDropped As String = "", bCursorBack As Boolean
        Dim ui As New UI
        Try
            ui.Run(Sub()
                       ' The filter "txt" is what lets a.txt through.
                       Dim oList As New ListViewEx With {.FileDrop = True, .FileDropFilter = "txt"}
                       AddHandler oList.DragDropFinish, Sub(s, aFiles) sDropped = String.Join("|", aFiles)
                       Dim oCursor As Cursor = oList.Cursor
                       Dim oData As New DataObject(DataFormats.FileDrop, {sSub, sFile})
                       ' OnDragDrop is protected on Control, so reflection invokes it with a drop
                       ' carrying both paths.
                       GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oList, {New DragEventArgs(oData, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)})
                       bCursorBack = oList.Cursor Is oCursor
                   End Sub)
        Finally
            ' Mono could not remove it with the folder.
            rmdir(aUnread)
        End Try
        Assert.Equal(sFile, sDropped)
        Assert.True(bCursorBack)
    End Sub

    Private Declare Function mkdir Lib "libc" (ByVal aPath() As Byte, ByVal iMode As Integer) As Integer
    Private Declare Function rmdir Lib "libc" (ByVal aPath() As Byte) As Integer

    ''' <summary>
    ''' Section and key names match whatever their case. A value keeps every "=" after the first
    ''' one. A Nothing value removes the key, and a Nothing key removes the whole section, leaving
    ''' only [B].
    ''' </summary>
    <Fact>
    Public Sub IniKeysAreFoundWhateverTheirCaseAndNothingRemovesAKeyOrASection()
        Dim sIni As String = IO.Path.Combine(NewFolder("ini"), "test.ini")
        Set_ini_String("A", "Name", "one", sIni)
        Set_ini_Integer("A", "Count", 3, sIni)
        Set_ini_String("B", "Path", "C:\x=y", sIni)
        Assert.Equal("one", Get_ini_String("a", "NAME", "", sIni))
        Assert.Equal(3, Get_ini_Integer("A", "Count", -1, sIni))
        ' The value "C:\x=y" comes back whole, so only the first "=" on the line splits key from
        ' value.
        Assert.Equal("C:\x=y", Get_ini_FilePath("B", "Path", "default", sIni))
        Set_ini_String("A", "Name", Nothing, sIni)
        Assert.Equal("gone", Get_ini_String("A", "Name", "gone", sIni))
        Set_ini_String("A", Nothing, Nothing, sIni)
        ' Section A is gone, so both reads fall back to their defaults.
        Assert.Equal(-1, Get_ini_Integer("A", "Count", -1, sIni))
        Assert.Equal("default", Get_ini_FilePath("A", "Path", "default", sIni))
        Assert.Equal("[B]" & vbCrLf & "Path=C:\x=y" & vbCrLf, IO.File.ReadAllText(sIni))
    End Sub

    <Fact>
    Public Sub HelpersFindQuotePairsProgramsOnPathAndNumbers()
        Dim iStart, iEnd As Integer
        ' Indexes start at 0: the quotes in 1,"a,b",3 sit at 2 and 6. Starting at 7 finds no pair,
        ' so the call returns False.
        Assert.True(Get_PairChar(2, "1,""a,b"",3", """", """", iStart, iEnd))
        Assert.Equal({2, 6}, {iStart, iEnd})
        Assert.False(Get_PairChar(7, "1,""a,b"",3", """", """", iStart, iEnd))
        ' The Replace lets the test pass whether sh is found as /bin/sh or /usr/bin/sh.
        Assert.Equal("/bin/sh", Get_ENV_PATH("sh").Replace("/usr/bin/sh", "/bin/sh"))
        Assert.Equal("", Get_ENV_PATH("no-such-program.exe"))
        Assert.True(IsNumber("6"))
        ' Digits followed by other text do not count as a number.
        Assert.False(IsNumber("6 WITH TIME ZONE"))
        Assert.Equal("x", IsNothingEx(DBNull.Value, "x"))
    End Sub

    <Fact>
    Public Sub FileHelpersExpandAVariableInsideAPathAndListAFolderByExtension()
        Environment.SetEnvironmentVariable("SLP_TEST_DIR", "data")
        ' A variable that is set is expanded inside the path, while an unset one is left as
        ' written.
        Assert.Equal("/srv/data/x.csv", Global.SqlLoaderPlus.FS_ENV_TO_PATH("/srv/%SLP_TEST_DIR%/x.csv"))
        Assert.Equal("/srv/%SLP_NOT_SET%/x.csv", Global.SqlLoaderPlus.FS_ENV_TO_PATH("/srv/%SLP_NOT_SET%/x.csv"))
        Dim sFolder As String = NewFolder("list")
        IO.File.WriteAllText(IO.Path.Combine(sFolder, "a.csv"), "")
        IO.File.WriteAllText(IO.Path.Combine(sFolder, "b.txt"), "")
        Assert.Equal({IO.Path.Combine(sFolder, "a.csv")}, Global.SqlLoaderPlus.FS_FileList(sFolder, False, {".csv"}))
    End Sub

End Class
