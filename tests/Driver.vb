Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives fMain as a user does, on the stand-in data that stubs/host/lay.sh lays.
''' </summary>
Module Driver

    ''' <summary>
    ''' Shows a new fMain, which reads the host program's data folder in its Load handler.
    ''' </summary>
    Function ShowMain() As fMain
        Dim form As New fMain
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Picks the option, clicks Export, saves under the dialog's own file name in a new folder,
    ''' then lets the timers run until the form is idle. Returns the file saved.
    ''' </summary>
    Function Export(form As fMain, opt As RadioButton, dialog As SaveFileDialog, Optional thenStop As Boolean = False) As String
        dialog.InitialDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        opt.Checked = True
        ClickExport(form)
        If thenStop Then form.cmdExport.PerformClick()
        Dim deadline = Date.Now.AddSeconds(30)
        Do While (form.tmrLoad.Enabled Or form.tmrDropTB.Enabled) And Date.Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return dialog.FileName
    End Function

    ''' <summary>
    ''' Clicks Export and saves under the file name that the save dialog offers, if one opens.
    ''' </summary>
    Sub ClickExport(form As fMain)
        Dim accept As New Timer With {.Interval = 200}
        AddHandler accept.Tick, Sub()
                                    For Each open As Form In Application.OpenForms
                                        If open IsNot form AndAlso open.AcceptButton IsNot Nothing Then
                                            accept.Stop()
                                            open.AcceptButton.PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        accept.Start()
        Try
            form.cmdExport.PerformClick()
        Finally
            accept.Dispose()
        End Try
    End Sub

    Function Field(name As String) As FieldInfo
        Return GetType(fMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

End Module
