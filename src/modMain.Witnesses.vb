Imports ConversionStorage
Imports ConversionStorage.Domain
Imports DocuProSecUtil
Imports System.Security.AccessControl
Imports System.Text.RegularExpressions.Regex
Imports System.Data.SqlClient

Partial Module modMain

#Region "Marriage Process Data from database"
    ''' <summary>
    ''' Reads the two witnesses and the officiant from the current source row in dataReader, builds
    ''' each through its own validator, and writes the results to the destination store; problems go
    ''' into logsList, which this routine adds to but never writes out or clears.
    ''' </summary>
    Public Sub processWitnessData(ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection, ByVal iDocID As Integer, ByVal docNumToLog As String, ByVal logTemplate As ConversionLog, ByVal logsList As List(Of ConversionLog), ByVal licenseId As Integer?, ByVal dataMode As String)

        Try
            Dim witnessList As New List(Of MarriageWitness)

            'Get wintness 1 data
            Dim witnessOneValidator As New MarriageWitnessesValidator()
            ' The same licenseId, which may be Nothing, is set on all three validators so the
            ' saved rows link to the same license.
            witnessOneValidator.setLicenseID(licenseId)
            ' Witness type here, Officiant for the third validator; the type is also part of the
            ' key used to find an existing record in update mode.
            witnessOneValidator.setWitnessType(MarriageWitnessesValidator.Type.Witness)

            'process witnesses
            witnessOneValidator.setFullName(GlobalMethods.GetDataField(dataReader, marriageWitness1NameField), logsList, logTemplate)
            witnessOneValidator.setStreet(GlobalMethods.GetDataField(dataReader, marriageWitness1AddressField), logsList, logTemplate)
            witnessOneValidator.setCity(GlobalMethods.GetDataField(dataReader, marriageWitness1CityField), logsList, logTemplate)
            ' Only setState receives the destination connection.
            witnessOneValidator.setState(sqlDestConnection, GlobalMethods.GetDataField(dataReader, marriageWitness1StateField), logsList, logTemplate)
            witnessOneValidator.setZip(GlobalMethods.GetDataField(dataReader, marriageWitness1ZipField), logsList, logTemplate)
            Dim marriageWitnessOne As New MarriageWitness
            marriageWitnessOne = witnessOneValidator.Validate()
            ' A Nothing result from Validate leaves this person out, so witnessList ends up with
            ' zero to three entries.
            If IsNothing(marriageWitnessOne) = False Then
                witnessList.Add(marriageWitnessOne)
            End If


            'Get wintness 2 data
            Dim witnessTwoValidator As New MarriageWitnessesValidator()
            witnessTwoValidator.setLicenseID(licenseId)
            witnessTwoValidator.setWitnessType(MarriageWitnessesValidator.Type.Witness)

            'process witnesses
            witnessTwoValidator.setFullName(GlobalMethods.GetDataField(dataReader, marriageWitness2NameField), logsList, logTemplate)
            witnessTwoValidator.setStreet(GlobalMethods.GetDataField(dataReader, marriageWitness2AddressField), logsList, logTemplate)
            witnessTwoValidator.setCity(GlobalMethods.GetDataField(dataReader, marriageWitness2CityField), logsList, logTemplate)
            witnessTwoValidator.setState(sqlDestConnection, GlobalMethods.GetDataField(dataReader, marriageWitness2StateField), logsList, logTemplate)
            witnessTwoValidator.setZip(GlobalMethods.GetDataField(dataReader, marriageWitness2ZipField), logsList, logTemplate)
            Dim marriageWitnessTwo As New MarriageWitness
            marriageWitnessTwo = witnessTwoValidator.Validate()
            If IsNothing(marriageWitnessTwo) = False Then
                witnessList.Add(marriageWitnessTwo)
            End If

            'Get officiant data
            Dim witnessOfficiantValidator As New MarriageWitnessesValidator()
            witnessOfficiantValidator.setLicenseID(licenseId)
            witnessOfficiantValidator.setWitnessType(MarriageWitnessesValidator.Type.Officiant)

            'process witnesses
            witnessOfficiantValidator.setFullName(GlobalMethods.GetDataField(dataReader, marriageOfficiantNameField), logsList, logTemplate)
            witnessOfficiantValidator.setStreet(GlobalMethods.GetDataField(dataReader, marriageOfficiantAddressField), logsList, logTemplate)
            witnessOfficiantValidator.setCity(GlobalMethods.GetDataField(dataReader, marriageOfficiantCityField), logsList, logTemplate)
            witnessOfficiantValidator.setState(sqlDestConnection, GlobalMethods.GetDataField(dataReader, marriageOfficiantStateField), logsList, logTemplate)
            witnessOfficiantValidator.setZip(GlobalMethods.GetDataField(dataReader, marriageOfficiantZipField), logsList, logTemplate)
            ' Title is set only for the officiant; the witness validators never receive one.
            witnessOfficiantValidator.setTitle(GlobalMethods.GetDataField(dataReader, marriageOfficiantTitleField), logsList, logTemplate)

            Dim marriageOfficiant As New MarriageWitness
            marriageOfficiant = witnessOfficiantValidator.Validate()
            If IsNothing(marriageOfficiant) = False Then
                witnessList.Add(marriageOfficiant)
            End If

            'Store in DB
            If witnessList.Any() Then
                ' Exact, case-sensitive string match; any other value, including Nothing, takes
                ' the insert branch below.
                If dataMode = "Update Records" Then
                    If IsNothing(marriageWitnessOne) = False Then
                        ' The existing record is found by license, name and type, then the new
                        ' values are merged onto it and saved, so each person is updated one call
                        ' at a time.
                        Dim existingmarriageWitnessOne = DataController.MarriageWitness.GetMarriageWitness(licenseId, marriageWitnessOne.Name, marriageWitnessOne.Type)
                        existingmarriageWitnessOne = GlobalMethods.UpdateExistingMarriageWitnessFields(existingmarriageWitnessOne, marriageWitnessOne)
                        DataController.MarriageWitness.UpdateMarriageWitness(existingmarriageWitnessOne)
                    End If
                    ' The second witness is looked up with the same key shape, so if both
                    ' witnesses carry the same name the two updates go to whatever record the
                    ' lookup returns for that name and type.
                    If IsNothing(marriageWitnessTwo) = False Then
                        Dim existingmarriageWitnessTwo = DataController.MarriageWitness.GetMarriageWitness(licenseId, marriageWitnessTwo.Name, marriageWitnessTwo.Type)
                        existingmarriageWitnessTwo = GlobalMethods.UpdateExistingMarriageWitnessFields(existingmarriageWitnessTwo, marriageWitnessTwo)
                        DataController.MarriageWitness.UpdateMarriageWitness(existingmarriageWitnessTwo)
                    End If
                    If IsNothing(marriageOfficiant) = False Then
                        Dim existingMarriageOfficiant = DataController.MarriageWitness.GetMarriageWitness(licenseId, marriageOfficiant.Name, marriageOfficiant.Type)
                        existingMarriageOfficiant = GlobalMethods.UpdateExistingMarriageWitnessFields(existingMarriageOfficiant, marriageOfficiant)
                        DataController.MarriageWitness.UpdateMarriageWitness(existingMarriageOfficiant)
                    End If


                Else
                    ' Insert mode stores the whole list in one call.
                    DataController.MarriageWitness.StoreMarriageWitnesses(witnessList)
                End If
            End If


        Catch ex As Exception
            ' Any exception from reading, validating or storing becomes a single Parties log
            ' entry; in update mode, records already updated before the failure stay written.
            Dim conversionLogItem As New ConversionLog()
            conversionLogItem.DocID = iDocID
            conversionLogItem.DocNumber = docNumToLog
            conversionLogItem.OriginalValue = String.Empty
            conversionLogItem.NewValue = String.Empty
            conversionLogItem.Exception = ex.Message
            conversionLogItem.InnerException = String.Empty
            conversionLogItem.Comment = "Exception occurred writing marriage witness data"
            conversionLogItem.ConversionSection = GlobalMethods.ConversionSections.Parties.ToString()
            conversionLogItem.Type = GlobalMethods.EventType.Exception.ToString()
            logsList.Add(conversionLogItem)
        End Try
    End Sub

    ''' <summary>
    ''' For the license in the current source row, loads every matching bride row and then every
    ''' matching groom row, hands each to ProcessMarriageParties and ProcessMarriagePartiesParents,
    ''' and finally writes all gathered logs to the database.
    ''' </summary>
    Public Sub ProcessMarriagePartiesFromDBTable(ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection, ByVal iDocID As Integer, ByVal docNumToLog As String, ByVal logs As List(Of ConversionLog), licenseId As Integer?, ByVal conSrc As Object)
        Try
            Dim cmd As New Odbc.OdbcCommand()
            cmd.Connection = conSrc
            Dim strSQL As String
            Dim dt As New DataTable
            Dim logTemplate As ConversionLog
            Dim da As New Odbc.OdbcDataAdapter()
            Dim odbcDataReader As Odbc.OdbcDataReader
            Dim LicenseNo As String
            Dim i As Integer, brideID As Integer, groomID As Integer, count As Integer

            ' Template entries handed to the readers and cleaners are tagged Marriage, while the
            ' exception entry in the Catch block below is tagged Parties.
            logTemplate = New ConversionLog() With {.ConversionSection = GlobalMethods.ConversionSections.Marriage.ToString()}

            ' The integer read from the license column is stored in a String and then passed
            ' through cleanText before being used as the query value.
            LicenseNo = GlobalMethods.GetDataFieldAsInteger(dataReader, marriageLicenseNumberField, logs, logTemplate)
            LicenseNo = Cleaner.cleanText(LicenseNo, logs, logTemplate)

            'Get Data from Bride Table
            strSQL = "SELECT * FROM " & marriageBrideTable & " WHERE " & marriageLicenseNumberField & " = ?"
            cmd.CommandText = strSQL
            ' The same command object is reused for the groom query, so the parameters are cleared
            ' each time to keep exactly one value bound to the single marker.
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("?", LicenseNo)
            da.SelectCommand = cmd
            ' The adapter runs the query once only to count rows; the reader below runs it again
            ' to stream them.
            da.Fill(dt)
            count = dt.Rows.Count
            i = 0
            odbcDataReader = cmd.ExecuteReader
            While (odbcDataReader.Read())
                i = i + 1
                ' i is the 1-based position of this row and count the total, e.g. the second of
                ' two bride rows passes i = 2, count = 2; the integer returned is handed straight
                ' to the parents call for the same row.
                brideID = ProcessMarriageParties(odbcDataReader, sqlDestConnection, i, count, logs, licenseId, MarriagePartiesValidator.Type.Bride)
                ProcessMarriagePartiesParents(odbcDataReader, sqlDestConnection, i, count, logs, brideID)
            End While
            odbcDataReader.Close()

            'Get Data from Groom Table
            strSQL = "SELECT * FROM " & marriageGroomTable & " WHERE " & marriageLicenseNumberField & " = ?"
            cmd.CommandText = strSQL
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("?", LicenseNo)
            da.SelectCommand = cmd
            dt = New DataTable
            da.Fill(dt)
            count = dt.Rows.Count
            i = 0
            odbcDataReader = cmd.ExecuteReader
            While (odbcDataReader.Read())
                i = i + 1
                ' Groom rows follow the same path as brides, differing only in the party type
                ' passed in.
                groomID = ProcessMarriageParties(odbcDataReader, sqlDestConnection, i, count, logs, licenseId, MarriagePartiesValidator.Type.Groom)
                ProcessMarriagePartiesParents(odbcDataReader, sqlDestConnection, i, count, logs, groomID)
            End While

            odbcDataReader.Close()
            cmd.Dispose()

        Catch ex As Exception
            ' An exception anywhere in the loading becomes one log entry; brides already processed
            ' before it are not undone.
            Dim conversionLogItem As New ConversionLog()
            conversionLogItem.DocID = iDocID
            conversionLogItem.DocNumber = docNumToLog
            conversionLogItem.OriginalValue = String.Empty
            conversionLogItem.NewValue = String.Empty
            conversionLogItem.Exception = ex.Message
            conversionLogItem.InnerException = String.Empty
            conversionLogItem.Comment = "Exception occurred writing marraige party record"
            conversionLogItem.ConversionSection = GlobalMethods.ConversionSections.Parties.ToString()
            conversionLogItem.Type = GlobalMethods.EventType.Exception.ToString()
            logs.Add(conversionLogItem)
        End Try

        'write the logs to the database and clear the logslist for the next use
        If logs.Any() Then
            DataController.ConversionLogProvider.StoreConversionLogs(logs)
            logs.Clear()
        End If
    End Sub

#End Region

End Module
