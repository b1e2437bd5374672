' Converts source rows into destination records and prepares image files for import. The two
' Process routines read the current row of an ODBC reader and pass each configured column through
' a validator's setters, which may add entries to the caller's shared log list. They then validate
' and store the result, and finally flush that log list and clear it. ConvertBirthImages reads
' every row of the images table and hands each one to ProcessBDImages, using folders and a copy
' mode taken from the main form. SplitImages counts all files under the source folder, then walks
' the tree again, mirroring it under the destination and placing each .tif there as page files
' named with a four-digit suffix.
Option Compare Binary
Option Explicit On

Imports System.IO.Path
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Data.SqlClient

Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Runtime.CompilerServices

Partial Module modMain

    'fields for MarriageParty

    'marriage party parent fields


    Public Function ProcessMarriageParties(ByVal odbcDataReader As OdbcDataReader,
                         ByVal sqlDestConnection As SqlConnection,
                         ByVal count As Integer,
                         ByVal total As Integer,
                         ByVal logsList As List(Of ConversionLog),
                         ByVal licenseId As Int32?,
                          type As MarriagePartiesValidator.Type) As Integer

        ' A fresh validator is made on each call, so no values carry over from the previous row;
        ' every setter must run before Validate builds the MarriageParty.
        Dim mpValidator As New MarriagePartiesValidator()
        Dim docID As Integer = 0
        Dim docNum As String = String.Empty

        ' Every setter below shares this as the template log entry; its section is Marriage, while
        ' the failure entry built in the Catch uses Parties.
        Dim conversionLog As ConversionLog = New ConversionLog()
        conversionLog.ConversionSection = GlobalMethods.ConversionSections.Marriage.ToString()

        Try

            mpValidator.setLicenseID(licenseId)
            mpValidator.setType(type)
            ' Each GetDataField reads the named column of the reader's current row, so the caller
            ' must already have advanced the reader with Read; setters that take logsList and
            ' conversionLog can record conversion problems in the shared list.
            mpValidator.setFirstName(GetDataField(odbcDataReader, marriagePartyFirstNameField), logsList, conversionLog)
            mpValidator.setMiddleName(GetDataField(odbcDataReader, marriagePartyMiddleNameField), logsList, conversionLog)
            mpValidator.setLastName(GetDataField(odbcDataReader, marriagePartyLastNameField), logsList, conversionLog)
            mpValidator.setSuffix(GetDataField(odbcDataReader, marriagePartySuffixNameField), logsList, conversionLog)
            mpValidator.setAltFirstName(GetDataField(odbcDataReader, marriagePartyAltFirstNameField), logsList, conversionLog)
            mpValidator.setAltMiddleName(GetDataField(odbcDataReader, marriagePartyAltMiddleNameField), logsList, conversionLog)
            mpValidator.setAltLastName(GetDataField(odbcDataReader, marriagePartyAltLastNameField), logsList, conversionLog)
            mpValidator.setSSN(GetDataField(odbcDataReader, marriagePartySSNField), logsList, conversionLog)
            mpValidator.setBirthName(GetDataField(odbcDataReader, marriagePartyBirthNameField), logsList, conversionLog)
            mpValidator.setMaidenName(GetDataField(odbcDataReader, marriagePartyMaidenNameField), logsList, conversionLog)
            mpValidator.setPOB(GetDataField(odbcDataReader, marriagePartyPOBField), logsList, conversionLog)
            mpValidator.setBirthplace(GetDataField(odbcDataReader, marriagePartyBirthplaceField), logsList, conversionLog)
            mpValidator.setStreet(GetDataField(odbcDataReader, marriagePartyStreetField), logsList, conversionLog)
            mpValidator.setCity(GetDataField(odbcDataReader, marriagePartyCityField), logsList, conversionLog)
            mpValidator.setZip(GetDataField(odbcDataReader, marriagePartyZipField), logsList, conversionLog)
            mpValidator.setResidenceCounty(GetDataField(odbcDataReader, marriagePartyResidenceCountyField), logsList, conversionLog)
            mpValidator.setPrevMarriageLocation(GetDataField(odbcDataReader, marriagePartyPrevMarriageLocationField), logsList, conversionLog)
            mpValidator.setApproximateEndDate(GetDataField(odbcDataReader, marriagePartyApproximateEndDateField), logsList, conversionLog)
            mpValidator.setFelonyLocation(GetDataField(odbcDataReader, marriagePartyFelonyLocationField), logsList, conversionLog)
            mpValidator.setCourtType(GetDataField(odbcDataReader, marriagePartyCourtTypeField), logsList, conversionLog)
            mpValidator.setProofDescription(GetDataField(odbcDataReader, marriagePartyProofDescriptionField), logsList, conversionLog)
            mpValidator.setBirthCounty(GetDataField(odbcDataReader, marriagePartyBirthCountyField), logsList, conversionLog)
            mpValidator.setBirthCity(GetDataField(odbcDataReader, marriagePartyBirthCityField), logsList, conversionLog)
            mpValidator.setTelephoneNumber(GetDataField(odbcDataReader, marriagePartyTelephoneField), logsList, conversionLog)
            mpValidator.setEmailAddress(GetDataField(odbcDataReader, marriagePartyEmailAddressField), logsList, conversionLog)
            mpValidator.setPreviousPartner(GetDataField(odbcDataReader, marriagePartyPreviousPartnerField), logsList, conversionLog)

            ' Only setState also receives the destination connection, giving it access to the
            ' destination database while converting the integer state value.
            mpValidator.setState(GetDataFieldAsInteger(odbcDataReader, marriagePartyStateField, logsList, conversionLog), sqlDestConnection, logsList, conversionLog)
            mpValidator.setProofTypeID(GetDataFieldAsInteger(odbcDataReader, marriagePartyProofTypeIDField, logsList, conversionLog), logsList, conversionLog)
            ' setRaceID, setMarriageCount, setCollege and setEducation get no log arguments, but
            ' GetDataFieldAsInteger still receives them and can log trouble reading these columns.
            mpValidator.setRaceID(GetDataFieldAsInteger(odbcDataReader, marriagePartyRaceIDField, logsList, conversionLog))
            mpValidator.setEndReasonID(GetDataFieldAsInteger(odbcDataReader, marriagePartyEndReasonIDField, logsList, conversionLog), logsList, conversionLog)
            mpValidator.setMarriageCount(GetDataFieldAsInteger(odbcDataReader, marriagePartyMarriageCountField, logsList, conversionLog))
            mpValidator.setCollege(GetDataFieldAsInteger(odbcDataReader, marriagePartyCollegeField, logsList, conversionLog))
            mpValidator.setEducation(GetDataFieldAsInteger(odbcDataReader, marriagePartyEducationField, logsList, conversionLog))

            mpValidator.setGender(GetDataField(odbcDataReader, marriagePartyGenderField), logsList, conversionLog)
            mpValidator.setProofAge(GetDataFieldAsInteger(odbcDataReader, marriagePartyProofAgeField, logsList, conversionLog), logsList, conversionLog)
            mpValidator.setClassification(GetDataFieldAsInteger(odbcDataReader, marriagePartyClassificationField, logsList, conversionLog), logsList, conversionLog)
            mpValidator.setDOB(GetDataFieldAsDate(odbcDataReader, marriagePartyDOBField, logsList, conversionLog))
            mpValidator.setDateEnded(GetDataFieldAsDate(odbcDataReader, marriagePartyDateEndedField, logsList, conversionLog))
            mpValidator.setHasFelonyConviction(GetDataFieldAsBoolean(odbcDataReader, marriagePartyHasFelonyConvictionField, logsList, conversionLog))
            mpValidator.setIsFirstMarriage(GetDataFieldAsBoolean(odbcDataReader, marriagePartyIsFirstMarriageField, logsList, conversionLog), logsList, conversionLog)

            mpValidator.setOtherNotMarried(GetDataFieldAsBoolean(odbcDataReader, marriagePartyOtherMarriedField, logsList, conversionLog), logsList, conversionLog)

            mpValidator.setVoluntaryContribution(GetDataFieldAsBoolean(odbcDataReader, marriagePartyVoluntaryContributionField, logsList, conversionLog), logsList, conversionLog)
            mpValidator.setEitherMarried(GetDataFieldAsBoolean(odbcDataReader, marriagePartyEitherMarriedField, logsList, conversionLog), logsList, conversionLog)
            mpValidator.setRelatedToApplicant(GetDataFieldAsBoolean(odbcDataReader, marriagePartyRelatedToApplicantField, logsList, conversionLog), logsList, conversionLog)
            mpValidator.setDelinquentSupport(GetDataFieldAsBoolean(odbcDataReader, marriagePartyDelinquentSupportField, logsList, conversionLog), logsList, conversionLog)
            mpValidator.setDivorcedLast30(GetDataFieldAsBoolean(odbcDataReader, marriagePartyDivorcedLast30Field, logsList, conversionLog), logsList, conversionLog)


            Dim mp As New MarriageParty
            mp = mpValidator.Validate()
            ' The party is stored as a one-element array, and this must finish before
            ' GetNewRecordID queries the MarriageParties table.
            StoreMarriageParties({mp})

            ' Assigning to the function name sets the return value; if anything above throws, this
            ' line is skipped and the function returns 0, the Integer default.
            ProcessMarriageParties = GetNewRecordID(sqlDestConnection, "MarriageParties")

        Catch ex As Exception

            ' This replaces the template entry with one describing the failure; docID and docNum
            ' are never reassigned, so the entry always has DocID 0 and an empty DocNumber, and
            ' only ex.Message identifies the problem.
            conversionLog = New ConversionLog() With
                {
                  .DocID = docID,
                  .DocNumber = docNum,
                  .OriginalValue = String.Empty,
                  .NewValue = String.Empty,
                  .Exception = ex.Message,
                  .InnerException = String.Empty,
                  .Comment = "Exception occurred writing party record",
                  .ConversionSection = GlobalMethods.ConversionSections.Parties.ToString(),
                  .Type = (GlobalMethods.EventType.Exception).ToString
                  }

            logsList.Add(conversionLog)

        End Try

        ' This runs whether or not an exception occurred: entries gathered by setters or by the
        ' Catch are written, then the caller's list is cleared, so the caller sees an empty list
        ' after each row.
        If logsList.Any Then
            StoreConversionLogs(logsList)
            logsList.Clear()
        End If

    End Function

    Public Sub ProcessMarriagePartiesParents(ByVal odbcDataReader As OdbcDataReader,
                      ByVal sqlDestConnection As SqlConnection,
                      ByVal count As Integer,
                      ByVal total As Integer,
                      ByVal logsList As List(Of ConversionLog),
                      ByVal partyID As Integer)

        ' These stay 0 and empty, so parent failure entries carry no document reference either.
        Dim docID As Integer = 0
        Dim docNum As String = String.Empty

        Dim conversionLog As ConversionLog = New ConversionLog()
        conversionLog.ConversionSection = GlobalMethods.ConversionSections.Marriage.ToString()

        ' Both parents are collected here and stored together in one call only after both are
        ' built, so if reading or validating the father throws, the already validated mother is
        ' not stored either.
        Dim mpParentsList As New List(Of MarriagePartyParent)

        Try

            ' get mother information
            Dim mpParentsValidatorMother As New MarriagePartyParentsValidator()

            ' Both parent records carry the same partyID passed in by the caller; only the Type
            ' value set next distinguishes mother from father.
            mpParentsValidatorMother.setPartyID(partyID)
            mpParentsValidatorMother.setType(MarriagePartyParentsValidator.Type.Mother)
            mpParentsValidatorMother.setFullName(GetDataField(odbcDataReader, marriagePartyMotherFullNameField), logsList, conversionLog)
            mpParentsValidatorMother.setFirstName(GetDataField(odbcDataReader, marriagePartyMotherFirstNameField), logsList, conversionLog)
            mpParentsValidatorMother.setMiddleName(GetDataField(odbcDataReader, marriagePartyMotherMiddleNameField), logsList, conversionLog)
            mpParentsValidatorMother.setLastName(GetDataField(odbcDataReader, marriagePartyMotherLastNameField), logsList, conversionLog)
            mpParentsValidatorMother.setMaidenName(GetDataField(odbcDataReader, marriagePartyMotherMaidenNameField), logsList, conversionLog)

            ' setPOB and setState are the only parent setters that receive the destination
            ' connection.
            mpParentsValidatorMother.setPOB(GetDataField(odbcDataReader, marriagePartyMotherPOBField), sqlDestConnection, logsList, conversionLog)
            mpParentsValidatorMother.setLocation(GetDataField(odbcDataReader, marriagePartyMotherLocationField), logsList, conversionLog)
            mpParentsValidatorMother.setAddress(GetDataField(odbcDataReader, marriagePartyMotherAddressField), logsList, conversionLog)
            mpParentsValidatorMother.setCity(GetDataField(odbcDataReader, marriagePartyMotherCityField), logsList, conversionLog)
            mpParentsValidatorMother.setState(GetDataField(odbcDataReader, marriagePartyMotherStateField), sqlDestConnection, logsList, conversionLog)
            mpParentsValidatorMother.setZip(GetDataField(odbcDataReader, marriagePartyMotherZipField), logsList, conversionLog)

            Dim mpParentMother As New MarriagePartyParent
            mpParentMother = mpParentsValidatorMother.Validate()
            mpParentsList.Add(mpParentMother)

            ' get father information
            Dim mpParentsValidatorFather As New MarriagePartyParentsValidator()

            mpParentsValidatorFather.setPartyID(partyID)
            mpParentsValidatorFather.setType(MarriagePartyParentsValidator.Type.Father)
            mpParentsValidatorFather.setFullName(GetDataField(odbcDataReader, marriagePartyFatherFullNameField), logsList, conversionLog)
            mpParentsValidatorFather.setFirstName(GetDataField(odbcDataReader, marriagePartyFatherFirstNameField), logsList, conversionLog)
            mpParentsValidatorFather.setMiddleName(GetDataField(odbcDataReader, marriagePartyFatherMiddleNameField), logsList, conversionLog)
            mpParentsValidatorFather.setLastName(GetDataField(odbcDataReader, marriagePartyFatherLastNameField), logsList, conversionLog)
            mpParentsValidatorFather.setMaidenName(GetDataField(odbcDataReader, marriagePartyFatherMaidenNameField), logsList, conversionLog)

            mpParentsValidatorFather.setPOB(GetDataField(odbcDataReader, marriagePartyFatherPOBField), sqlDestConnection, logsList, conversionLog)
            mpParentsValidatorFather.setLocation(GetDataField(odbcDataReader, marriagePartyFatherLocationField), logsList, conversionLog)
            mpParentsValidatorFather.setAddress(GetDataField(odbcDataReader, marriagePartyFatherAddressField), logsList, conversionLog)
            mpParentsValidatorFather.setCity(GetDataField(odbcDataReader, marriagePartyFatherCityField), logsList, conversionLog)
            mpParentsValidatorFather.setState(GetDataField(odbcDataReader, marriagePartyFatherStateField), sqlDestConnection, logsList, conversionLog)
            mpParentsValidatorFather.setZip(GetDataField(odbcDataReader, marriagePartyFatherZipField), logsList, conversionLog)

            Dim mpParentFather As New MarriagePartyParent
            mpParentFather = mpParentsValidatorFather.Validate()
            mpParentsList.Add(mpParentFather)

            StoreMarriagePartyParents(mpParentsList)

        Catch ex As Exception

            conversionLog = New ConversionLog() With
            {
              .DocID = docID,
              .DocNumber = docNum,
              .OriginalValue = String.Empty,
              .NewValue = String.Empty,
              .Exception = ex.Message,
              .InnerException = String.Empty,
              .Comment = "Exception occurred writing party parent record",
              .ConversionSection = GlobalMethods.ConversionSections.Parties.ToString(),
              .Type = (GlobalMethods.EventType.Exception).ToString
              }

            logsList.Add(conversionLog)

        End Try

        ' As in ProcessMarriageParties, logs are flushed and the caller's list is emptied after
        ' every call, on success or failure.
        If logsList.Any Then
            StoreConversionLogs(logsList)
            logsList.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Each row of the configured images table goes to ProcessBDImages, together with the
    ''' normalised source folder, the destination resource path and the copy mode chosen on the
    ''' form.
    ''' </summary>
    Public Sub ConvertBirthImages(ByVal conSrc As Object, ByVal sqlDestConnection As SqlConnection)
        Dim srcDataTable As New DataTable
        Dim sqlDestCommand As New SqlCommand
        Dim srcCommand As Object
        Dim copyMoveType As GlobalMethods.CopyOrMoveImage
        Dim adapter As Object

        Dim sSQL As String
        Dim sourceFolder As String
        Dim imageDTable As String = String.Empty
        Dim logsList As New List(Of ConversionLog)

        ' srcCommand and adapter are typed Object so that one code path can drive either the OleDb
        ' or the ODBC provider through late binding; the same radio button later picks the
        ' matching reader type.
        If frmMain.radDb.Checked Then
            srcCommand = New OleDbCommand
            adapter = New OleDbDataAdapter
        Else
            srcCommand = New OdbcCommand
            adapter = New OdbcDataAdapter
        End If

        ' Build a datatable to drop the images into
        imageDTable = imagesTable
        srcCommand.Connection = conSrc
        sqlDestCommand.Connection = sqlDestConnection
        mWarning = False

        'modify source path to include slash so that the file readers work properly
        sourceFolder = frmMain.txtSrcImages.Text & String.Empty
        ' The empty branch leaves a blank path, or one already ending in a backslash, unchanged;
        ' otherwise a backslash is added, so C:\img becomes C:\img\ and file names can be appended
        ' directly.
        If String.IsNullOrEmpty(sourceFolder) OrElse sourceFolder.EndsWith("\") Then

        Else
            sourceFolder += "\"
        End If

        ' Move takes precedence over CopySkip; with neither radio button checked, images are
        ' copied with overwrite.
        If frmMain.radMove.Checked Then
            copyMoveType = GlobalMethods.CopyOrMoveImage.Move
        ElseIf frmMain.radCopySkip.Checked Then
            copyMoveType = GlobalMethods.CopyOrMoveImage.CopySkip
        Else
            copyMoveType = GlobalMethods.CopyOrMoveImage.CopyOverwrite
        End If

        sSQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        sqlDestCommand.CommandText = sSQL
        ' The Options value is the destination root, so a value of D:\res gives D:\res\Images\;
        ' the & operator turns the scalar into text before the suffix is added.
        Dim resourcePath As String = CStr(sqlDestCommand.ExecuteScalar & "\Images\")

        '' this will need to be updated if they start imaging marriage documents
        sSQL = "SELECT * FROM " & imageDTable
        srcCommand.commandText = sSQL
        adapter.SelectCommand = srcCommand
        ' The table is filled only to learn the row count for the progress display; the rows are
        ' read again through a fresh reader below, so the source query runs twice.
        adapter.Fill(srcDataTable)

        Dim rowCount As Integer = srcDataTable.Rows.Count()

        Dim status = New Status(rowCount)
        If frmMain.radDb.Checked Then
            Dim dataReader As OleDbDataReader
            dataReader = srcCommand.executeReader()

            While dataReader.Read()
                ' The status is advanced once per row, so its counter climbs toward the rowCount
                ' passed to its constructor.
                status.incrementCount()
                status.UpdateStatus("Converting Images for Doc " & GetDataField(dataReader, sImageDocumentNumField), False)

                ProcessBDImages(dataReader, sqlDestConnection, sqlDestCommand, sourceFolder, resourcePath, copyMoveType, logsList)

            End While
            dataReader.Close()
        Else
            Dim dataReader As OdbcDataReader
            dataReader = srcCommand.executeReader()

            While dataReader.Read()
                status.incrementCount()
                status.UpdateStatus("Converting Images for Doc " & GetDataField(dataReader, sImageDocumentNumField), False)

                ProcessBDImages(dataReader, sqlDestConnection, sqlDestCommand, sourceFolder, resourcePath, copyMoveType, logsList)

            End While
            dataReader.Close()
        End If

        srcCommand.Dispose()
        sqlDestCommand.Dispose()

    End Sub

    ''' <summary>
    ''' getFileCount must run before the walk, because the Status needs the total file count when it
    ''' is constructed.
    ''' </summary>
    Public Sub SplitImages()
        Dim sourceFolder As String = frmMain.txtSrcImages.Text & String.Empty
        If String.IsNullOrEmpty(sourceFolder) OrElse sourceFolder.EndsWith("\") Then

        Else
            ' A source path not ending in a backslash gets a forward slash appended;
            ' ForEachFileAndFolder relies on the root ending in a separator when it cuts the
            ' relative branch from subfolder paths.
            sourceFolder += "/"
        End If

        Dim destFolder As String = frmMain.txtDestImages.Text & String.Empty
        If String.IsNullOrEmpty(destFolder) OrElse destFolder.EndsWith("\") Then

        Else
            destFolder += "\"
        End If

        ' These module-level counters are shared with getFileCount and are reset so that a second
        ' run does not add to the previous total.
        filesProcessed = 0
        totalFileCount = 0
        getFileCount(sourceFolder)

        Dim status As New Status(totalFileCount)
        ForEachFileAndFolder(sourceFolder, destFolder, sourceFolder, status)
    End Sub

    '' This function is called over and over by using a stack.
    '  It is called once and then first it gets a list of all the folders in the directory, then it calls itself
    '  with every folder as the argument.

    Public Sub getFileCount(ByVal folderBeingProcessed As String)
        ' Checking the cancel box stops the descent at the next folder visited, so the total then
        ' covers only the folders reached so far; each folder's subfolders are counted before its
        ' own files.
        If System.IO.Directory.Exists(folderBeingProcessed) And Not frmMain.CheckBoxCancel.Checked Then
            Try
                ' Only a folder that can't be listed is skipped, here and for its files below.
                Dim directories() As String = Directory.GetDirectories(folderBeingProcessed)
                For Each direc As String In directories
                    getFileCount(direc)
                Next
            Catch ue As UnauthorizedAccessException
                Trace.TraceWarning(ue.Message)
            End Try

            Dim files() As String = {}
            Try
                files = Directory.GetFiles(folderBeingProcessed)
            Catch ue As UnauthorizedAccessException
                Trace.TraceWarning(ue.Message)
            End Try
            For Each sfile As String In files
                If System.IO.File.Exists(sfile) Then
                    ' Every existing file is counted, not only .tif files, matching
                    ' ForEachFileAndFolder, which advances the status for each file before testing
                    ' its extension.
                    totalFileCount += 1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The walk is depth-first: all subfolders are processed before the current folder's own files,
    ''' and status is shared by every recursion level, so progress accumulates across the whole
    ''' tree.
    ''' </summary>
    Public Sub ForEachFileAndFolder(ByVal sSourceFolder As String, ByVal sDestFolder As String, ByVal folderBeingProcessed As String, ByRef status As Status)
        Dim copyMoveType As GlobalMethods.CopyOrMoveImage
        Dim destFolder As String

        If System.IO.Directory.Exists(folderBeingProcessed) And Not frmMain.CheckBoxCancel.Checked Then
            Try
                Dim directories() As String = Directory.GetDirectories(folderBeingProcessed)
                For Each direc As String In directories
                    ForEachFileAndFolder(sSourceFolder, sDestFolder, direc, status)
                Next
            Catch ue As UnauthorizedAccessException
                Trace.TraceWarning(ue.Message)
            End Try

            Dim sCurrentBranch As String = ""
            If sSourceFolder <> folderBeingProcessed Then
                ' sSourceFolder ends with a separator, so this yields the path relative to the
                ' root: C:\src\ and C:\src\a\b give a\b. The root itself gives an empty branch.
                sCurrentBranch = folderBeingProcessed.Substring(Len(sSourceFolder))
            End If

            ' destFolder mirrors the source tree under the destination root and is created even
            ' when the folder holds no .tif files.
            destFolder = sDestFolder + sCurrentBranch

            If Not System.IO.Directory.Exists(destFolder) Then
                System.IO.Directory.CreateDirectory(destFolder)
            End If

            ' The copy mode is reread from the form for each folder; it applies only to
            ' single-page files, because split pages are always moved.
            If frmMain.radMove.Checked Then
                copyMoveType = GlobalMethods.CopyOrMoveImage.Move
            ElseIf frmMain.radCopySkip.Checked Then
                copyMoveType = GlobalMethods.CopyOrMoveImage.CopySkip
            Else
                copyMoveType = GlobalMethods.CopyOrMoveImage.CopyOverwrite
            End If

            Dim files() As String = {}
            Try
                files = Directory.GetFiles(folderBeingProcessed)
            Catch ue As UnauthorizedAccessException
                Trace.TraceWarning(ue.Message)
            End Try
            For Each sFromFile As String In files
                status.incrementCount()
                If System.IO.File.Exists(sFromFile) And sFromFile.ToUpper.EndsWith(".TIF") Then
                    ' copy only .tif files
                    status.UpdateStatus("Splitting Images " & folderBeingProcessed.Substring(Len(frmMain.txtSrcImages.Text)) & " ", True)
                    Dim totalImages As Integer

                    frmMain.WriteLogEntry("processing file ... " & sFromFile.Substring(Len(frmMain.txtSrcImages.Text)))
                    ' Flushing makes the entry reach the log file before the image is opened, so
                    ' it is on disk if the image work that follows throws.
                    mLogFileStreamWriter.Flush()

                    ' The bitmap is opened only to count its pages and is disposed at once,
                    ' releasing its hold on the file before it is split, moved or copied.
                    Dim b As Bitmap = System.Drawing.Image.FromFile(sFromFile)
                    totalImages = b.GetFrameCount(FrameDimension.Page)
                    b.Dispose()

                    ' This strips the directory and then the extension, so C:\src\a\scan.TIF gives
                    ' scan; the .TIF check above guarantees a dot for LastIndexOf to find.
                    Dim fileNam As String = sFromFile.Substring(sFromFile.LastIndexOfAny("\/") + 1)
                    fileNam = fileNam.Substring(0, fileNam.LastIndexOf("."))

                    ' split images here if necessary
                    If totalImages > 1 Then

                        Dim tiffUtil As New ZENRATORImaging.TIFFUtility
                        tiffUtil.SplitMultiPageTiff(sFromFile, fileNam, 1, folderBeingProcessed)

                        ' The loop expects pages named like scan_0001.tif and scan_0002.tif in the
                        ' source folder, so a 3-page file gives three names; each is moved into
                        ' the destination whatever the chosen mode, and the multi-page original is
                        ' not itself passed on.
                        For indx As Integer = 1 To totalImages
                            Dim fileName = fileNam & "_" & indx.ToString.PadLeft(4, "0"c) & ".tif"
                            copySplitImages(folderBeingProcessed & "\" & fileName, destFolder & "\" & fileName, GlobalMethods.CopyOrMoveImage.Move)
                        Next

                    Else
                        ' A single-page file still gets the _0001 suffix, so scan.tif lands as
                        ' scan_0001.tif using the chosen copy mode.
                        Dim fileName = fileNam & "_0001.tif"
                        copySplitImages(sFromFile, destFolder & "\" & fileName, copyMoveType)
                    End If

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens when the source file is missing; each branch except the last catches
    ''' failures and writes a log line, while errors from the final plain copy are not caught here.
    ''' </summary>
    Public Sub copySplitImages(ByVal sourceFile As String, ByVal destFile As String, ByVal copyMoveType As GlobalMethods.CopyOrMoveImage)
        If System.IO.File.Exists(sourceFile) Then
            If copyMoveType = GlobalMethods.CopyOrMoveImage.Move Then
                Try
                    System.IO.File.Move(sourceFile, destFile)
                Catch ex As Exception
                    ' File.Move does not overwrite, so an existing destination ends up here, and
                    ' any other failure gets the same message.
                    frmMain.WriteLogEntry(destFile & " image file already exists")
                End Try
            ElseIf copyMoveType = GlobalMethods.CopyOrMoveImage.CopySkip Then
                Try
                    ' Passing False makes an existing destination throw, which is caught and
                    ' logged, so that file is skipped.
                    System.IO.File.Copy(sourceFile, destFile, False)
                Catch ex As Exception
                    frmMain.WriteLogEntry(destFile & " image file already exists")
                End Try
            ElseIf System.IO.File.Exists(destFile) Then
                Try
                    System.IO.File.Copy(sourceFile, destFile, True)
                Catch ex As Exception
                    frmMain.WriteLogEntry("Overwriting file " & destFile)
                End Try
            Else
                System.IO.File.Copy(sourceFile, destFile, True)
            End If
        End If
    End Sub


End Module
