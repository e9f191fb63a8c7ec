' Stand-in for Excel (Excel.Application), for running under Mono where there is neither COM nor
' Excel: only the members that mdlExcel and FormView.Make_Excel call. Paste puts the clipboard's
' text into the sheet from the selected cell (rows by line, cells by tab) and SaveAs writes the
' first sheet's cells to the file as tab-separated text.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks
        Public Property Visible As Boolean
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Worksheets

        Public Sub SaveAs(ByVal sPath As String)
            Dim oSheet As Worksheet = Worksheets.Item(1)
            Dim oText As New System.Text.StringBuilder
            For iRow As Integer = 1 To oSheet.LastRow
                Dim lCells As New List(Of String)
                For iCol As Integer = 1 To oSheet.LastColumn
                    lCells.Add(oSheet.Cells(iRow, iCol).Value)
                Next
                oText.Append(String.Join(vbTab, lCells) & vbCrLf)
            Next
            IO.File.WriteAllText(sPath, oText.ToString)
        End Sub
    End Class

    Public Class Worksheets
        Private ReadOnly oSheet As New Worksheet
        ''' <summary>One sheet, as a new workbook has.</summary>
        Public Function Item(ByVal iIndex As Integer) As Worksheet
            Return oSheet
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly Values As New Dictionary(Of String, String)
        Friend Selection As CellRange = New CellRange(Me, 1, 1)
        Friend LastRow, LastColumn As Integer

        Public Function Cells(ByVal iRow As Integer, ByVal iColumn As Integer) As CellRange
            Return New CellRange(Me, iRow, iColumn)
        End Function

        ''' <summary>A range is kept as its first cell: only its number format is set.</summary>
        Public Function Range(ByVal oFrom As CellRange, ByVal oTo As CellRange) As CellRange
            Return New CellRange(Me, oFrom.Row, oFrom.Column)
        End Function

        Public Sub Paste()
            Dim sLines() As String = Clipboard.GetText.Replace(vbCr, "").TrimEnd(ChrW(10)).Split(ChrW(10))
            For iLine As Integer = 0 To sLines.Length - 1
                Dim sCells() As String = sLines(iLine).Split(ChrW(9))
                For iCell As Integer = 0 To sCells.Length - 1
                    Cells(Selection.Row + iLine, Selection.Column + iCell).Value = sCells(iCell)
                Next
            Next
        End Sub
    End Class

    Public Class CellRange
        Private ReadOnly oSheet As Worksheet
        Public ReadOnly Row, Column As Integer
        Public Property NumberFormatLocal As String

        Friend Sub New(ByVal oOwner As Worksheet, ByVal iRow As Integer, ByVal iColumn As Integer)
            oSheet = oOwner
            Row = iRow : Column = iColumn
        End Sub

        ''' <summary>The text of the range's first cell.</summary>
        Public Property Value As String
            Get
                Dim sValue As String = ""
                oSheet.Values.TryGetValue(Row & "," & Column, sValue)
                Return sValue
            End Get
            Set(ByVal sValue As String)
                oSheet.Values(Row & "," & Column) = sValue
                oSheet.LastRow = Math.Max(oSheet.LastRow, Row)
                oSheet.LastColumn = Math.Max(oSheet.LastColumn, Column)
            End Set
        End Property

        Public Sub [Select]()
            oSheet.Selection = Me
        End Sub
    End Class

End Namespace
