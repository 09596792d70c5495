' Exports the contacts of a mailing-list database to an Excel workbook, a semicolon-separated text
' file or an edited copy of the Access database, using colors read from a text schema when the
' form loads. A click on cmdExport starts one export. ExportExcel and ExportCsv prepare the output
' and start wrkLoad, which reads the joined contact rows from GetSelectMLS in the background.
' ExportAccess starts wrkDropTB, which copies the database and removes tables and rows. Each
' worker reports through shared fields (iProgCurr, iCurr, FINISH, STOPPED), and a timer polls them
' to move the progress bar, save the output where needed and re-enable the options.
Imports System.ComponentModel
Imports System.IO
Imports System.Data.OleDb

Public Class fMain

    ''' <summary>
    ''' Output format of the current export. Each Export method sets it before its worker starts;
    ''' wrkLoad_DoWork reads it to choose how a row is written and tmrLoad_Tick to choose how the
    ''' output is saved.
    ''' </summary>
    Private Enum TipoElab
        ExcelType
        AccessType
        CsvType
    End Enum

    ''' <summary>
    ''' Shared data folder under the common documents folder, set in fMain_Load. The settings file,
    ''' both color schema files and the default database are looked up here.
    ''' </summary>
    Dim sCommPath As String = ""
    Dim TipoFile As TipoElab
    'gestione file
    Dim sPathDBase As String = ""
    ''' <summary>
    ''' Copied from the Export method's argument. False limits the export to selected contacts, both
    ''' in the query built by GetSelectMLS and in the delete run by wrkDropTB_DoWork.
    ''' </summary>
    Dim bGetAllcontacts As Boolean = True
    'gestione excel
    Dim iProgCurr As Integer = 0
    'gestione csv
    Dim sBody As String = ""

    ''' <summary>
    ''' Destination chosen in the save dialog. tmrLoad_Tick writes the CSV text or the workbook
    ''' here, and wrkDropTB_DoWork overwrites it with the database copy.
    ''' </summary>
    Dim sFileName As String
    'gestione file excel
    Dim iCurr As Integer = 0


    ''' <summary>
    ''' Set by a worker when its work ends. Together with STOPPED it is the signal the timers poll,
    ''' and each timer clears both flags once it acts on them.
    ''' </summary>
    Dim FINISH As Boolean = False
    ''' <summary>
    ''' Set by a second click on cmdExport, or by a worker that could not open its database.
    ''' wrkLoad_DoWork never reads it; tmrLoad_Tick turns it into a cancellation request.
    ''' </summary>
    Dim STOPPED As Boolean = False

    ''' <summary>
    ''' Excel automation objects for the current workbook export: created in ExportExcel, filled row
    ''' by row in wrkLoad_DoWork, then saved, closed and released in tmrLoad_Tick.
    ''' </summary>
    Dim xlApp As Microsoft.Office.Interop.Excel.Application
    Dim xlWorkbook As Microsoft.Office.Interop.Excel.Workbook
    Dim xlWorksheet As Microsoft.Office.Interop.Excel.Worksheet

    ''' <summary>
    ''' Last sheet row written: 1 after the header, then raised before each data row, so data starts
    ''' on row 2.
    ''' </summary>
    Dim iRigaExcel As Integer = 0


    ''' <summary>
    ''' Name of the color section to load. CaricaColori replaces it with the second line of
    ''' colorSchema2.dll.
    ''' </summary>
    Dim ColorStyle As String = "White"


    ''' <summary>
    ''' Colors parsed from the selected schema section in CaricaColori. A label missing from that
    ''' section leaves its color at the default empty Color.
    ''' </summary>
    Dim CLR_BARSMENU_BACK As Color
    Dim CLR_MENU_COMMAND As Color
    Dim CLR_BARSMENU As Color
    Dim CLR_RQD_FORECOLOR As Color
    Dim CLR_WORKSPACE As Color

    ''' <summary>
    ''' Reads the settings file as plain text: the first line is skipped and the second chooses the
    ''' database, then the colors are loaded. StreamReader throws if the settings file is not there,
    ''' so the form needs it to load.
    ''' </summary>
    Private Sub fMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim sSettingsFile As String


        ' The trailing backslash added next lets file names be appended directly to this folder.
        sCommPath = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments)
        sCommPath &= "\Meldalin System Data\Mailing List Studio 4\"

        sSettingsFile = sCommPath & "pathDBase.dll"
        Dim objReader As StreamReader = New StreamReader(sSettingsFile)
        Dim sPath As String
        objReader.ReadLine()
        sPath = objReader.ReadLine
        ' XXX marks the default database in the shared folder; any other value is used as a full
        ' path.
        If sPath = "XXX" Then
            sPathDBase = sCommPath & "mls_data.mdb"
        Else
            sPathDBase = sPath
        End If
        objReader.Close()

        CaricaColori()


    End Sub

    ''' <summary>
    ''' Parses six hex digits stored in BBGGRR order, with an optional # or &amp;H prefix. For
    ''' example, &amp;H00FF80 becomes 00FF80, giving blue 00 = 0, green FF = 255 and red 80 = 128,
    ''' so the result is RGB(128, 255, 0).
    ''' </summary>
    Public Function ConvertToRbg(ByVal HexColor As String) As Color
        'A Color can be defined with values obtained from Red, Green, and Blue

        Dim RedValueStr As String
        Dim GreenValueStr As String
        Dim BlueValueStr As String

        Dim RedValue As Integer
        Dim GreenValue As Integer
        Dim BlueValue As Integer

        'Remove the Number Sign (#) and Header (&H) chars (if is the case)
        HexColor = Replace(HexColor, "#", "")
        HexColor = Replace(HexColor, "&H", "")
        'Value on (String) HexColor variable is like this: BBGGRR
        '
        'BB is blue
        'GG is green
        'RR is red

        'Extract from (String) HexColor the values of 2-chars for red, green, and blue
        RedValueStr = Val("&H" & Mid$(HexColor, 5, 2))
        ' As with red above, Val reads the &H pair as hex and the Double result is held as text
        ' until CInt. Mid$ counts from 1, so characters 1-2 are blue and 3-4 are green.
        GreenValueStr = Val("&H" & Mid$(HexColor, 3, 2))
        BlueValueStr = Val("&H" & Mid$(HexColor, 1, 2))

        'Convert the values from (String) to (Integer)
        RedValue = CInt(RedValueStr)
        GreenValue = CInt(GreenValueStr)
        BlueValue = CInt(BlueValueStr)

        'Return the Color based on the RGB values
        Return Color.FromArgb(RedValue, GreenValue, BlueValue)

    End Function


    ''' <summary>
    ''' A schema line is a label padded with dots to 30 characters, then the value. Everything from
    ''' index 30 on, trimmed, is the hex color passed to ConvertToRbg; callers check the line is
    ''' longer than 30 characters first.
    ''' </summary>
    Private Function ColoreDaRiga(ByVal strLine) As Color

        Dim sVal As String

        sVal = strLine.Substring(30).Trim
        Return ConvertToRbg(sVal)

    End Function

    ''' <summary>
    ''' Loads the color scheme in two steps: the style name from colorSchema2.dll, then the matching
    ''' section of colorSchema3.dll, both read as text. The five colors found are then applied to
    ''' the form, the title and bottom bars, and the Excel and Access options.
    ''' </summary>
    Private Sub CaricaColori()
        Dim mFName As String
        Dim objReader As StreamReader
        Dim line As String
        Dim gestFile As String
        Dim bStart As Boolean
        Dim sLabel As String

        'File Principale
        mFName = sCommPath & "colorSchema2.dll"
        gestFile = sCommPath & "colorSchema3.dll"

        ' Nome colore
        objReader = New StreamReader(mFName)
        ' Only the second line holds the style name; the first is skipped.
        objReader.ReadLine()
        ColorStyle = objReader.ReadLine()
        objReader.Close()


        ' Recupero colore
        objReader = New StreamReader(gestFile)
        bStart = False
        ' bStart is True while the loop is inside the [ColorStyle] section.
        Do While Not objReader.EndOfStream
            line = objReader.ReadLine()

            ' Any new header ends the current section. This test runs before the header match, so
            ' a header naming the same style again turns the flag back on, and a repeated section
            ' overwrites earlier values.
            If bStart And line.StartsWith("[") Then
                bStart = False
            End If

            ' The header must equal [ColorStyle] exactly, case and spacing included. With no
            ' match, every color stays at its default.
            If line = "[" & ColorStyle & "]" Then
                bStart = True
            End If


            If bStart Then
                ' Lines of 30 characters or fewer hold no value after the label and are skipped.
                If line.Length > 30 Then
                    sLabel = line.Substring(0, 30)
                    ' A label matches only with its exact dot padding plus the colon and space.
                    ' Continue Do skips the remaining tests once one label matches.
                    If sLabel = "CLR_WORKSPACE...............: " Then
                        CLR_WORKSPACE = ColoreDaRiga(line)
                        Continue Do
                    End If

                    If sLabel = "CLR_BARSMENU................: " Then
                        CLR_BARSMENU = ColoreDaRiga(line)
                        Continue Do
                    End If
                    If sLabel = "CLR_BARSMENU_BACK...........: " Then
                        CLR_BARSMENU_BACK = ColoreDaRiga(line)
                        Continue Do
                    End If
                    If sLabel = "CLR_MENU_COMMAND............: " Then
                        CLR_MENU_COMMAND = ColoreDaRiga(line)
                        Continue Do
                    End If
                    If sLabel = "CLR_RQD_FORECOLOR...........: " Then
                        CLR_RQD_FORECOLOR = ColoreDaRiga(line)
                        Continue Do
                    End If
                End If
            End If
        Loop
        objReader.Close()

        'carico il colore sulle gui
        Me.BackColor = CLR_BARSMENU_BACK
        Me.ForeColor = CLR_MENU_COMMAND

        ' The title and bottom bars use the bar color with the required-field color for text. The
        ' option buttons use the menu background and command colors.
        picTitle.BackColor = CLR_BARSMENU
        lblTitle.BackColor = CLR_BARSMENU
        lblTitle.ForeColor = CLR_RQD_FORECOLOR
        lblDescr.BackColor = CLR_BARSMENU
        lblDescr.ForeColor = CLR_RQD_FORECOLOR

        optExpExcelAll.BackColor = CLR_BARSMENU_BACK
        optExpExcelAll.ForeColor = CLR_MENU_COMMAND
        optExpExcelSel.BackColor = CLR_BARSMENU_BACK
        optExpExcelSel.ForeColor = CLR_MENU_COMMAND
        optExpAccessAll.BackColor = CLR_BARSMENU_BACK
        optExpAccessAll.ForeColor = CLR_MENU_COMMAND
        optExpAccessSel.BackColor = CLR_BARSMENU_BACK
        optExpAccessSel.ForeColor = CLR_MENU_COMMAND

        picBottom.BackColor = CLR_BARSMENU
        lblRecords.BackColor = CLR_BARSMENU
        lblRecords.ForeColor = CLR_RQD_FORECOLOR

    End Sub

    ''' <summary>
    ''' Enables or disables the six export options together, so the format cannot change while an
    ''' export runs.
    ''' </summary>
    Private Sub EnableAllComponent(Optional ByVal bVal As Boolean = True)

        optExpExcelAll.Enabled = bVal
        optExpExcelSel.Enabled = bVal
        optExpAccessAll.Enabled = bVal
        optExpAccessSel.Enabled = bVal
        optExpCsvAll.Enabled = bVal
        optExpCsvSel.Enabled = bVal

    End Sub


    ''' <summary>
    ''' The button caption holds the state. Export contacts means idle, and the click starts an
    ''' export for each checked option. Any other caption means an export is running, and the click
    ''' requests a stop.
    ''' </summary>
    Private Sub cmdExport_Click(sender As Object, e As EventArgs) Handles cmdExport.Click

        If cmdExport.Text = "Export contacts" Then
            ' A stopped worker may still be running until its next cancel check.
            If wrkLoad.IsBusy Or wrkDropTB.IsBusy Then Exit Sub

            cmdExport.Text = "Stop Export"
            EnableAllComponent(False)

            If optExpExcelAll.Checked Then
                ExportExcel(True)
            End If
            If optExpExcelSel.Checked Then
                ExportExcel(False)
            End If

            If optExpAccessAll.Checked Then
                ExportAccess(True)
            End If
            If optExpAccessSel.Checked Then
                ExportAccess(False)
            End If

            If optExpCsvAll.Checked Then
                ExportCsv(True)
            End If
            If optExpCsvSel.Checked Then
                ExportCsv(False)
            End If

        Else
            ' Stopping only sets STOPPED; the running export's timer sees it on its next tick. The
            ' options are re-enabled at once, while the busy check above refuses a new start until
            ' the worker has ended.
            cmdExport.Text = "Export contacts"
            STOPPED = True
            EnableAllComponent(True)

        End If

    End Sub

    ''' <summary>
    ''' Prepares an Excel export on the UI thread: asks for the destination, starts Excel with a new
    ''' workbook and writes the header row. The data rows are left to wrkLoad_DoWork, with tmrLoad
    ''' polling for the end.
    ''' </summary>
    Private Sub ExportExcel(ByVal bAllcontacts As Boolean)

        TipoFile = TipoElab.ExcelType

        ' Flags and progress are reset before the dialog, so FINISH or STOPPED left over from an
        ' earlier export does not end this one on the first tick.
        FINISH = False
        STOPPED = False
        ResetProgress()

        ' The default name is year-month-day from the current date with no zero padding, so
        ' single-digit months and days give one-digit parts.
        cdlSaveXls.FileName = Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & ".xlsx"
        ' Cancelling restores the idle caption and options. The timer is not started, so the flags
        ' set here remain until the next export resets them.
        If cdlSaveXls.ShowDialog <> DialogResult.OK Then
            cmdExport.Text = "Export contacts"
            STOPPED = True
            FINISH = True
            EnableAllComponent(True)
            Exit Sub
        End If

        sFileName = cdlSaveXls.FileName
        bGetAllcontacts = bAllcontacts

        'excel sheet
        xlApp = New Microsoft.Office.Interop.Excel.Application
        xlWorkbook = xlApp.Workbooks.Add
        Try
            ' The name of the first sheet depends on Excel's language, so the Italian, English and
            ' Spanish names are tried in turn, then the first sheet by position.
            xlWorksheet = xlWorkbook.Sheets("foglio1")
        Catch ex As Exception
            Try
                xlWorksheet = xlWorkbook.Sheets("sheet1")
            Catch ex1 As Exception
                Try
                    xlWorksheet = xlWorkbook.Sheets("hoja1")
                Catch ex2 As Exception
                    xlWorksheet = xlWorkbook.Sheets(1)
                End Try
            End Try
        End Try


        ' Row 1 holds the header. The 34 titles match the aliases in GetSelectMLS, in the same
        ' order.
        iRigaExcel = 1

        xlWorksheet.Cells(iRigaExcel, 1) = "GroupId"
        xlWorksheet.Cells(iRigaExcel, 2) = "GropuName"
        xlWorksheet.Cells(iRigaExcel, 3) = "ContactId"
        xlWorksheet.Cells(iRigaExcel, 4) = "Sel"
        xlWorksheet.Cells(iRigaExcel, 5) = "Email"
        xlWorksheet.Cells(iRigaExcel, 6) = "Company"
        xlWorksheet.Cells(iRigaExcel, 7) = "VAT"
        xlWorksheet.Cells(iRigaExcel, 8) = "Surname"
        xlWorksheet.Cells(iRigaExcel, 9) = "Name"
        xlWorksheet.Cells(iRigaExcel, 10) = "TaxCode"
        xlWorksheet.Cells(iRigaExcel, 11) = "Address"
        xlWorksheet.Cells(iRigaExcel, 12) = "ZipCode"
        xlWorksheet.Cells(iRigaExcel, 13) = "City"
        xlWorksheet.Cells(iRigaExcel, 14) = "Province"
        xlWorksheet.Cells(iRigaExcel, 15) = "Country"
        xlWorksheet.Cells(iRigaExcel, 16) = "Telephone"
        xlWorksheet.Cells(iRigaExcel, 17) = "Fax"
        xlWorksheet.Cells(iRigaExcel, 18) = "Mobile"
        xlWorksheet.Cells(iRigaExcel, 19) = "URL"
        xlWorksheet.Cells(iRigaExcel, 20) = "Field1"
        xlWorksheet.Cells(iRigaExcel, 21) = "Field2"
        xlWorksheet.Cells(iRigaExcel, 22) = "Field3"
        xlWorksheet.Cells(iRigaExcel, 23) = "Field4"
        xlWorksheet.Cells(iRigaExcel, 24) = "Field5"
        xlWorksheet.Cells(iRigaExcel, 25) = "Field6"
        xlWorksheet.Cells(iRigaExcel, 26) = "Field7"
        xlWorksheet.Cells(iRigaExcel, 27) = "Field8"
        xlWorksheet.Cells(iRigaExcel, 28) = "Field9"
        xlWorksheet.Cells(iRigaExcel, 29) = "Date1"
        xlWorksheet.Cells(iRigaExcel, 30) = "Date2"
        xlWorksheet.Cells(iRigaExcel, 31) = "Date3"
        xlWorksheet.Cells(iRigaExcel, 32) = "Time1"
        xlWorksheet.Cells(iRigaExcel, 33) = "Time2"
        xlWorksheet.Cells(iRigaExcel, 34) = "Time3"

        ' The worker must start after the header is written, because it continues from iRigaExcel.
        ' Enabling the timer first lets progress show from the first row.
        tmrLoad.Enabled = True
        wrkLoad.WorkerSupportsCancellation = True
        wrkLoad.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Sets up an Access export, which copies the source database instead of reading rows. After
    ''' the save dialog it starts the wrkDropTB and tmrDropTB pair instead of wrkLoad.
    ''' </summary>
    Private Sub ExportAccess(ByVal bAllcontacts As Boolean)

        'gestione grafica
        TipoFile = TipoElab.AccessType

        FINISH = False
        STOPPED = False
        ResetProgress()

        cdlSaveDb.FileName = Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & ".mdb"
        If cdlSaveDb.ShowDialog <> DialogResult.OK Then
            cmdExport.Text = "Export contacts"
            STOPPED = True
            FINISH = True
            EnableAllComponent(True)
            Exit Sub
        End If

        sFileName = cdlSaveDb.FileName
        bGetAllcontacts = bAllcontacts

        tmrDropTB.Enabled = True
        wrkDropTB.WorkerSupportsCancellation = True
        wrkDropTB.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Returns the bar to an empty 0-to-100 range; the workers report percentages in that range
    ''' through iProgCurr.
    ''' </summary>
    Private Sub ResetProgress()

        prgExport.Minimum = 0
        prgExport.Value = 0
        prgExport.Maximum = 100

    End Sub

    ''' <summary>
    ''' Same setup as ExportExcel, but without Excel. wrkLoad_DoWork gathers the rows as text in
    ''' sBody, and tmrLoad_Tick writes them to sFileName once the worker has ended.
    ''' </summary>
    Private Sub ExportCsv(ByVal bAllcontacts As Boolean)


        'gestione grafica
        TipoFile = TipoElab.CsvType

        FINISH = False
        STOPPED = False
        ResetProgress()

        cdlSaveCsv.FileName = Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & ".csv"
        If cdlSaveCsv.ShowDialog() <> DialogResult.OK Then
            cmdExport.Text = "Export contacts"
            STOPPED = True
            FINISH = True
            EnableAllComponent(True)
            Exit Sub
        End If

        sFileName = cdlSaveCsv.FileName
        bGetAllcontacts = bAllcontacts


        tmrLoad.Enabled = True
        wrkLoad.WorkerSupportsCancellation = True
        wrkLoad.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Builds the Jet SQL for the contact export: each contact joined to its group through id_grp.
    ''' Every column is aliased to the English name used by the reader, the sheet header and the CSV
    ''' header. The inner join leaves out contacts whose id_grp matches no group.
    ''' </summary>
    Private Function GetSelectMLS() As String

        Dim sSql As String

        sSql = ""
        sSql &= "select tb_gruppi.id as [GroupId]" & vbCrLf
        sSql &= ", tb_gruppi.nome AS [GropuName]" & vbCrLf
        sSql &= ", tb_destinatari.id as [ContactId]" & vbCrLf
        sSql &= ", tb_destinatari.sel as [Sel]" & vbCrLf
        sSql &= ", tb_destinatari.email as [Email]" & vbCrLf
        sSql &= ", tb_destinatari.rgs as [Company]" & vbCrLf
        sSql &= ", tb_destinatari.piva as [VAT]" & vbCrLf
        sSql &= ", tb_destinatari.cog as [Surname]" & vbCrLf
        sSql &= ", tb_destinatari.nom as [Name]" & vbCrLf
        sSql &= ", tb_destinatari.codfis as [TaxCode]" & vbCrLf
        sSql &= ", tb_destinatari.ind as [Address]" & vbCrLf
        sSql &= ", tb_destinatari.cap as [ZipCode]" & vbCrLf
        sSql &= ", tb_destinatari.loc as [City]" & vbCrLf
        sSql &= ", tb_destinatari.prov as [Province]" & vbCrLf
        sSql &= ", tb_destinatari.country as [Country]" & vbCrLf
        sSql &= ", tb_destinatari.tel as [Telephone]" & vbCrLf
        sSql &= ", tb_destinatari.fax as [Fax]" & vbCrLf
        sSql &= ", tb_destinatari.cell as [Mobile]" & vbCrLf
        sSql &= ", tb_destinatari.url as [URL]" & vbCrLf

        sSql &= ", tb_destinatari.campo1 as [Field1]" & vbCrLf
        sSql &= ", tb_destinatari.campo2 as [Field2]" & vbCrLf
        sSql &= ", tb_destinatari.campo3 as [Field3]" & vbCrLf
        sSql &= ", tb_destinatari.campo4 as [Field4]" & vbCrLf
        sSql &= ", tb_destinatari.campo5 as [Field5]" & vbCrLf
        sSql &= ", tb_destinatari.campo6 as [Field6]" & vbCrLf
        sSql &= ", tb_destinatari.campo7 as [Field7]" & vbCrLf
        sSql &= ", tb_destinatari.campo8 as [Field8]" & vbCrLf
        sSql &= ", tb_destinatari.campo9 as [Field9]" & vbCrLf

        sSql &= ", tb_destinatari.data1 as [Date1]" & vbCrLf
        sSql &= ", tb_destinatari.data2 as [Date2]" & vbCrLf
        sSql &= ", tb_destinatari.data3 as [Date3]" & vbCrLf
        sSql &= ", tb_destinatari.ora1 as [Time1]" & vbCrLf
        sSql &= ", tb_destinatari.ora2 as [Time2]" & vbCrLf
        sSql &= ", tb_destinatari.ora3 as [Time3]" & vbCrLf

        sSql &= "from tb_destinatari " & vbCrLf
        sSql &= "inner join tb_gruppi " & vbCrLf
        sSql &= "on tb_destinatari.id_grp = tb_gruppi.id" & vbCrLf

        ' For a selected-only export, rows whose sel is not True are filtered out here.
        ' bGetAllcontacts must be set before the worker calls this.
        If Not bGetAllcontacts Then sSql &= "where tb_destinatari.sel = True" & vbCrLf

        GetSelectMLS = sSql

    End Function



    ''' <summary>
    ''' Runs on a background thread for the Excel and CSV exports. It opens the database, counts the
    ''' rows, then reads them again, writing each one to the worksheet or appending it to sBody.
    ''' Along the way it raises iCurr and iProgCurr for tmrLoad_Tick. It ends by setting FINISH,
    ''' which the timer waits for before saving.
    ''' </summary>
    Private Sub wrkLoad_DoWork(sender As Object, e As DoWorkEventArgs) Handles wrkLoad.DoWork

        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        Dim sSql As String
        Dim sConn As String
        Dim dbConnection As OleDbConnection

        Dim totRecord As Integer
        Dim iPerc As Integer

        sSql = GetSelectMLS()

        'apro il data reader attivo
        sConn = "provider=Microsoft.Jet.OLEDB.4.0; Data Source = " & sPathDBase & "; Persist Security Info=False"
        ' Jet 4.0 is tried first and ACE 12.0 as a fallback, so the file opens with whichever
        ' provider works. If both fail, both messages are shown together.
        dbConnection = New OleDbConnection(sConn)
        Try
            dbConnection.Open()
        Catch ex As Exception
            Try
                sConn = "Provider=Microsoft.ACE.OLEDB.12.0; Data Source=" & sPathDBase & "; Persist Security Info=False;"
                dbConnection = New OleDbConnection(sConn)
                dbConnection.Open()
            Catch ex1 As Exception
                MsgBox(ex.Message & vbCrLf & vbCrLf & ex1.Message, MsgBoxStyle.Information, "Attention")
                ' Ends as a stop, with no rows left from an earlier export.
                sBody = ""
                STOPPED = True
                Exit Sub
            End Try

        End Try

        'la carico
        cmd = New OleDbCommand(sSql, dbConnection)
        ' The data reader moves forward only, so a first pass counts the rows and the same command
        ' runs again for the export. The count is the divisor of the percentage.
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            Do While rdr.Read()
                totRecord += 1
            Loop
        End If

        'raccolgo gli elementi per il listiner
        iCurr = 0
        ' sBody is cleared only when reading starts, so a failed open that returns earlier clears
        ' it separately.
        sBody = ""
        rdr.Close()
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            Do While rdr.Read()


                'elaboro
                If wrkLoad.CancellationPending Then
                    e.Cancel = True
                    Exit Do
                End If

                'gestione barra di avanzamento
                iCurr += 1
                ' Percentage of rows read, rounded by CInt. With 400 rows, row 3 gives 0.75, so 1;
                ' row 2 gives 0.5, which CInt rounds to even, giving 0. A zero is never stored,
                ' and totRecord is above 0 because this loop runs only when rows exist.
                iPerc = CInt(100 / totRecord * iCurr)
                If Not (prgExport.Value = iPerc) And iPerc <> 0 Then
                    iProgCurr = iPerc
                End If

                'gestione record
                Select Case TipoFile
                    ' CSV row: each field is in double quotes, fields are separated by semicolons,
                    ' and there is no separator after the last field. Text fields lose their own
                    ' double quotes so they cannot end the quoting early; DBNull text fields
                    ' become empty.
                    Case TipoElab.CsvType

                        Dim Line As String
                        Line = ""
                        Line &= """" & rdr("GroupId") & """;"
                        Line &= """" & rdr("GropuName").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("ContactId") & """;"
                        ' Sel is written as 1 or 0 instead of the boolean's text.
                        If rdr("Sel") = True Then
                            Line &= """" & "1" & """;"
                        Else
                            Line &= """" & "0" & """;"
                        End If
                        Line &= """" & rdr("Email").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Company").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("VAT").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Surname").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Name").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("TaxCode").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Address").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("ZipCode").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("City").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Province").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Country").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Telephone").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Fax").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Mobile").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("URL").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field1").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field2").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field3").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field4").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field5").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field6").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field7").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field8").ToString.Replace("""", "") & """;"
                        Line &= """" & rdr("Field9").ToString.Replace("""", "") & """;"

                        ' Dates, times and ids are concatenated as they come, so their text
                        ' follows the current culture's formatting.
                        Line &= """" & rdr("Date1") & """;"
                        Line &= """" & rdr("Date2") & """;"
                        Line &= """" & rdr("Date3") & """;"
                        Line &= """" & rdr("Time1") & """;"
                        Line &= """" & rdr("Time2") & """;"
                        Line &= """" & rdr("Time3") & """"

                        ' The whole file is held in memory and written in one go by tmrLoad_Tick.
                        sBody &= Line & vbCrLf

                    Case TipoElab.ExcelType

                        ' The row index is raised before the Try, so a row whose cells fail still
                        ' uses up its sheet row, and later rows keep their places.
                        iRigaExcel += 1
                        Try
                            xlWorksheet.Cells(iRigaExcel, 1) = rdr("GroupId")
                            xlWorksheet.Cells(iRigaExcel, 2) = rdr("GropuName").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 3) = rdr("ContactId")
                            If rdr("Sel") = True Then
                                xlWorksheet.Cells(iRigaExcel, 4) = "1"
                            Else
                                xlWorksheet.Cells(iRigaExcel, 4) = "0"
                            End If
                            xlWorksheet.Cells(iRigaExcel, 5) = rdr("Email").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 6) = rdr("Company").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 7) = rdr("VAT").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 8) = rdr("Surname").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 9) = rdr("Name").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 10) = rdr("TaxCode").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 11) = rdr("Address").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 12) = rdr("ZipCode").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 13) = rdr("City").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 14) = rdr("Province").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 15) = rdr("Country").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 16) = rdr("Telephone").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 17) = rdr("Fax").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 18) = rdr("Mobile").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 19) = rdr("URL").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 20) = rdr("Field1").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 21) = rdr("Field2").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 22) = rdr("Field3").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 23) = rdr("Field4").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 24) = rdr("Field5").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 25) = rdr("Field6").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 26) = rdr("Field7").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 27) = rdr("Field8").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 28) = rdr("Field9").ToString.Replace("""", "")
                            xlWorksheet.Cells(iRigaExcel, 29) = rdr("Date1")
                            xlWorksheet.Cells(iRigaExcel, 30) = rdr("Date2")
                            xlWorksheet.Cells(iRigaExcel, 31) = rdr("Date3")
                            xlWorksheet.Cells(iRigaExcel, 32) = rdr("Time1")
                            xlWorksheet.Cells(iRigaExcel, 33) = rdr("Time2")
                            xlWorksheet.Cells(iRigaExcel, 34) = rdr("Time3")
                        Catch ex As Exception

                        End Try
                End Select

            Loop

        End If
        dbConnection.Close()

        e.Cancel = True

        ' tmrLoad_Tick polls FINISH to learn that the rows are done.
        FINISH = True

    End Sub

    ''' <summary>
    ''' Runs on the UI thread while a wrkLoad export is active and copies the worker's counters to
    ''' the bar and label. Once FINISH or STOPPED is seen and the worker has ended, it writes the
    ''' output and returns the form to idle. While the worker is still busy it exits early, so the
    ''' same test repeats on the next tick.
    ''' </summary>
    Private Sub tmrLoad_Tick(sender As Object, e As EventArgs) Handles tmrLoad.Tick


        prgExport.Value = iProgCurr
        ' The format groups thousands with the culture's separator: 12345 shows as 12,345, and 0
        ' as 0.
        lblRecords.Text = "Exported: " & iCurr.ToString("###,###,###,###,##0")
        If FINISH Or STOPPED Then

            ' CancelAsync only sets CancellationPending. The worker stops at its next row check, and
            ' the output is written on a later tick, once the worker has ended.
            If wrkLoad.IsBusy AndAlso wrkLoad.WorkerSupportsCancellation Then wrkLoad.CancelAsync()
            If wrkLoad.IsBusy Then Exit Sub
            tmrLoad.Enabled = False
            ' The timer is disabled and the flags cleared before saving, so no later tick saves a
            ' second time.
            FINISH = False
            STOPPED = False

            Select Case TipoFile
                Case TipoElab.CsvType

                    Dim IntesBody As String
                    'inserisco l'header
                    IntesBody = ""
                    IntesBody &= """" & "GroupId" & """;"
                    IntesBody &= """" & "GropuName" & """;"
                    IntesBody &= """" & "ContactId" & """;"
                    IntesBody &= """" & "Sel" & """;"
                    IntesBody &= """" & "Email" & """;"
                    IntesBody &= """" & "Company" & """;"
                    IntesBody &= """" & "VAT" & """;"
                    IntesBody &= """" & "Surname" & """;"
                    IntesBody &= """" & "Name" & """;"
                    IntesBody &= """" & "TaxCode" & """;"
                    IntesBody &= """" & "Address" & """;"
                    IntesBody &= """" & "ZipCode" & """;"
                    IntesBody &= """" & "City" & """;"
                    IntesBody &= """" & "Province" & """;"
                    IntesBody &= """" & "Country" & """;"
                    IntesBody &= """" & "Telephone" & """;"

                    IntesBody &= """" & "Fax" & """;"
                    IntesBody &= """" & "Mobile" & """;"
                    IntesBody &= """" & "URL" & """;"

                    IntesBody &= """" & "Field1" & """;"
                    IntesBody &= """" & "Field2" & """;"
                    IntesBody &= """" & "Field3" & """;"
                    IntesBody &= """" & "Field4" & """;"
                    IntesBody &= """" & "Field5" & """;"
                    IntesBody &= """" & "Field6" & """;"
                    IntesBody &= """" & "Field7" & """;"
                    IntesBody &= """" & "Field8" & """;"
                    IntesBody &= """" & "Field9" & """;"

                    IntesBody &= """" & "Date1" & """;"
                    IntesBody &= """" & "Date2" & """;"
                    IntesBody &= """" & "Date3" & """;"
                    IntesBody &= """" & "Time1" & """;"
                    IntesBody &= """" & "Time2" & """;"
                    IntesBody &= """" & "Time3" & """"

                    IntesBody &= vbCrLf

                    ' The header line goes first. sBody holds only the rows read before the end,
                    ' so a stopped export writes those rows, and a failed open writes just the
                    ' header. False overwrites any existing file.
                    My.Computer.FileSystem.WriteAllText(sFileName, IntesBody & sBody, False)

                Case TipoElab.ExcelType

                    'excel: salvataggio
                    xlWorksheet.SaveAs(sFileName)
                    xlWorkbook.Close()
                    xlApp.Quit()
                    xlApp = Nothing
                    xlWorkbook = Nothing
                    xlWorksheet = Nothing

            End Select

            cmdExport.Text = "Export contacts"
            EnableAllComponent(True)
            ResetProgress()


        End If
    End Sub

    ''' <summary>
    ''' Draws a 4-pixel line in the workspace color along the bottom edge of the title bar. The pen
    ''' is disposed after each paint.
    ''' </summary>
    Private Sub picTitle_Paint(sender As Object, e As PaintEventArgs) Handles picTitle.Paint
        Dim pn As Pen = New Pen(CLR_WORKSPACE, 4)
        e.Graphics.DrawLine(pn, 0, (picTitle.Height - 1), picTitle.Width, (picTitle.Height - 1))
        pn.Dispose()

    End Sub

    ''' <summary>
    ''' Same separator as the title bar, drawn along the top edge of the bottom bar.
    ''' </summary>
    Private Sub picBottom_Paint(sender As Object, e As PaintEventArgs) Handles picBottom.Paint
        Dim pn As Pen = New Pen(CLR_WORKSPACE, 4)
        e.Graphics.DrawLine(pn, 0, 1, picBottom.Width, 1)
        pn.Dispose()

    End Sub

    ''' <summary>
    ''' Polls the Access export: copies iProgCurr to the bar, and when FINISH or STOPPED is set it
    ''' stops itself and restores the idle state. Unlike tmrLoad_Tick, it does not wait for the
    ''' worker to end. Nothing is saved here, because wrkDropTB_DoWork writes the destination file
    ''' itself.
    ''' </summary>
    Private Sub tmrDropTB_Tick(sender As Object, e As EventArgs) Handles tmrDropTB.Tick

        prgExport.Value = iProgCurr
        lblRecords.Text = "Exporting..."
        If FINISH Or STOPPED Then

            If wrkDropTB.IsBusy AndAlso wrkDropTB.WorkerSupportsCancellation Then wrkDropTB.CancelAsync()
            tmrDropTB.Enabled = False
            FINISH = False
            STOPPED = False

            cmdExport.Text = "Export contacts"
            EnableAllComponent(True)
            ResetProgress()
        End If
    End Sub

    ''' <summary>
    ''' Builds the Access export by copying the source database over the chosen file and editing the
    ''' copy. Four tables are dropped and, for a selected-only export, unselected contacts are
    ''' deleted; other tables in the copy are not touched here. iProgCurr steps from 10 to 100
    ''' between stages for tmrDropTB_Tick.
    ''' </summary>
    Private Sub wrkDropTB_DoWork(sender As Object, e As DoWorkEventArgs) Handles wrkDropTB.DoWork


        Dim sConn As String
        Dim dbConnection As OleDbConnection
        Dim sSql As String

        'copio il file modello nel file di destinazione
        My.Computer.FileSystem.CopyFile(sPathDBase, sFileName, True)
        iProgCurr = 10

        ' Opens the copy, not the source, with the same Jet-then-ACE fallback as wrkLoad_DoWork.
        sConn = "provider=Microsoft.Jet.OLEDB.4.0; Data Source = " & sFileName & "; Persist Security Info=False"
        dbConnection = New OleDbConnection(sConn)
        Try
            dbConnection.Open()
        Catch ex As Exception
            Try
                sConn = "Provider=Microsoft.ACE.OLEDB.12.0; Data Source=" & sFileName & "; Persist Security Info=False;"
                dbConnection = New OleDbConnection(sConn)
                dbConnection.Open()
            Catch ex1 As Exception
                MsgBox(ex.Message & vbCrLf & vbCrLf & ex1.Message, MsgBoxStyle.Information, "Attention")
                STOPPED = True
                Exit Sub
            End Try

        End Try
        iProgCurr = 20


        'svuoto le tabelle
        iProgCurr = 30
        sSql = "drop table [tb_utenti]"
        Dim command1 As OleDbCommand = New OleDbCommand(sSql, dbConnection)
        command1.ExecuteNonQuery()
        iProgCurr = 40
        sSql = "drop table [tb_subscribe]"
        Dim command2 As OleDbCommand = New OleDbCommand(sSql, dbConnection)
        command2.ExecuteNonQuery()
        iProgCurr = 50
        sSql = "drop table [tb_categorie]"
        Dim command3 As OleDbCommand = New OleDbCommand(sSql, dbConnection)
        command3.ExecuteNonQuery()
        iProgCurr = 60
        sSql = "drop table [tb_cat_dest]"
        Dim command4 As OleDbCommand = New OleDbCommand(sSql, dbConnection)
        command4.ExecuteNonQuery()
        iProgCurr = 70

        'in base al tipo di estrazione elimino i record
        If Not bGetAllcontacts Then
            sSql = ""
            sSql &= "delete" & vbCrLf
            sSql &= "from tb_destinatari " & vbCrLf
            sSql &= "where tb_destinatari.sel = false" & vbCrLf
            Dim command5 As OleDbCommand = New OleDbCommand(sSql, dbConnection)
            command5.ExecuteNonQuery()
        End If

        dbConnection.Close()
        dbConnection = Nothing

        iProgCurr = 80


        iProgCurr = 90

        e.Cancel = True
        ' FINISH lets tmrDropTB_Tick restore the form on its next tick.
        FINISH = True
        iProgCurr = 100

    End Sub

    Private Sub picTitle_Click(sender As Object, e As EventArgs) Handles picTitle.Click

    End Sub

    Private Sub picBottom_Click(sender As Object, e As EventArgs) Handles picBottom.Click

    End Sub
End Class
