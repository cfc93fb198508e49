''' <summary>
''' Shows or prints a FastReport report on the RepPreview control. ShowReport loads a template,
''' binds a DataSet, prepares the report and skips ahead pagenum pages; exceptions go to
''' gUserMsgBox.
''' </summary>
Public Class frmPrintPreview
    Private fReport As New FastReport.Report
    Private Const errmodid As String = "frmPrintPreview: "

    Public Sub ShowReport(ByVal ReportModel As String, ByRef dset As DataSet, ByVal preview As Boolean, ByVal pagenum As Short)
        Try

            fReport.Preview = RepPreview
            fReport.Load(ReportModel)

            fReport.RegisterData(dset)

            fReport.Prepare()

            ' A pagenum of 0 stays on the first page, while 3 advances three pages.
            For ii As Short = 0 To pagenum - 1
                RepPreview.Next()
            Next

            If preview Then
                fReport.Show()
            Else
                fReport.Print()
            End If

        Catch ex As Exception
            gUserMsgBox(errmodid & ex.Message)
        End Try
    End Sub

    Public Sub ShowPageDialog()
        Try
            RepPreview.PageSetup()
        Catch ex As Exception
            gUserMsgBox(errmodid & ex.Message)
        End Try
    End Sub
End Class
