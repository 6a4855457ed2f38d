''' <summary>
''' Loads the TP list from FormMain.mMain into a grid and, from a menu item, opens FormTP in admin
''' mode for the selected row, then reloads the grid so the edits show.
''' </summary>
Public Class FormDriverList

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub UpdateList()
        'DriverListのデータを読み込む
        Dim dt As DataTable = FormMain.mMain.SelectTPList()
        'DataGridViewと結びつける
        DataGridView1.DataSource = dt

        ' Widths are set by column position, so SelectTPList must return at least four columns;
        ' fewer make these lines throw.
        DataGridView1.Columns(0).Width = 60
        DataGridView1.Columns(1).Width = 60
        DataGridView1.Columns(2).Width = 120
        DataGridView1.Columns(3).Width = 50
        DataGridView1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub

    Private Sub RegisterNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterNameToolStripMenuItem.Click
        ShowTPMaster()
        ' FormTP is shown modally, so the reload runs after it closes, and it also runs when no
        ' row was selected.
        UpdateList()
    End Sub

    Public Sub ShowTPMaster()
        ' Any exception, such as a missing TPNum column, is swallowed and no dialog is shown.
        Try
            If DataGridView1.SelectedRows.Count > 0 Then
                FormTP.SetTPNum(DataGridView1.SelectedRows.Item(0).Cells("TPNum").Value.ToString)
                FormTP.mAdminMode = True
                FormTP.ShowDialog()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

End Class
