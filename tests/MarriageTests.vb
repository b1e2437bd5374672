Public Class MarriageTests

    ''' <summary>The rows of a query, each as its values joined by "|" (dates as yyyy-MM-dd HH:mm).</summary>
    Private Shared Function Rows(ByVal database As String, ByVal sql As String) As String()
        Return Query(database, sql).Rows.Cast(Of DataRow).Select(
            Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH:mm"), v.ToString())))).ToArray()
    End Function

    ''' <summary>A new database whose resource_path (the root of the images the sections copy) is a new folder.</summary>
    Private Shared Function DatabaseWithResources(ByRef resources As String) As String
        Dim database = NewDatabase()
        resources = NewFolder()
        SetResourcePath(database, resources)
        Return database
    End Function

    ''' <summary>Sets modMain's mapping variables ("name=value"), runs the action, and restores them.</summary>
    Private Shared Sub WithMapping(ByVal mapping As String(), ByVal action As Action)
        Dim saved As New Dictionary(Of Reflection.FieldInfo, Object)
        Try
            For Each pair In mapping
                Dim field = GetType(BrilaLio.modMain).GetField(pair.Substring(0, pair.IndexOf("="c)))
                saved(field) = field.GetValue(Nothing)
                field.SetValue(Nothing, pair.Substring(pair.IndexOf("="c) + 1))
            Next
            action()
        Finally
            For Each field In saved.Keys
                field.SetValue(Nothing, saved(field))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub MarriageLicensesConvertTheLicenseItsPartiesWitnessesAndImage()
        Dim form = Open()
        Dim resources As String = Nothing
        Dim database = DatabaseWithResources(resources)
        form.txtDestImages.Text = DataFolder("marriage")
        ' The county's mapping names no witness columns; this configuration does.
        WithMapping({"marriageWitness1NameField=Witness1", "marriageWitness2NameField=Witness2",
                     "marriageOfficiantNameField=Officiant", "marriageOfficiantTitleField=OfficiantTitle"},
                    Sub() Convert(DataFolder("marriage"), database, form.chkML))

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        Assert.Equal({"1|ML-7|2001-05-20 00:00|2001-05-12 00:00|C77|3|15"},
                     Rows(database, "SELECT d.DocID, DocNumber, RecordDateTime, DocumentDate, FileNumber, Book, Page " &
                                    "FROM Documents d JOIN DocInstruments i ON i.DocID = d.DocID JOIN Departments ON DeptID = DepartmentID WHERE DeptName = 'MARRIAGE'"))
        Assert.Equal({"ML-7|1|2001-05-20 00:00|2001-05-01 10:30|REV GRAY-Minister|True|TX"},
                     Rows(database, "SELECT LicenseNumber, RecordedDocID, RecordedDate, ApplicationDate, " &
                                    "CeremonyPerformedBy, HadCounciling, Abbreviation FROM MarriageLicenses JOIN States ON StateID = MailToState"))
        ' Party 1 is stored as the bride (type 2) with its own proof of identity, party 2 as the groom (type 1) with its own
        ' contribution; the SSNs are stored encrypted.
        Assert.Equal({"1|1|ANN|ROE|PASSPORT 99|2|44|True", "1|2|JOHN|DOE|DL 1234|1|0|False"},
                     Rows(database, "SELECT LicenseID, Type, FirstName, LastName, ProofDescription, ProofTypeID, POB, VoluntaryContribution FROM MarriageParties ORDER BY Type"))
        Assert.DoesNotContain(Rows(database, "SELECT SSN FROM MarriageParties"), Function(ssn) ssn = "" OrElse ssn.Contains("6789") OrElse ssn.Contains("4321"))
        Assert.Equal({"1|DOE JOHN Q|1", "1|ROE ANN|2"}, Rows(database, "SELECT DocID, PartyName, PartyType FROM Parties ORDER BY PartyType"))
        Assert.Equal({"1|1|MARY POE|", "1|1|TOM POE|", "1|4|REV GRAY|Minister"}, Rows(database, "SELECT LicenseID, Type, Name, Title FROM MarriageWitnesses ORDER BY WitnessID"))
        Assert.Equal({"1|1|ML-7_0001.tif|MARRIAGE\2001\May\20"}, Rows(database, "SELECT DocID, PageNumber, FileName, RelativePath FROM Images"))
        Assert.True(IO.File.Exists(IO.Path.Combine(resources, "Images", "MARRIAGE", "2001", "May", "20", "ML-7_0001.tif")))
        ' The unknown birth state of party 1 is logged.
        Assert.Equal({"ML-7|Invalid State|ZZ"}, Rows(database, "SELECT DocNumber, Type, OriginalValue FROM ConversionLog WHERE Comment = 'Invalid Party1 Birth State'"))
    End Sub

    <Fact>
    Public Sub MilitaryDischargesConvertWithVeteranBranchAndImage()
        Dim form = Open()
        Dim resources As String = Nothing
        Dim database = DatabaseWithResources(resources)
        form.txtDestImages.Text = DataFolder("military")
        WithMapping({"militaryReturnCityField=ReturnCity", "militaryReturnStateField=ReturnState"},
                    Sub() Convert(DataFolder("military"), database, form.chkConvMilitary))

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        Assert.Equal({"1|M-100|1998-03-15 00:00|1970-06-30 00:00|12|34|2", "2|M-101|1800-01-01 00:00||||"},
                     Rows(database, "SELECT d.DocID, DocNumber, RecordDateTime, DocumentDate, Book, Page, VolCert " &
                                    "FROM Documents d JOIN DocInstruments i ON i.DocID = d.DocID JOIN Instruments n ON n.InstrumentID = i.InstrumentID WHERE Code = 'MID' ORDER BY d.DocID"))
        Assert.Contains("DischargeType: HONORABLE", Query(database, "SELECT Notes FROM Documents WHERE DocID = 1").Rows(0)(0).ToString())
        ' The return state is looked up from its own column; the city is kept.
        Assert.Equal({"SPRINGFIELD|IL"}, Rows(database, "SELECT ReturnCity, ReturnState FROM Documents WHERE DocID = 1"))
        Assert.Equal({"1|SMITH JOHN A|2", "1|US ARMY|1", "2|DOE JANE|2", "2|US MARINES|1"}, Rows(database, "SELECT DocID, PartyName, PartyType FROM Parties ORDER BY PartyID"))
        Assert.Equal({"1|1|M-100_0001.tif|MILITARY DISCHARGE\1998\Mar\15"}, Rows(database, "SELECT DocID, PageNumber, FileName, RelativePath FROM Images"))
        Assert.True(IO.File.Exists(IO.Path.Combine(resources, "Images", "MILITARY DISCHARGE", "1998", "Mar", "15", "M-100_0001.tif")))
        ' The second discharge has a blank filing date and a discharge date that is no date.
        Assert.Equal({"M-101|Invalid Date|13/45/1971"}, Rows(database, "SELECT DocNumber, Type, OriginalValue FROM ConversionLog WHERE Comment = 'Invalid DischargeDate'"))
        Assert.Contains("Doc#: M-101 Blank Filing Date using: 01/01/1800", IO.File.ReadAllText(IO.Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))
    End Sub

    <Fact>
    Public Sub BrandsConvertAsConfiguredWithReceiptAndCustomFieldValues()
        Dim form = Open()
        Dim database As String = Nothing
        Dim updated As String = Nothing
        ' The county's mapping names no brands table; this configuration maps [BRANDS.txt], every custom field column included.
        WithMapping({"brandsTable=[BRANDS.txt]", "brandsDocNumField=DocNumber", "brandsIdField=DocNumber", "brandsInstrumentTypeName=MISCELLANEOUS",
                     "brandsFileDateField=RecordDate", "brandsOwnerNameField=Owner", "brandsFeeField=Fee", "brandsCommentsField=Remarks",
                     "brandsBrandNameField=BrandName", "brandsLetterFieldName=Letter", "brandsNumbersFieldName=Numbers", "brandsCharacterFieldName=Character",
                     "brandsRanchFieldName=Ranch", "brandsTransferredToFieldName=TransferredTo", "brandsTransferredFromFieldName=TransferredFrom",
                     "brandsTransferDateField=TransferDate", "brandsAnimalTypeField=AnimalType", "brandsAnimalSexField=AnimalSex",
                     "brandsEarMarkField=EarMark", "brandsSide1Field=Side1", "brandsSide2Field=Side2",
                     "brandsLocation1FieldName=Location1", "brandsLocation2FieldName=Location2"},
                    Sub()
                        database = Convert(DataFolder("brands"), form.chkBrands)
                        ' Update mode into an empty database: no brand has a document to update.
                        form.radUpdateDocs.Checked = True
                        Try
                            updated = Convert(DataFolder("brands"), form.chkBrands)
                        Finally
                            form.radAddDocs.Checked = True
                        End Try
                    End Sub)

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        Assert.Equal({"1|B-1|1999-04-01 00:00|JOE RANCHER|15|COMMENTS: RENEWED|CO000001|MISCELLANEOUS", "2|B-2|1800-01-01 00:00|ANN OWNER|0|||MISCELLANEOUS"},
                     Rows(database, "SELECT d.DocID, DocNumber, RecordDateTime, ReceivedFrom, Paid, Notes, ReceiptNumber, Name " &
                                    "FROM Documents d LEFT JOIN Receipts r ON r.ReceiptID = d.ReceiptID JOIN DocInstruments i ON i.DocID = d.DocID " &
                                    "JOIN Instruments n ON n.InstrumentID = i.InstrumentID ORDER BY d.DocID"))
        Assert.Equal({"1|B-1|Brands", "2|B-2|Brands"}, Rows(database, "SELECT DocID, DocumentID, Department FROM ConversionKey ORDER BY DocID"))
        ' The second brand's transfer date is no date: it is kept as read, and its later fields are stored too.
        Assert.Equal({"1|BAR X", "1|X", "1|LAZY K", "1|CATTLE", "1|LEFT HIP", "2|SOON", "2|HORSES"},
                     Rows(database, "SELECT DocID, FieldValue FROM CustomFieldValues WHERE FieldValue NOT LIKE '%/%' ORDER BY CustomFieldValueID"))
        ' The second brand has a blank filing date and a fee that is no number.
        Assert.Equal({"2|B-2|abc"}, Rows(database, "SELECT DocID, DocNumber, OriginalValue FROM ConversionLog WHERE Comment = 'Invalid Decimal'"))
        Assert.Contains("Doc#: B-2 Blank Filing Date using: 01/01/1800", IO.File.ReadAllText(IO.Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))
        ' Update mode finds no document for either brand: each is logged, and no custom field value is stored.
        Assert.Equal({"B-1", "B-2"}, Rows(updated, "SELECT DocNumber FROM ConversionLog WHERE Comment = 'Unable to find document docId to do update' ORDER BY LogId"))
        Assert.Empty(Rows(updated, "SELECT DocID, FieldValue FROM CustomFieldValues"))
    End Sub

End Class
