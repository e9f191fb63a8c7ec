' Binds a settings object to the form by reflection: on load each property's value fills every
' control of the same name, and on the inherited save-close event the controls are copied back and
' UpdateValues is set.
Imports System.Windows.Forms

Public Class FormViewOption
    Inherits FormOption

    ''' <summary>The settings shown; each control is named after one of its properties.</summary>
    Public Property clsSetting As Object
    ''' <summary>True once OK has written the controls back into clsSetting.</summary>
    Public Property UpdateValues As Boolean = False

    Private Sub FormViewOption_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Find searches nested containers too; properties without a matching control are skipped.
        For Each oProp As Reflection.PropertyInfo In clsSetting.GetType.GetProperties
            For Each oControl As Control In Me.Controls.Find(oProp.Name, True)
                If TypeOf oControl Is CheckBox Then
                    CType(oControl, CheckBox).Checked = CBool(oProp.GetValue(clsSetting, Nothing))
                Else
                    oControl.Text = CStr(oProp.GetValue(clsSetting, Nothing))
                End If
            Next
        Next
    End Sub

    Private Sub FormViewOption_FormClose_Save(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Cancel As Boolean) Handles Me.FormClose_Save
        For Each oProp As Reflection.PropertyInfo In clsSetting.GetType.GetProperties
            For Each oControl As Control In Me.Controls.Find(oProp.Name, True)
                If TypeOf oControl Is CheckBox Then
                    ' Non-CheckBox controls write back a String, so they fit only properties that
                    ' accept one.
                    oProp.SetValue(clsSetting, CType(oControl, CheckBox).Checked, Nothing)
                Else
                    oProp.SetValue(clsSetting, oControl.Text, Nothing)
                End If
            Next
        Next
        ' Set only after every property is written.
        UpdateValues = True
    End Sub

End Class
