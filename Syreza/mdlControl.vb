''' <summary>
''' Control helpers: the checked radio button of a group, and the values of the inputs in a
''' container kept in an ini file, one key a control name, in a section named after the container.
''' </summary>
Public Module mdlControl

    ''' <summary>The checked radio button directly inside the container, or Nothing.</summary>
    Public Function RDB_Get_RadioButton(ByVal oContainer As Control) As RadioButton
        For Each oControl As Control In oContainer.Controls
            If TypeOf oControl Is RadioButton AndAlso CType(oControl, RadioButton).Checked Then Return CType(oControl, RadioButton)
        Next
        Return Nothing
    End Function

    ''' <summary>Clears every input of the form, so that the caller's defaults start from empty.</summary>
    Public Sub Init_Application_Setting(ByVal oContainer As Control)
        For Each oControl As Control In Get_Inputs(oContainer)
            If TypeOf oControl Is CheckBox Then
                CType(oControl, CheckBox).Checked = False
            ElseIf TypeOf oControl Is RadioButton Then
                CType(oControl, RadioButton).Checked = False
            Else
                oControl.Text = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets each input inside the container from the ini file; inputs with no saved value, and
    ''' those named in lSkip, keep their value.
    ''' </summary>
    Public Sub Get_Application_Setting(ByVal oContainer As Control, ByVal sPath As String, ByVal lSkip As List(Of String))
        For Each oControl As Control In Get_Inputs(oContainer)
            Dim sValue As String = Get_ini_String(oContainer.Name, oControl.Name, Nothing, sPath)
            If sValue Is Nothing OrElse (lSkip IsNot Nothing AndAlso lSkip.Contains(oControl.Name)) Then Continue For
            If TypeOf oControl Is CheckBox Then
                CType(oControl, CheckBox).Checked = CBool(sValue)
            ElseIf TypeOf oControl Is RadioButton Then
                CType(oControl, RadioButton).Checked = CBool(sValue)
            Else
                oControl.Text = sValue
            End If
        Next
    End Sub

    Public Sub Set_Application_Setting(ByVal oContainer As Control, ByVal sPath As String)
        For Each oControl As Control In Get_Inputs(oContainer)
            If TypeOf oControl Is CheckBox Then
                Set_ini_String(oContainer.Name, oControl.Name, CType(oControl, CheckBox).Checked.ToString, sPath)
            ElseIf TypeOf oControl Is RadioButton Then
                Set_ini_String(oContainer.Name, oControl.Name, CType(oControl, RadioButton).Checked.ToString, sPath)
            Else
                Set_ini_String(oContainer.Name, oControl.Name, oControl.Text, sPath)
            End If
        Next
    End Sub

    ''' <summary>Sets the column widths from the ini file, or from sDefault ("90|121").</summary>
    Public Sub Get_ini_ListView_Width(ByVal oList As ListView, ByVal sDefault As String, ByVal sPath As String)
        Dim sWidth() As String = Split(Get_ini_String(oList.Name, "Width", sDefault, sPath), "|")
        For iCol As Integer = 0 To Math.Min(sWidth.Length, oList.Columns.Count) - 1
            If IsNumber(sWidth(iCol)) Then oList.Columns(iCol).Width = CInt(sWidth(iCol))
        Next
    End Sub

    Public Sub Set_ini_ListView_Width(ByVal oList As ListView, ByVal sPath As String)
        Dim lWidth As New List(Of String)
        For Each oColumn As ColumnHeader In oList.Columns
            lWidth.Add(oColumn.Width.ToString)
        Next
        Set_ini_String(oList.Name, "Width", String.Join("|", lWidth), sPath)
    End Sub

    ''' <summary>
    ''' The text boxes, check boxes, radio buttons and TextBoxBrowsers inside the container, at any
    ''' depth; a TextBoxBrowser counts as one input. Those directly in the container come before
    ''' those in its panels and groups, so that an outer input's TextChanged handler (Form1's save
    ''' folder fills the Log folder) runs before the nested inputs get their own values.
    ''' </summary>
    Private Function Get_Inputs(ByVal oContainer As Control) As List(Of Control)
        Dim lInputs As New List(Of Control)
        Dim lNested As New List(Of Control)
        For Each oControl As Control In oContainer.Controls
            If TypeOf oControl Is TextBoxBase OrElse TypeOf oControl Is CheckBox OrElse _
               TypeOf oControl Is RadioButton OrElse TypeOf oControl Is TextBoxBrowser Then
                lInputs.Add(oControl)
            ElseIf Not TypeOf oControl Is UserControl Then
                lNested.AddRange(Get_Inputs(oControl))
            End If
        Next
        lInputs.AddRange(lNested)
        Return lInputs
    End Function

End Module
