Imports System.Environment
Imports System.IO
Imports System.Reflection

Module modMain
    Public GTimer As New Stopwatch
    Public oFrmPrint As New EPS100Lib.frmPrintPreview
    Public AssyTitle As String = "EPS100Lib"
    Public QST As Object
    Private Const ErrModID As String = "modMain: "
    Public AppDataPath As String


    ''' <summary>
    ''' This busy-waits on the shared GTimer and resets it, so any other timing running on GTimer
    ''' restarts too. The thread is held and the CPU kept busy for the whole wait.
    ''' </summary>
    Public Sub GtimerWait(ByVal ms As Single)
        GTimer.Reset()
        GTimer.Start()
        Do   ' Spin until ms millisecs have elapsed.
        Loop Until GTimer.ElapsedMilliseconds >= ms
    End Sub

    ''' <summary>
    ''' AppDataPath must be set here before PrintEEPROM runs, because the report schema and layout
    ''' are read from below it.
    ''' </summary>
    Sub Main()
        AppDataPath = GetFolderPath(SpecialFolder.CommonApplicationData) + "\" +
            My.Application.Info.CompanyName + "\" + Assembly.GetExecutingAssembly.GetName.Name
        If Not Directory.Exists(AppDataPath) Then Directory.CreateDirectory(AppDataPath)
    End Sub

    Public Sub PrintEEPROM(ByVal curhdw As clsPulseModule, ByRef colee As List(Of clsEEPROM), ByVal Preview As Boolean, ByVal pageNum As Short)
        Try
            Dim dset As New DataSet
            dset.DataSetName = "Report"
            ' The schema must define the tables Report, EEPROM and EEItem with the columns filled
            ' in below.
            dset.ReadXml(AppDataPath + "\Reporting\EEReport.xsd")

            Dim rowHead As DataRow

            rowHead = dset.Tables("Report").Rows.Add()
            rowHead("TesterModel") = curhdw.PulseModuleType
            rowHead("CreationDate") = Now
            rowHead("TesterSN") = ""
            ' Every row uses Report_id 0, so all of them belong to this one header row.
            rowHead("Report_id") = 0


            For ee As Short = 0 To colee.Count - 1
                Dim rowEEPROM As DataRow
                rowEEPROM = dset.Tables("EEPROM").Rows.Add()
                rowEEPROM("ID") = colee(ee).ID
                ' The list index serves as EEPROM_ID and links each EEItem row to its EEPROM row.
                rowEEPROM("EEPROM_ID") = ee
                rowEEPROM("Report_id") = 0
                Dim curtable As DataRowCollection = colee(ee).EETable.Rows
                For row As Short = 0 To curtable.Count - 1
                    Dim rowEE As DataRow = dset.Tables("EEItem").Rows.Add()
                    rowEE("EEPROM_ID") = ee
                    Dim R As DataRow = curtable.Item(row)
                    ' Columns are taken by position: 0 holds the field, 1 the written value and 2
                    ' the read value.
                    rowEE("Field") = R.Item(0)
                    rowEE("Write") = R.Item(1)
                    rowEE("Read") = R.Item(2)
                Next
            Next
            ' A disposed form cannot be shown again, so the shared instance is replaced.
            If oFrmPrint.IsDisposed Then
                oFrmPrint = New frmPrintPreview
            End If
            oFrmPrint.ShowReport(AppDataPath + "\Reporting\EEReport.frx", dset, Preview, pageNum)

            ' The dialog only opens for a preview. When printing, ShowReport has already sent the
            ' pages to the printer.
            If Preview Then oFrmPrint.ShowDialog()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "PrintEEPROM")
        End Try

    End Sub

    Public Sub ExceptionHandler(ByVal ex As Exception, ByVal ErrSource As String, ByVal FuncName As String)
        With ex
            gUserMsgBox("[" + FuncName + "] " + .Message + vbCrLf + .StackTrace + vbCrLf, MsgBoxStyle.OkOnly, .Source)
        End With
    End Sub

    Public Function gUserMsgBox(ByRef Prompt As String, Optional ByRef style As MsgBoxStyle = vbOKOnly, Optional ByRef title As String = "EPS100Lib") As MsgBoxResult
        '--------------------------------------------------------------------------------
        ' WARNING! DO NOT MODIFY ANY CODE IN THIS FUNCTION WITHOUT DISCUSING WITH 
        ' THE REST OF THE TEAM.
        '--------------------------------------------------------------------------------
        ' COMMENT:      This function allows for the redirection of the general message
        '               to the caller program, whenever needed. If the QST object is 
        '               not defined (i.e. equal Nothing), then a MsgBox will prompt
        '               the message for the default control.
        '               
        ' LIMITATIONS:  Variants defined as Objects.
        '
        ' PARAMETERS:   Prompt  - Message to be shown.
        '               style   - MsgBox style that is expected (by default, 
        '                         vbOKOnly).
        '               Title   - Default message box title.
        '
        ' RETURNS:      The value of the button click.
        '--------------------------------------------------------------------------------
        '
        If QST Is Nothing Then
            gUserMsgBox = MsgBox(Prompt, style, title)
        Else
            ' QST is defined: redirect to its UserMsgBox callback function
            gUserMsgBox = QST.UserMsgBox(Prompt, style, title, 0)
        End If
    End Function

    ''' <summary>
    ''' buf loses its spaces in the caller too, and r is both the start value and the result. This
    ''' lets calls be chained. The bits are taken low bit first: with r = 0 and "A" (65), the first
    ''' bit gives r = &amp;HEDB.
    ''' </summary>
    Function CalcCRC(ByRef buf As String, ByRef cnt As Short, ByRef r As Integer) As Integer
        Dim bytech As Short
        Call StripCharFromString(buf, " ")
        For i As Short = 0 To buf.Length - 1
            bytech = AscW(buf(i))
            For j As Short = 0 To 7
                If (((bytech And &H1) Xor (r And &H1))) Then
                    r = ((r >> 1) Xor &HEDB)
                Else
                    r = (r >> 1)
                End If

                bytech = bytech >> 1
            Next
        Next

        CalcCRC = r
    End Function

    '%StripCharFromString
    '--------------------------------------------------------------------------------
    ' COMMENT:      This subroutine removes any undesired character from the string.
    '               The string is passed ByRef and is replaced by the stripped
    '               outstring.
    '
    ' LIMITATIONS:  Only one type of "undesired" character can be filtered out at 
    '               once.  Only characters (no CR or LFs)!
    '
    ' PARAMETERS:   str1       - String to be stripped; receives the result.
    '               stripchar  - Character to remove (only the first one is used).
    '--------------------------------------------------------------------------------
    Public Sub StripCharFromString(ByRef str1 As String, ByRef stripchar As String)

        Dim outstring As String = ""
        If Len(stripchar) > 1 Then stripchar = Left(stripchar, 1)
        For i As Short = 1 To Len(str1)
            If (Mid(str1, i, 1) <> stripchar) Then
                outstring = outstring & Mid(str1, i, 1)
            End If
        Next i
        str1 = outstring
    End Sub

    ''' <summary>
    ''' Unlike GtimerWait, this gives up the thread while it waits instead of spinning.
    ''' </summary>
    Sub DelayMs(ByVal timems As Integer)
        Threading.Thread.Sleep(timems)
    End Sub

End Module
