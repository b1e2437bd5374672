' Runs whole conversion sections through the main form against the tests/data/vitals source, then
' checks the destination rows, the ConversionLog table and the ConversionLog.txt text log. Tests
' that change the shared modMain fields set them before converting and restore them in a Finally
' block, so later tests do not inherit the mapping. ConvertVitals sets up a new database, an image
' destination and a log folder, ticks one section and clicks Convert. Rows turns a result into one
' string per row so whole results can be compared as arrays.
Imports System.Windows.Forms

''' <summary>
''' The lookup sections (City/Subdivisions, Customers) and the vital-record sections (Births and
''' Deaths, Births, Deaths) through the Convert button, on the files of tests/data/vitals and the
''' images under its images folder (the destination image folder the vital sections read from).
''' </summary>
Public Class VitalsTests

    <Fact>
    Public Sub SubdivisionsAndCustomersFromTheConfiguredTablesBecomeLookupRows()
        Dim form = Open()
        ' These modMain fields name the source table and columns that the Subdivisions section
        ' reads. They are shared, so the Finally block blanks them again.
        modMain.subdivisionsTable = "[SUBDIV.txt]" : modMain.subdivNameField = "SubName" : modMain.subdivCodeField = "SubCode"
        modMain.customersTable = "[CUSTOMERS.txt]"
        Dim database As String
        Try
            database = Convert(DataFolder("vitals"), form.chkSubdiv, form.chkCust)
        Finally
            modMain.subdivisionsTable = "" : modMain.subdivNameField = "" : modMain.subdivCodeField = ""
            modMain.customersTable = ""
        End Try

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        ' The second name keeps a trailing space after being cut to the column's length, which is
        ' what the "Truncating Subdivision Name" log row records.
        Assert.Equal({"OAK HILLS ADDITION|OAKH|0", "RIVERSIDE ESTATES PHASE TWO AND THE LANDS NORTH OF THE OLD MILL CREEK |RIVERSIDE2|0"},
                     Rows(database, "SELECT SubdivisionName, SubCode, CityID FROM Subdivisions ORDER BY SubdivisionID"))
        ' A blank CreditCustomer is no Boolean: that customer is logged and skipped. Each debit flag is stored as read.
        Assert.Equal({"ACME TITLE CO|100 MAIN ST|SUITE 2|SPRINGFIELD|IL|62701|217-555-0100|title@acme.test|JANE DOE|True|False|AC01",
                      "CITY CLERK|1 CITY HALL||SPRINGFIELD|IL|62701||||False|True|CC03"},
                     Rows(database, "SELECT Name, Address1, Address2, City, State, Zip, Phone, EMail, Contact, Credit, Debit, ExternalID FROM Customers ORDER BY CustomerID"))
        ' The Lookups and Conversion sections are excluded so that only the per-record messages of
        ' these two sections are compared.
        Assert.Equal({"Subdivisions|Truncating Subdivision Name", "Subdivisions|Truncating Subdivision Code",
                      "Customers|Exception occurred processing customer record for BOB SMITH"},
                     Rows(database, "SELECT ConversionSection, Comment FROM ConversionLog WHERE ConversionSection <> 'Lookups' AND ConversionSection <> 'Conversion' ORDER BY LogId"))
    End Sub

    <Fact>
    Public Sub BirthsAndDeathsBecomeDocumentsWithTheirVitalRecords()
        Dim form = Open()
        Dim resources As String = Nothing
        ' resources comes back as the folder where the converted images are written.
        Dim database = ConvertVitals(form.chkBirthDeath, resources)

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        ' 5003's record date is the 1800-01-01 fallback for its blank filing date. 5001's JR was
        ' split off its name; the text log below reports both of these.
        Assert.Equal({"5001|1950-03-14|BIRTH|BIRTH CERTIFICATE|12|7|BIRTH|Birth|SMITH|JOHN|PAUL|JR|1950-03-14|",
                      "5002|1988-11-02|DEATH|DEATH CERTIFICATE - VITAL||||Death|DOE|MARY||||1988-11-02",
                      "5003|1800-01-01|BIRTH|BIRTH CERTIFICATE|3||BIRTH|Birth|ROE|ANN||||"},
                     Rows(database, VitalRowsSql & "b.Suffix, b.BirthDate, b.DeathDate FROM " & VitalJoins & " ORDER BY d.DocNumber"))
        ' The row without a document number is logged and the run goes on.
        Assert.Equal({"|Exception occurred creating Birth/Death record"}, Rows(database, "SELECT DocNumber, Comment FROM ConversionLog WHERE Type = 'Exception'"))
        ' The text log is written into the folder that ConvertVitals put in txtLogFolder.
        Dim text = IO.File.ReadAllText(IO.Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt"))
        Assert.Contains("Doc#: 5001 Converted Suffix from name: SMITH, JOHN PAUL JR", text)
        Assert.Contains("Doc#: 5003 Blank Filing Date using: ", text)
    End Sub

    <Fact>
    Public Sub BirthsBecomeDocumentsWithTheirVitalRecordsAndImages()
        Dim form = Open()
        Dim resources As String = Nothing
        Dim database = ConvertVitals(form.chkBirth, resources)

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        ' Pages matches each document's image count: 1001 has two images and 1002 has none.
        Assert.Equal({"1001|2001-01-05|Birth|BIRTH CERTIFICATE|V2|14|B1|Birth|GREEN|ALICE|MAE|TOM GREEN|SUE GREEN|F|2000-12-31|SPRINGFIELD|SANGAMON|R77|2",
                      "1002|2001-02-06|Birth|BIRTH CERTIFICATE||||Birth|BROWN|ED||||M|||||0"},
                     Rows(database, VitalRowsSql & "b.FatherName, b.MotherName, b.Gender, b.BirthDate, b.City, b.County, d.FileNumber, d.Pages FROM " & VitalJoins & " ORDER BY d.DocNumber"))
        Assert.Contains("CERT #: C123", Rows(database, "SELECT Notes FROM Documents WHERE DocNumber = '1001'")(0))
        ' Each file name is the document number plus a four-digit page number. The path is the
        ' section, then the year, the month abbreviation and the day of 2001-01-05.
        Assert.Equal({"1|1001_0001.tif|BIRTH\2001\Jan\05", "2|1001_0002.tif|BIRTH\2001\Jan\05"},
                     Rows(database, "SELECT PageNumber, FileName, RelativePath FROM Images ORDER BY PageNumber"))
        ' The image must have been copied into the resources folder, not just recorded in the
        ' database.
        Assert.True(IO.File.Exists(IO.Path.Combine(resources, "Images", "BIRTH", "2001", "Jan", "05", "1001_0002.tif")))
        ' 1001's mother's name holds a line break, stored as a space; 1002 has no date of birth; the row
        ' without a document number is logged and the run goes on.
        Assert.Equal({"1001|Invalid Entry|Characters that cannot be stored were removed", "1002|Invalid Date|BirthDate is prior to 1/1/1753 and will not be set",
                      "|Exception|Exception occurred creating birth record"},
                     Rows(database, "SELECT DocNumber, Type, CASE WHEN Type = 'Exception' THEN Comment ELSE Exception END FROM ConversionLog WHERE ConversionSection = 'Birth' AND Type NOT LIKE '%Section' ORDER BY LogId"))
    End Sub

    <Fact>
    Public Sub DeathsBecomeDocumentsWithTheirVitalRecordsAndImages()
        Dim form = Open()
        Dim resources As String = Nothing
        Dim database = ConvertVitals(form.chkDeath, resources)

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        Assert.Equal({"2001|2002-03-10|Death|DEATH CERTIFICATE - VITAL|DV3|9|DB1|Death|WHITE|HAROLD|J|123-45-6789|1920-05-01|2002-03-01|SPRINGFIELD|HOME|OAK LAWN|B-12|SON|D55"},
                     Rows(database, VitalRowsSql & "b.SSN, b.BirthDate, b.DeathDate, b.City, b.PlaceOfDeath, b.Cemetery, b.Plot, b.Informant, d.FileNumber FROM " & VitalJoins))
        ' The age appears only inside the document's Notes, so the assert looks for it there.
        Assert.Contains("Age Years: 81 Months: 4", Rows(database, "SELECT Notes FROM Documents")(0))
        ' ImageKey is blank, so the image is found by ImageKey2.
        Assert.Equal({"1|2001_0001.tif|DEATH\2002\Mar\10"}, Rows(database, "SELECT PageNumber, FileName, RelativePath FROM Images"))
        Assert.True(IO.File.Exists(IO.Path.Combine(resources, "Images", "DEATH", "2002", "Mar", "10", "2001_0001.tif")))
    End Sub

    <Fact>
    Public Sub DeathsThroughTheTextFileMappingKeepTheirRecordDate()
        Dim form = Open()
        ' Reflection captures every String field of modMain whose name starts with "death", so the
        ' mapping that setODBCDeathVariables sets can be undone afterwards.
        Dim fields = GetType(BrilaLio.modMain).GetFields().Where(Function(f) f.Name.StartsWith("death") AndAlso f.FieldType Is GetType(String)).ToArray()
        Dim saved = fields.Select(Function(f) f.GetValue(Nothing)).ToArray()
        Dim resources As String = Nothing
        Dim database As String
        Try
            ' This switches the death fields to the text-file mapping before the document number
            ' column is filled in below.
            form.setODBCDeathVariables()
            ' That mapping names no document number column; DeathData.TXT has InstNum for it.
            modMain.deathDocNumField = "InstNum"
            database = ConvertVitals(form.chkDeath, resources)
        Finally
            ' The saved values are put back even if the conversion throws, so the other death
            ' tests keep the default mapping.
            For i = 0 To fields.Length - 1
                fields(i).SetValue(Nothing, saved(i))
            Next
        End Try

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        ' The record date 2003-04-11 still comes through when the source is read with the
        ' text-file mapping.
        Assert.Equal({"3001|2003-04-11|BLACK|ROSE|1931-06-02|2003-04-02"},
                     Rows(database, "SELECT d.DocNumber, d.RecordDateTime, b.LastName, b.FirstName, b.BirthDate, b.DeathDate FROM " & VitalJoins))
    End Sub

    ''' <summary>
    ''' The list ends in ", " so each test can append its own columns and then FROM with VitalJoins.
    ''' </summary>
    Private Const VitalRowsSql As String = "SELECT d.DocNumber, d.RecordDateTime, k.Department, n.Name, i.Book, i.Page, i.VolCert, b.RecordType, b.LastName, b.FirstName, b.MiddleName, "
    ''' <summary>
    ''' The inner joins require each document to have a ConversionKey, a DocInstruments and a
    ''' BirthAndDeath row. The LEFT JOIN keeps a document whose instrument has no Instruments row.
    ''' </summary>
    Private Const VitalJoins As String = "Documents d JOIN ConversionKey k ON k.DocID = d.DocID JOIN DocInstruments i ON i.DocID = d.DocID " &
        "LEFT JOIN Instruments n ON n.InstrumentID = i.InstrumentID JOIN BirthAndDeath b ON b.DocID = d.DocID"

    ''' <summary>
    ''' Converts as MainWindow.Convert does, into a new database whose resource_path is a new folder
    ''' (the destination of the images) and which holds the death certificate instrument that the
    ''' Instruments section adds; the source images are tests/data/vitals/images.
    ''' </summary>
    Private Function ConvertVitals(ByVal section As CheckBox, ByRef resources As String) As String
        Dim form = Open()
        Dim database = NewDatabase()
        resources = NewFolder()
        ' The database's resource_path is set to the new folder, which is where the image checks
        ' look for copied files.
        SetResourcePath(database, resources)
        ' This adds the instrument named in 5002's and 2001's expected rows.
        Query(database, "INSERT INTO Instruments (Code, Name) VALUES ('DEATHCERT', 'DEATH CERTIFICATE - VITAL')")
        form.txtDestSql.Text = Server
        form.txtDestDatabase.Text = database
        form.txtSrcFiles.Text = DataFolder("vitals")
        form.txtDestImages.Text = IO.Path.Combine(DataFolder("vitals"), "images")
        form.txtLogFolder.Text = NewFolder()
        ' Only this section is ticked, and it is unticked even if Convert throws, so the next test
        ' does not run it as well.
        section.Checked = True
        Try
            form.btnConvert.PerformClick()
        Finally
            section.Checked = False
        End Try
        Return database
    End Function

    Private Shared Function Rows(ByVal database As String, ByVal sql As String) As String()
        ' Unlike Row, this keeps dates to the day, prints NULL as "" and joins the columns with
        ' "|", giving one string per row.
        Return Query(database, sql).Rows.Cast(Of DataRow).Select(
            Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), CStr(If(IsDBNull(v), "", v)))))).ToArray()
    End Function

End Class
