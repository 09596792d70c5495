Imports System.Data.OleDb
Imports ClosedXML.Excel

''' <summary>
''' The stand-in database holds contacts 1 to 5. Contacts 1, 3 and 5 are selected, and contact 5's
''' group is missing, so the exports that join the groups leave it out.
''' </summary>
Public Class ExportTests

    <Fact>
    Sub AllContactsToCsvStripsQuotesAndWritesSelAsOneOrZero()
        ' Five lines are the header plus contacts 1 to 4: contact 5 has no group row, so the join
        ' drops it.
        Using form = ShowMain()
            Dim lines = File.ReadAllLines(Export(form, form.optExpCsvAll, form.cdlSaveCsv))
            Assert.Equal(5, lines.Length)
            Assert.StartsWith("""GroupId"";""GropuName"";""ContactId"";""Sel"";", lines(0))
            ' Contact 1 is selected, so its Sel field is written as 1; contact 2 below is not, so
            ' it gets 0.
            Assert.StartsWith("""1"";""Customers"";""1"";""1"";""mario.rossi@example.com"";""Rossi Il Forno srl"";", lines(1))
            Assert.StartsWith("""1"";""Customers"";""2"";""0"";", lines(2))
            ' The button caption is back to its idle text, which shows that the export finished
            ' and the form reset.
            Assert.Equal("Export contacts", form.cmdExport.Text)
        End Using
    End Sub

    <Fact>
    Sub SelectedContactsToCsvKeepsOnlyTheSelection()
        Using form = ShowMain()
            Dim lines = File.ReadAllLines(Export(form, form.optExpCsvSel, form.cdlSaveCsv))
            ' Skip(1) drops the header, and field 2 is ContactId; of the selected contacts 1, 3
            ' and 5, only 1 and 3 survive the group join.
            Assert.Equal({"1", "3"}, lines.Skip(1).Select(Function(l) l.Split(";"c)(2).Trim(""""c)))
        End Using
    End Sub

    <Fact>
    Sub AllContactsToAccessCopiesTheDatabaseWithoutTheFourTables()
        Using form = ShowMain()
            Dim copy = Export(form, form.optExpAccessAll, form.cdlSaveDb)
            ' The copy is an SQLite file, so sqlite_master lists the tables it still holds; only
            ' these two remain.
            Assert.Equal({"tb_destinatari", "tb_gruppi"}, Query(copy, "select name as v from sqlite_master where type = 'table' order by name"))
            ' This export copies the contact rows instead of joining the groups, so contact 5
            ' stays.
            Assert.Equal({"1", "2", "3", "4", "5"}, Query(copy, "select id as v from tb_destinatari order by id"))
        End Using
    End Sub

    <Fact>
    Sub SelectedContactsToAccessDeletesTheOthersFromTheCopy()
        Using form = ShowMain()
            Dim copy = Export(form, form.optExpAccessSel, form.cdlSaveDb)
            ' The unselected contacts 2 and 4 are deleted; 5 stays because no group join is
            ' involved.
            Assert.Equal({"1", "3", "5"}, Query(copy, "select id as v from tb_destinatari order by id"))
        End Using
    End Sub

    <Fact>
    Sub AllContactsToExcelWritesTheHeaderAndTypedRows()
        Using form = ShowMain()
            Using book As New XLWorkbook(Export(form, form.optExpExcelAll, form.cdlSaveXls))
                ' Workbook's constructor gives the new book a single sheet named Sheet1, so the
                ' export writes there.
                Dim sheet = book.Worksheet("Sheet1")
                Assert.Equal("GroupId", sheet.Cell(1, 1).GetString)
                Assert.Equal("GropuName", sheet.Cell(1, 2).GetString)
                ' The header runs across 34 columns and ends in Time3.
                Assert.Equal("Time3", sheet.Cell(1, 34).GetString)
                ' The header is in row 1, followed by contacts 1 to 4.
                Assert.Equal(5, sheet.LastRowUsed.RowNumber)
                ' The Cells setter keeps non-string values as they are, so ContactId lands as a
                ' number rather than text.
                Assert.Equal(XLDataType.Number, sheet.Cell(2, 3).DataType)
                Assert.Equal("1", sheet.Cell(2, 4).GetString)
                Assert.Equal("Rossi Il Forno srl", sheet.Cell(2, 6).GetString)
                ' A DateTime read from the database stays a date in the cell.
                Assert.Equal(New Date(2024, 3, 1), sheet.Cell(2, 29).GetDateTime)
                ' The Cells setter skips a DBNull value, which leaves the cell empty.
                Assert.True(sheet.Cell(2, 30).IsEmpty)
            End Using
        End Using
    End Sub

    <Fact>
    Sub SelectedContactsToExcelKeepsOnlyTheSelection()
        Using form = ShowMain()
            Using book As New XLWorkbook(Export(form, form.optExpExcelSel, form.cdlSaveXls))
                Dim sheet = book.Worksheet(1)
                ' The header plus contacts 1 and 3 makes row 3 the last one used.
                Assert.Equal(3, sheet.LastRowUsed.RowNumber)
                Assert.Equal("3", sheet.Cell(3, 3).GetString)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A lock on the database holds the worker in its query, so Stop comes while it still runs.
    ''' </summary>
    <Fact>
    Sub StopDuringAnExportWaitsForTheWorkerAndReturnsTheFormToIdle()
        Using form = ShowMain()
            ' A second connection to the same database file the form reads; its path comes from
            ' the private sPathDBase field.
            Dim lock As New OleDbConnection("Data Source=" & Field("sPathDBase").GetValue(form))
            lock.Open()
            ' An exclusive transaction locks the file, so the worker's query waits until the
            ' rollback in the timer below.
            Call New OleDbCommand("begin exclusive", lock).ExecuteNonQuery()
            Dim restartError As Exception = Nothing
            ' It fires after Export has already clicked Stop, while the stopped worker is still
            ' blocked on the lock.
            Dim restart As New Timer With {.Interval = 1500}
            AddHandler restart.Tick, Sub()
                                         restart.Stop()
                                         ' Export again while the stopped worker still waits.
                                         form.optExpExcelAll.Checked = True
                                         form.cdlSaveXls.InitialDirectory = form.cdlSaveCsv.InitialDirectory
                                         Try
                                             ' Clicking Export again while the worker still runs
                                             ' must not raise InvalidOperationException; one
                                             ' caught here fails the Assert.Null below.
                                             ClickExport(form)
                                         Catch ex As InvalidOperationException
                                             restartError = ex
                                         End Try
                                         ' Releasing the lock lets the blocked worker finish, so
                                         ' the timers that Export waits on can go idle.
                                         Call New OleDbCommand("rollback", lock).ExecuteNonQuery()
                                     End Sub
            Dim file As String
            Try
                restart.Start()
                ' thenStop clicks Export a second time, which stops the export it has just
                ' started.
                file = Export(form, form.optExpCsvAll, form.cdlSaveCsv, thenStop:=True)
            Finally
                restart.Dispose()
                ' Closing in Finally releases the connection even when Export throws.
                lock.Close()
            End Try
            Assert.Null(restartError)
            Assert.False(form.wrkLoad.IsBusy)
            ' The file holds a single line, so no contact row was written after the stop.
            Assert.Equal(1, IO.File.ReadAllLines(file).Length)
            Assert.Equal("Export contacts", form.cmdExport.Text)
            ' The option buttons are enabled again and the progress bar below is back at zero, as
            ' on the idle form.
            Assert.True(form.optExpExcelAll.Enabled)
            Assert.Equal(0, form.prgExport.Value)
        End Using
    End Sub

    ''' <summary>
    ''' The column v of each row that the query returns.
    ''' </summary>
    Private Function Query(file As String, sql As String) As String()
        ' Opens the exported file through the same OleDb classes the form uses, and Open fails if
        ' the export never created it.
        Dim connection As New OleDbConnection("Data Source=" & file)
        connection.Open()
        Dim reader = New OleDbCommand(sql, connection).ExecuteReader
        Dim values As New List(Of String)
        Do While reader.Read()
            ' Each query aliases its column as v, and ToString turns numeric ids into text such as
            ' "1".
            values.Add(reader("v").ToString)
        Loop
        connection.Close()
        Return values.ToArray
    End Function

End Class
