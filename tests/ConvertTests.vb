Public Class ConvertTests

    <Fact>
    Public Sub ConvertButtonConvertsInstrumentsWithTheirNamesMadeUnique()
        Dim form = Open()
        Dim database = Convert(DataFolder("instruments"), form.chkInst)

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        Dim rows = Query(database, "SELECT Code, Name FROM Instruments WHERE Code IN ('WD', 'MTG', 'REL', 'QCD', 'DEATHCERT') ORDER BY Code")
        Assert.Equal({"DEATHCERT=DEATH CERTIFICATE - VITAL", "MTG=Mortgage", "QCD=(QCD)", "REL=Mortgage-REL", "WD=Warranty Deed"},
                     rows.Rows.Cast(Of DataRow).Select(Function(r) r("Code") & "=" & r("Name")))
        Assert.Contains("Converting instruments...", IO.File.ReadAllText(IO.Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))
    End Sub

End Class
