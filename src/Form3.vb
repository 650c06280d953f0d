''' <summary>
''' Reads an XML statement file from a fixed path into a data set and shows the table named
''' dtxmlshow in a grid, with full-row selection and columns sized to their content.
''' </summary>
Public Class Form3
    Dim ds As New DataSet("dsxmlshow")
    Dim dt As New DataTable("dtxmlshow")

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The table created by the field initializer is replaced here by one added to ds, so
        ' ReadXml can fill this same table.
        dt = ds.Tables.Add("dtxmlshow")
        ds.ReadXml("c:\tiliote\Nordea_Lannenex_XML-tiliote(14-09-16).NDA")

        With grd
            .DataSource = dt.DefaultView
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With

        grd.AutoResizeColumns()

    End Sub

    Private Sub grd_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grd.CellContentClick

    End Sub
End Class
