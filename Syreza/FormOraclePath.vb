''' <summary>
''' Lets the user edit the four Oracle tool paths held in the OraclePath object that the caller
''' assigns before the form is shown. On load, each path is copied into a browser text box. All four
''' boxes accept a dropped file, and the SQL*Plus, SQL*Plus W and SQL*Loader boxes are also limited
''' to .exe files and an executable dialog filter. When the base form raises FormClose_Save, the box
''' texts are written back into the held object, which the caller reads back through the OraclePath
''' property, and each path is stored under the PATH section of that object's INI file. On success
''' the form closes itself; on failure it stays open.
''' </summary>
Public Class FormOraclePath

    Private _OraclePath As OraclePath
    Public Property OraclePath() As OraclePath
        Get
            OraclePath = _OraclePath
        End Get
        Set(ByVal Value As OraclePath)
            _OraclePath = Value
        End Set
    End Property

    Private Sub FormOraclePath_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            With _OraclePath
                txtTnsNames.Text = .TnsNamesOra
                txtSqlLoader.Text = .SqlLoader
                txtSqlPlus.Text = .SqlPlus
                txtSqlPlusW.Text = .SqlPlusW
            End With

            txtTnsNames.DropType = TextBoxBrowser.tDrop.File
            With txtSqlLoader
                .DropType = TextBoxBrowser.tDrop.File
                .FileDropFilter = "exe"
                .DialogFilter = "実行ファイル (*.exe)|*.exe"
            End With
            With txtSqlPlusW
                .DropType = TextBoxBrowser.tDrop.File
                .FileDropFilter = "exe"
                .DialogFilter = "実行ファイル (*.exe)|*.exe"
            End With
            With txtSqlPlus
                .DropType = TextBoxBrowser.tDrop.File
                .FileDropFilter = "exe"
                .DialogFilter = "実行ファイル (*.exe)|*.exe"
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Key names under the PATH section must match the ones Get_Oracle_Path in OracleConnect reads
    ''' back, or saved paths are not picked up on the next start.
    ''' </summary>
    Private Sub FormOraclePath_FormClose_Save(ByVal sender As System.Object, ByVal e As System.EventArgs, ByRef Cancel As Boolean) Handles MyBase.FormClose_Save
        Try
            With _OraclePath
                .TnsNamesOra = txtTnsNames.Text

                .SqlLoader = txtSqlLoader.Text
                .SqlPlus = txtSqlPlus.Text
                .SqlPlusW = txtSqlPlusW.Text

                Call Set_ini_String("PATH", "SqlPlus", .SqlPlus, .INI)
                Call Set_ini_String("PATH", "SqlPlusW", .SqlPlusW, .INI)
                Call Set_ini_String("PATH", "TnsNames", .TnsNamesOra, .INI)
                Call Set_ini_String("PATH", "SqlLoader", .SqlLoader, .INI)
            End With

            Call Me.Close()
        Catch ex As Exception
            ' The form stays open with the message, so that the paths can be saved again.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cancel = True
        End Try
    End Sub
End Class
