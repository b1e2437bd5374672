' Builds a MarriageLicensesValidator from one source marriage record by reading each field through
' the GetDataField helpers and passing it to the matching validator setter, along with the shared
' log list and log template. Names of people and the mail-to state are first turned into IDs by
' lookups on the destination SQL connection. sCurSection is updated before each group of fields,
' so an exception skips the rest of the record and is logged with the group it hit. At the end
' every collected log entry gets the document ID and is stored, and the list is cleared.
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports BrilaLio.GlobalMethods
Imports System.IO.Directory

Partial Module modMain

    ''' <summary>
    ''' The caller's logsList is emptied before returning whenever it held entries, so any entries
    ''' added before the call are stored with this record's iDocID.
    ''' </summary>
    Public Function ProcessMainMarriageValidator(ByVal dataReader As Object, ByVal iDocID As Integer, ByVal sqlDestConnection As SqlConnection, ByVal logTemplate As ConversionLog, ByVal logsList As List(Of ConversionLog)) As MarriageLicensesValidator
        Dim lResult As New MarriageLicensesValidator
        ' Holds the current group name for the exception log, so "Recorded By" also covers the
        ' recorded-by title.
        Dim sCurSection As String = ""


        Dim sLicenseNumber As String = GetDataField(dataReader, marriageLicenseNumberField)
        Dim sAppDate As String
        Dim sAppTime As String
        Dim sApplicationDateTime As String
        Dim TempDate As Date
        Dim sPerformedBy As String
        Dim sPerformedByTitle As String
        Dim sIssuedBy As String
        Dim sRecordedBy As String
        Dim sReturnedBy As String
        Dim sHadCounseling As String
        Dim nRecordByUIN As Integer
        Dim nIssuedByUIN As Integer
        Dim nReturnedByUIN As Integer
        Dim nMailToStateUIN As Integer


        ' Set before the Try so the result always carries the license number, which is also the
        ' DocNumber of the exception log.
        lResult.setLicenseNumber(sLicenseNumber)

        Try

            'Recorded By
            sCurSection = "Recorded By"
            sRecordedBy = GetDataField(dataReader, marriageRecordedByField)

            ' An empty name skips the user lookup and leaves setRecordedBy uncalled; the same
            ' pattern is used for issued-by and returned-by.
            If Not String.IsNullOrEmpty(sRecordedBy) Then
                nRecordByUIN = GetUserID(sqlDestConnection, sRecordedBy)
                lResult.setRecordedBy(nRecordByUIN, sqlDestConnection, logsList, logTemplate)
            End If


            lResult.setRecordedByTitle(GetDataField(dataReader, marriageRecordedByTitleField), logsList, logTemplate)


            'App Date 
            sCurSection = "App Date"
            sAppDate = GetDataField(dataReader, marriageAppDateField)
            sAppTime = GetDataField(dataReader, marriageAppTimeField)
            ' Trim makes a record with no date and no time give "" rather than " ", so the parse
            ' is skipped; a date of "01/02/2020" with no time gives "01/02/2020".
            sApplicationDateTime = (sAppDate & " " & sAppTime).Trim

            If Not String.IsNullOrEmpty(sApplicationDateTime) Then
                TempDate = ParseDateTime(sApplicationDateTime, "App DateTime", logsList, logTemplate, "")
                lResult.setApplicationDate(TempDate, logsList, logTemplate)
            End If

            ' Unlike the issue and returned dates, the marriage date setter also receives
            ' DEFAULT_DATE.
            lResult.setMarriageDate(GetDataFieldAsDate(dataReader, marriageDateField, logsList, logTemplate), DEFAULT_DATE, logsList, logTemplate)

            'Ceremony info

            sCurSection = "Ceremony Info"

            sPerformedBy = GetDataField(dataReader, marriagePerformedByField)
            sPerformedByTitle = GetDataField(dataReader, marriagePerformedByTitleField)

            ' Joins the officiant's name and title: "Smith" with "Judge" gives "Smith-Judge", a
            ' title alone gives "By-Judge", and with no title the name passes through unchanged,
            ' even when it is empty.
            If Not String.IsNullOrEmpty(sPerformedByTitle) Then
                If Not String.IsNullOrEmpty(sPerformedBy) Then
                    sPerformedBy = sPerformedBy & "-" & sPerformedByTitle
                Else
                    sPerformedBy = "By-" & sPerformedByTitle
                End If
            End If


            lResult.setCeremonyPerformedBy(sPerformedBy, logsList, logTemplate)
            lResult.setCeremonyCounty(GetDataField(dataReader, marriageCeremonyCountyField), logsList, logTemplate)
            lResult.setCeremonyCity(GetDataField(dataReader, marriageCeremonyCityField), logsList, logTemplate)
            lResult.setCeremonyState(GetDataField(dataReader, marriageCeremonyStateField), sqlDestConnection, logsList, logTemplate)
            lResult.setMarriageType(GetDataField(dataReader, marriageTypeField), logsList, logTemplate)
            lResult.setMarriageLocation(GetDataField(dataReader, marriageLocationField), logsList, logTemplate)

            'Issued info
            sCurSection = "Issued Info"
            sIssuedBy = GetDataField(dataReader, marriageIssuedByField)
            If Not String.IsNullOrEmpty(sIssuedBy) Then
                nIssuedByUIN = GetUserID(sqlDestConnection, sIssuedBy)
                lResult.setIssuedBy(nIssuedByUIN, sqlDestConnection, logsList, logTemplate)
            End If


            lResult.setIssueDate(GetDataFieldAsDate(dataReader, marriageIssuedDateField, logsList, logTemplate), logsList, logTemplate)
            lResult.setIssuedByCounty(GetDataField(dataReader, marriageIssuedByCountyField), logsList, logTemplate)
            lResult.setIssuedByTitle(GetDataField(dataReader, marriageIssuedByTitleField), logsList, logTemplate)
            lResult.setResidenceStreet(GetDataField(dataReader, marriageResidenceStreetField), logsList, logTemplate)
            lResult.setResidenceCity(GetDataField(dataReader, marriageResidenceCityField), logsList, logTemplate)
            ' The residence state is read as an integer and passed on as is, while the mail-to
            ' state below is given as text and resolved with GetStateID.
            lResult.setResidenceState(GetDataFieldAsInteger(dataReader, marriageResidenceStateField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)
            lResult.setResidenceZip(GetDataField(dataReader, marriageResidenceZipField), logsList, logTemplate)
            lResult.setMailToStreet(GetDataField(dataReader, marriageMailtoAddress1Field), logsList, logTemplate)
            lResult.setMailToCity(GetDataField(dataReader, marriageMailToCityField), logsList, logTemplate)

            sCurSection = "Mail To State"
            Dim sMailToStateCountry As String = GetDataField(dataReader, marriageMailToStateCountryField)
            ' An empty state or country value leaves setMailToState uncalled.
            If Not String.IsNullOrEmpty(sMailToStateCountry) Then
                nMailToStateUIN = GetStateID(sqlDestConnection, sMailToStateCountry)
                lResult.setMailToState(nMailToStateUIN, sqlDestConnection, logsList, logTemplate)
            End If

            lResult.setMailToZip(GetDataField(dataReader, marriageMailToZipField), logsList, logTemplate)

            'Returned info

            sCurSection = "Returned By"

            lResult.setReturnedDate(GetDataFieldAsDate(dataReader, marriageReturnedDateField, logsList, logTemplate), logsList, logTemplate)

            sReturnedBy = GetDataField(dataReader, marriageReturnedByField)
            If Not String.IsNullOrEmpty(sReturnedBy) Then
                nReturnedByUIN = GetUserID(sqlDestConnection, sReturnedBy)
                lResult.setReturnedBy(nReturnedByUIN, sqlDestConnection, logsList, logTemplate)
            End If

            lResult.setReturnedByTitle(GetDataField(dataReader, marriageReturnedByTitleField), logsList, logTemplate)

            'Other
            sCurSection = "Other"
            lResult.setMaritalStatus(GetDataField(dataReader, marriageStatusField), logsList, logTemplate)
            lResult.setFiveDayWaiver(GetDataFieldAsBoolean(dataReader, marriageFiveDayWaiverField, logsList, logTemplate))

            sHadCounseling = GetDataField(dataReader, marriageHadTogetherCounselingField)

            ' Only the exact, case-sensitive value "X" counts as having had counseling; any other
            ' non-empty text sets False, and an empty field leaves the flag unset.
            If Not String.IsNullOrEmpty(sHadCounseling) Then

                lResult.setHadCounseling(sHadCounseling.Equals("X"))
            End If

            lResult.setAreApplicantsRelated(GetDataFieldAsBoolean(dataReader, marriageAreApplicantsRelatedField, logsList, logTemplate), logsList, logTemplate)

            lResult.setHowRelated(GetDataField(dataReader, marriageHowRelatedField), logsList, logTemplate)

        Catch ex As Exception

            Dim log As New ConversionLog

            log.DocID = iDocID
            log.DocNumber = sLicenseNumber
            log.OriginalValue = String.Empty
            log.NewValue = String.Empty
            log.Exception = ex.Message
            log.InnerException = String.Empty
            log.Comment = "Exception occurred doing " & sCurSection & " in marriage license record"
            log.ConversionSection = ConversionSections.Marriage.ToString
            log.Type = EventType.Exception.ToString

            ' Added to the same list as the setters' own entries, so it is stored by the block
            ' below.
            logsList.Add(log)
        End Try
        ' Stamps every entry with iDocID, including those the setters wrote with the template,
        ' then stores the batch and clears the list so the next record starts empty.
        If logsList.Any Then
            For Each log As ConversionLog In logsList
                log.DocID = iDocID
            Next
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If

        ' Returned even after an exception; the logged failure is the only sign that the result is
        ' incomplete.
        Return lResult
    End Function

End Module
