''' <summary>
''' Checks the colours fMain applies when it loads. The style named in colorSchema2 picks a section
''' of colorSchema3, and that section's hex values are read in blue, green, red order. They are then
''' set on the form, the title and bottom bars and the option buttons.
''' </summary>
Public Class StartTests

    <Fact>
    Sub LoadShowsTheChosenStyleOnTheFormTitleAndBottomBar()
        Using form = ShowMain()
            ' The stand-in colorSchema2 chooses Blue, whose BBGGRR values colorSchema3 lists first.
            Assert.Equal(Color.FromArgb(&HE1, &HEB, &HF5).ToArgb, form.BackColor.ToArgb)
            Assert.Equal(Color.FromArgb(&H14, &H1E, &H3C).ToArgb, form.optExpExcelAll.ForeColor.ToArgb)
            Assert.Equal(Color.FromArgb(&H20, &H50, &H8C).ToArgb, form.picTitle.BackColor.ToArgb)
            Assert.Equal(Color.White.ToArgb, form.lblTitle.ForeColor.ToArgb)
            Assert.Equal(Color.FromArgb(&H20, &H50, &H8C).ToArgb, form.picBottom.BackColor.ToArgb)
            Assert.Equal("Export contacts", form.cmdExport.Text)
        End Using
    End Sub

    <Fact>
    Sub ColourIsReadAsBlueGreenRed()
        Using form As New fMain
            ' Read as BBGGRR, #FF8000 gives blue FF, green 80 and red 00, which is Color(0, 128,
            ' 255).
            Assert.Equal(Color.FromArgb(0, 128, 255).ToArgb, form.ConvertToRbg("#FF8000").ToArgb)
        End Using
    End Sub

    <Fact>
    Sub OnlyTheChosenSectionIsReadAndColoursItLeavesOutKeepTheirValue()
        ' A fresh folder holds its own colour files, and sCommPath is pointed at it below.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName & Path.DirectorySeparatorChar
        File.WriteAllLines(folder & "colorSchema2.dll", {"style", "Second"})
        File.WriteAllLines(folder & "colorSchema3.dll", {
            "[First]",
            "CLR_WORKSPACE...............: 111111",
            "CLR_BARSMENU_BACK...........: 111111",
            "",
            "[Second]",
            "CLR_BARSMENU_BACK...........: 0000FF",
            "",
            "CLR_BARSMENU................: 00FF00",
            "[Third]",
            "CLR_WORKSPACE...............: 333333",
            "CLR_BARSMENU_BACK...........: 333333",
            "CLR_BARSMENU................: 333333"})
        Using form As New fMain
            Field("sCommPath").SetValue(form, folder)
            Field("CLR_WORKSPACE").SetValue(form, Color.Orange)
            ' CaricaColori is private, so it is invoked by reflection once the folder and a known
            ' CLR_WORKSPACE are set.
            GetType(fMain).GetMethod("CaricaColori", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, Nothing)
            ' Read as BBGGRR, 0000FF is pure red, so the form takes Second's value and neither
            ' First's nor Third's.
            Assert.Equal(Color.Red.ToArgb, form.BackColor.ToArgb)
            ' Lime comes from the CLR_BARSMENU line after the blank line, so a blank line does not
            ' end a section.
            Assert.Equal(Color.Lime.ToArgb, form.picTitle.BackColor.ToArgb)
            ' Second has no CLR_WORKSPACE line, so the Orange set beforehand is kept.
            Assert.Equal(Color.Orange, Field("CLR_WORKSPACE").GetValue(form))
        End Using
    End Sub

End Class
