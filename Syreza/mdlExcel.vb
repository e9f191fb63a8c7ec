''' <summary>
''' Drives Excel through late-bound COM, keeping one application, its workbook collection and a
''' current workbook in shared fields that every routine reads and replaces. Opening routines create
''' the application on demand before adding or opening a workbook. Closing routines release the
''' workbook references, and quitting also releases the application. Every release goes through
''' MRComObject, which clears the caller's variable so that later Is Nothing checks see the
''' reference is gone.
''' </summary>
Module mdlExcel
    Public xlApp As Object, xlBooks As Object, xlBook As Object
    ''' <summary>
    ''' Excel's own enumeration values, declared here because late binding gives no access to the
    ''' typed constants.
    ''' </summary>
    Public Const xlByRows As Integer = 1
    Public Const xlByColumns As Integer = 2
    Public Const xlFormulas As Integer = -4123
    Public Const xlValues As Integer = -4163
    Public Const xlComments As Integer = -4144
    Public Const xlPart As Integer = 2
    Public Const xlWhole As Integer = 1
    Public Const xlNext As Integer = 1

    Public Function XLS_Create_App() As Boolean
        XLS_Create_App = False
        ' A failure here throws instead of returning False.
        xlApp = CreateObject("Excel.Application", "")
        XLS_Create_App = True
    End Function
    Public Function XLS_Close_App() As Boolean
        XLS_Close_App = False
        If xlApp Is Nothing Then Exit Function
        ' Quit is asked first, because the application reference is released right afterwards.
        xlApp.Quit()
        XLS_Dispose_App()
        XLS_Close_App = True
    End Function

    Public Sub XLS_Dispose_App()
        MRComObject(xlBook)
        MRComObject(xlBooks)
        MRComObject(xlApp)
    End Sub

    Public Function XLS_Open_Add() As Boolean
        XLS_Open_Add = False
        ' An application still held from an earlier open is used again, not left running.
        If xlApp Is Nothing Then XLS_Create_App()
        xlBooks = xlApp.Workbooks
        xlBook = xlBooks.Add
        XLS_Open_Add = True
    End Function

    Public Function XLS_Open_File(ByVal sPath As String, Optional ByVal iUpdatelink As Integer = 0, Optional ByVal bReadOnly As Boolean = False, _
                                    Optional ByVal bCheckReadOnly As Boolean = False, Optional ByVal bEnableEvent As Boolean = False, _
                                    Optional ByVal sPassword As String = "") As Boolean
        XLS_Open_File = False
        Try
            If xlApp Is Nothing Then XLS_Create_App()
            ' Only the reference to the previous workbook is dropped; that workbook is not closed
            ' in Excel.
            MRComObject(xlBook)
            xlBooks = xlApp.Workbooks
            ' The arguments follow the order of Workbooks.Open: UpdateLinks, ReadOnly, Format
            ' skipped, Password, WriteResPassword skipped, then IgnoreReadOnlyRecommended.
            xlBook = xlBooks.Open(sPath, iUpdatelink, bReadOnly, , sPassword, , bCheckReadOnly)
            xlApp.EnableEvents = bEnableEvent
            XLS_Open_File = True
        Catch ex As Exception
            ' Any failure, such as a missing file or a wrong password, ends in False with no
            ' message.
            Err.Clear()
        End Try
    End Function

    Public Sub XLS_SaveFile(Optional ByVal bClose As Boolean = True)
        If xlBook Is Nothing Then Exit Sub
        xlBook.Save()
        If bClose = True Then
            XLS_Close_Book()
            XLS_Dispose_App()
        End If
    End Sub

    Public Sub XLS_Close_Book(Optional ByVal SaveChanges As Boolean = False, Optional ByVal FileName As String = "", Optional ByVal RouteWorkbook As Boolean = False)
        Try
            If xlApp Is Nothing Then Exit Sub
            ' The Finally block runs even after the early Exit Sub, so the workbook fields are
            ' cleared in every case.
            xlBook.Close(SaveChanges, FileName, RouteWorkbook)
        Finally
            MRComObject(xlBook)
            MRComObject(xlBooks)
        End Try
    End Sub

    Public Function XLS_Check_Open(ByVal sPath As String) As Boolean
        Dim fs As System.IO.FileStream
        Try
            ' FileInfo.Open with only a mode asks for read-write access with no sharing, so it
            ' fails when the file is missing or another process holds it.
            fs = My.Computer.FileSystem.GetFileInfo(sPath).Open( _
                        IO.FileMode.Open)
            fs.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub XLS_Visible_File(ByVal bVisible As Boolean)
        If xlApp Is Nothing Then Exit Sub
        xlApp.Visible = bVisible
    End Sub

    Public Function XLS_Last_Cell(ByVal oSheet As Object, ByRef iCol As Integer, ByRef iRow As Integer) As Boolean
        Dim oxlUsed As Object = Nothing, oxlRow As Object = Nothing, oxlColumn As Object = Nothing
        XLS_Last_Cell = False
        Try
            ' UsedRange need not start at A1, so the code takes the row and column numbers of the
            ' range's last cells rather than its counts. For example, B3:D10 gives row 10 and
            ' column 4.
            oxlUsed = oSheet.UsedRange
            With oxlUsed
                oxlRow = .Rows(.Rows.Count)
            End With
            iRow = oxlRow.Row
            With oxlUsed
                oxlColumn = .Columns(.Columns.Count)
            End With
            iCol = oxlColumn.Column
        Finally
            MRComObject(oxlColumn)
            MRComObject(oxlRow)
            MRComObject(oxlUsed)
        End Try
        ' An error propagates after the Finally block, so True is reached only after both values
        ' have been set.
        XLS_Last_Cell = True
    End Function

    Public Function XLS_Get_Address(ByVal iRow As Integer, ByVal iCol As Integer) As String
        XLS_Get_Address = ""
        Dim sColumn = ""
        Dim sPrefix = ""

        ' For example, iCol 28 gives (27 Mod 26)+65, which is "B", and iExact 1 gives the prefix
        ' "A", making "AB".
        sColumn = Chr(((iCol - 1) Mod 26) + 65)
        Dim iExact As Integer = (iCol - 1) \ 26
        If iExact > 0 Then
            sPrefix = Chr(((iExact - 1) Mod 26) + 65)
        End If
        XLS_Get_Address = sPrefix + sColumn + iRow.ToString
    End Function

    Public Sub MRComObject(ByRef objCom As Object)
        Dim i As Integer
        Try
            If Not objCom Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(objCom) Then
                ' Releasing repeatedly until the count reaches zero drops every reference the
                ' wrapper holds, not just one.
                Do
                    i = Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
                Loop Until i <= 0
            End If
        Catch
        Finally
            ' Because objCom is ByRef, this clears the caller's own field.
            objCom = Nothing
        End Try
    End Sub

End Module
