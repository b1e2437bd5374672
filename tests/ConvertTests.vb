''' <summary>
''' Runs the conversion form through the Open and Convert helpers against a fresh destination. The
''' tests check the instrument codes and names stored in SQL, the text log written to the chosen log
''' folder, and the form's state after a failed run.
''' </summary>
Public Class ConvertTests

    <Fact>
    Public Sub ConvertButtonConvertsInstrumentsWithTheirNamesMadeUnique()
        Dim form = Open()
        Dim database = Convert(DataFolder("instruments"), form.chkInst)

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        Dim rows = Query(database, "SELECT Code, Name FROM Instruments WHERE Code IN ('WD', 'MTG', 'REL', 'QCD', 'DEATHCERT') ORDER BY Code")
        ' The query orders by Code, so the expected pairs are listed in that order and compared
        ' element by element.
        Assert.Equal({"DEATHCERT=DEATH CERTIFICATE - VITAL", "MTG=Mortgage", "QCD=(QCD)", "REL=Mortgage-REL", "WD=Warranty Deed"},
                     rows.Rows.Cast(Of DataRow).Select(Function(r) r("Code") & "=" & r("Name")))
        Assert.Contains("Converting instruments...", IO.File.ReadAllText(IO.Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))
    End Sub

    <Fact>
    Public Sub AConvertThatFailsLeavesTheFormUsableAndTheTextLogWritten()
        Dim form = Open()
        ' The source folder holds no instruments file, so the Instruments section throws.
        Assert.ThrowsAny(Of Exception)(Function() Convert(DataFolder("vitals"), form.chkInst))
        ' A failing section and a missing log folder must both leave the button enabled and the
        ' cursor reset, so the form can be used again.
        Assert.True(form.btnConvert.Enabled)
        Assert.Equal(Windows.Forms.Cursors.Default, form.Cursor)
        Assert.Contains("Converting instruments...", IO.File.ReadAllText(IO.Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))

        ' A log folder that isn't there fails as the text log is opened.
        form.txtLogFolder.Text = IO.Path.Combine(Destination.NewFolder(), "missing")
        Assert.ThrowsAny(Of Exception)(Sub() form.btnConvert.PerformClick())
        Assert.True(form.btnConvert.Enabled)
        Assert.Equal(Windows.Forms.Cursors.Default, form.Cursor)
    End Sub

End Class
