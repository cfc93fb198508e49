' Stand-in for the FastReport report renderer. Load reads a .frx: ReportPage elements holding
' ReportTitleBand and DataBand elements (DataSource, StartNewPage; a DataBand inside another
' takes the child rows of the relation between their tables), each holding TextObject elements
' (Left, Top, Text with [Table.Column] fields) and a Height. Prepare lays the pages out, Show shows
' them in Preview and Print writes them as text to the file named by the setting
' FASTREPORT_PRINTFILE (by default fastreport-print.txt in the temporary folder), since these
' machines have no printer.

''' <summary>A text placed on a prepared page, in pixels from its top left corner.</summary>
Public Class PlacedText
    Public ReadOnly Left, Top As Single
    Public ReadOnly Text As String

    Friend Sub New(ByVal left As Single, ByVal top As Single, ByVal text As String)
        Me.Left = left
        Me.Top = top
        Me.Text = text
    End Sub
End Class

Public Class Report
    Private layout As XmlDocument
    Private data As DataSet
    Private ReadOnly pages As New List(Of List(Of PlacedText))
    Private top As Single

    Public Property Preview As Preview.PreviewControl

    Public Sub Load(ByVal fileName As String)
        layout = New XmlDocument()
        layout.Load(fileName)
    End Sub

    Public Sub RegisterData(ByVal data As DataSet)
        Me.data = data
    End Sub

    Public Sub Prepare()
        pages.Clear()
        For Each page As XmlElement In layout.DocumentElement.SelectNodes("ReportPage")
            NewPage()
            For Each band As XmlElement In page.ChildNodes.OfType(Of XmlElement)()
                PrintBand(band, Nothing, New Dictionary(Of String, DataRow))
            Next
        Next
        If Preview IsNot Nothing Then Preview.Pages = pages
    End Sub

    Public Sub Show()
        Preview.Invalidate()
    End Sub

    Public Sub Print()
        Dim file As String = If(Environment.GetEnvironmentVariable("FASTREPORT_PRINTFILE"), Path.Combine(Path.GetTempPath(), "fastreport-print.txt"))
        Using writer As New StreamWriter(file, True)
            For Each page In pages
                For Each line In page.GroupBy(Function(t) t.Top).OrderBy(Function(g) g.Key)
                    Dim text As String = ""
                    For Each item In line.OrderBy(Function(t) t.Left)
                        ' About one character for every 7.5 pixels.
                        text = text.PadRight(CInt(item.Left / 7.5)) & item.Text & " "
                    Next
                    writer.WriteLine(text.TrimEnd())
                Next
                writer.Write(vbFormFeed)
            Next
        End Using
    End Sub

    Private Sub NewPage()
        pages.Add(New List(Of PlacedText))
        top = 0
    End Sub

    ''' <summary>rows holds the current row of each table of the bands around this one.</summary>
    Private Sub PrintBand(ByVal band As XmlElement, ByVal parent As DataRow, ByVal rows As Dictionary(Of String, DataRow))
        If band.Name <> "DataBand" Then
            PrintObjects(band, rows)
            Return
        End If
        Dim table As DataTable = data.Tables(band.GetAttribute("DataSource"))
        Dim bandRows() As DataRow = table.Select()
        If parent IsNot Nothing Then
            Dim relation = data.Relations.Cast(Of DataRelation)().First(Function(r) r.ParentTable Is parent.Table AndAlso r.ChildTable Is table)
            bandRows = parent.GetChildRows(relation)
        End If
        For i As Integer = 0 To bandRows.Length - 1
            If i > 0 AndAlso band.GetAttribute("StartNewPage") = "true" Then NewPage()
            rows(table.TableName) = bandRows(i)
            PrintObjects(band, rows)
            For Each child As XmlElement In band.SelectNodes("DataBand")
                PrintBand(child, bandRows(i), rows)
            Next
        Next
        rows.Remove(table.TableName)
    End Sub

    Private Sub PrintObjects(ByVal band As XmlElement, ByVal rows As Dictionary(Of String, DataRow))
        For Each item As XmlElement In band.SelectNodes("TextObject")
            Dim text As String = Regex.Replace(item.GetAttribute("Text"), "\[(\w+)\.(\w+)\]",
                Function(m) FieldValue(m.Groups(1).Value, m.Groups(2).Value, rows))
            pages.Last().Add(New PlacedText(Number(item, "Left"), top + Number(item, "Top"), text))
        Next
        top += Number(band, "Height")
    End Sub

    ''' <summary>A field of the current row of its table, else of the table's first row.</summary>
    Private Function FieldValue(ByVal table As String, ByVal column As String, ByVal rows As Dictionary(Of String, DataRow)) As String
        Dim row As DataRow = Nothing
        If Not rows.TryGetValue(table, row) Then row = data.Tables(table).Rows(0)
        Return row(column).ToString()
    End Function

    Private Shared Function Number(ByVal element As XmlElement, ByVal attribute As String) As Single
        Dim text As String = element.GetAttribute(attribute)
        Return If(text = "", 0, Single.Parse(text, Globalization.CultureInfo.InvariantCulture))
    End Function
End Class

Namespace Preview
    ''' <summary>Draws the current prepared page; Next moves to the following one.</summary>
    Public Class PreviewControl
        Inherits Control

        Private _Pages As New List(Of List(Of PlacedText))
        Public Property PageOffset As Point
        Public Property UIStyle As Utils.UIStyle
        ''' <summary>The page shown, counted from 1.</summary>
        Public ReadOnly Property PageNo As Integer = 1

        Friend WriteOnly Property Pages As List(Of List(Of PlacedText))
            Set(ByVal value As List(Of List(Of PlacedText)))
                _Pages = value
                _PageNo = 1
                Invalidate()
            End Set
        End Property

        Public Sub [Next]()
            If PageNo < _Pages.Count Then _PageNo += 1
            Invalidate()
        End Sub

        ''' <summary>There is no printer to set up here.</summary>
        Public Sub PageSetup()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If PageNo > _Pages.Count Then Return
            For Each item In _Pages(PageNo - 1)
                e.Graphics.DrawString(item.Text, Font, SystemBrushes.WindowText, PageOffset.X + item.Left, PageOffset.Y + item.Top)
            Next
        End Sub
    End Class
End Namespace
