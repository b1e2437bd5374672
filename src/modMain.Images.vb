' Converts document images listed in a source image control table into the destination SQL Server
' store. ConvertImages reads each control row through an ODBC reader, looks up the destination
' DocID and passes the row to ProcessImages. ProcessImages works out which TIFF files belong to
' the document, either from the row's file name field or from its volume and page, and builds a
' validated Image for each page file it finds. Each validated image goes to SetAndMoveImages,
' which moves or copies the file in the chosen mode and records the image row only if that page is
' not already stored. Conversion logs are stored and cleared after every document.
Imports BrilaLio.GlobalMethods
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Partial Module modMain

    ''' <summary>
    ''' conSrc is assigned to ODBC commands, so it must be an open ODBC connection.
    ''' sqlDestConnection must already be open because scalar queries run on it straight away.
    ''' </summary>
    Public Sub ConvertImages(ByVal conSrc As Object, ByVal sqlDestConnection As SqlConnection)

        Dim dtDataTable As New DataTable
        Dim sqlWorkCmd As New SqlCommand
        Dim cmdCounter As Object
        Dim cmdSrc As Object
        Dim adapterSrc As Object
        Dim imagesControlTable As String = String.Empty
        Dim deptList = frmMain.cboDeptImageList.Text
        Dim sSQL As String
        Dim status As Status
        Dim recordCount, iImageCounterDocNums As Integer
        Dim conversionLogs As New List(Of ConversionLog)

        iImageCounterDocNums = 0

        ' The source commands are declared As Object, so their members are late-bound at run time.
        cmdCounter = New OdbcCommand
        cmdSrc = New OdbcCommand
        adapterSrc = New OdbcDataAdapter

        'set database values equal to connection values 
        cmdCounter.Connection = conSrc ' database connection
        cmdSrc.Connection = conSrc ' DB connection for source database

        sqlWorkCmd.Connection = sqlDestConnection
        mWarning = False

        'check last character of image folder for backslash -- add one if necessary
        Dim docImageFolder As String = frmMain.txtDestImages.Text + String.Empty

        ' A trailing backslash is added only to a non-empty folder. For example, "D:\Img" becomes
        ' "D:\Img\", while an empty value stays empty and the source path becomes just
        ' realPropertySourceImageFolder.
        If Not String.IsNullOrEmpty(docImageFolder) AndAlso Not docImageFolder.EndsWith("\") Then
            docImageFolder += "\"
        End If

        Dim destinationPath As String, copyMoveType As CopyOrMoveImage

        ' Move is used when radMove is checked and CopySkip when radCopySkip is checked. Any other
        ' state falls through to CopyOverwrite.
        If frmMain.radMove.Checked Then
            copyMoveType = CopyOrMoveImage.Move
        ElseIf frmMain.radCopySkip.Checked Then
            copyMoveType = CopyOrMoveImage.CopySkip
        Else
            copyMoveType = CopyOrMoveImage.CopyOverwrite
        End If

        'write the image control query
        sSQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        sqlWorkCmd.CommandText = sSQL

        ' The destination root is the resource_path option plus "\Images\". If the option row is
        ' missing, ExecuteScalar returns Nothing, which concatenates as empty, giving just
        ' "\Images\".
        destinationPath = CType(sqlWorkCmd.ExecuteScalar & "\Images\", String)

        imagesControlTable = imagesTable

        'write the query
        sSQL = "SELECT * FROM " & imagesControlTable

        cmdSrc.CommandText = sSQL

        ' recordCount only sizes the progress Status. The DataTable branch loads every row just to
        ' count them, and the rows are then read a second time through the reader. A
        ' CommandTimeout of 0 removes the time limit for that fill.
        If Deployment.Application.ApplicationDeployment.IsNetworkDeployed = True Or
           frmMain.chkDataTable.Checked = False Then

            sSQL = "SELECT COUNT(*) FROM " & imagesControlTable
            cmdCounter.CommandText = sSQL

            ' Val of an empty string is 0, so a Nothing count gives a zero total rather than an
            ' error.
            recordCount = Val(cmdCounter.ExecuteScalar & "")

        Else

            'turn datatable into data adapter
            adapterSrc.SelectCommand = cmdSrc
            adapterSrc.SelectCommand.CommandTimeout = 0

            adapterSrc.Fill(dtDataTable)
            recordCount = dtDataTable.Rows.Count

        End If

        status = New Status(recordCount)
        Dim dr As OdbcDataReader = cmdSrc.executeReader

        'read image control table
        While dr.Read = True And frmMain.CheckBoxCancel.Checked = False

            status.incrementCount() ' there should be a record here
            status.UpdateStatus("Converting Images for Doc " & GetDataField(dr, sImageDocumentNumField), False)

            Dim sImageFileName As String = GetDataField(dr, sImageFileNameField)
            Dim sDocNum As String = GetDataField(dr, sImageDocumentNumField)
            ' GetKeyId maps the source document number to a destination DocID. ProcessImages skips
            ' all image work unless the result is positive.
            Dim iDocID As Integer = GetKeyId(sqlDestConnection, sDocNum)

            ProcessImages(iDocID, sDocNum, dr, sImageFileName,
                          sqlDestConnection, sqlWorkCmd, docImageFolder + realPropertySourceImageFolder,
                          destinationPath, copyMoveType, conversionLogs)

        End While

        ' Only the reader and commands are released here. Both connections stay open for the
        ' caller.
        dr.Close()
        cmdSrc.Dispose()
        sqlWorkCmd.Dispose()
    End Sub
    ''' <summary>
    ''' The file-name branch joins "!"-separated names into sImageFile, and the volume/page branch
    ''' may append further pages the same way. The loop at the end then handles every "!"-separated
    ''' name, and any exception ends this document but still reaches the log flush.
    ''' </summary>
    Public Sub ProcessImages(ByVal iDocID As Integer, ByVal sDocNum As String, dataReader As Object, ByVal imageFileName As String,
                                 ByVal sqlDestConnection As SqlConnection, ByVal cmdDest As SqlCommand, ByVal srcPath As String,
                             ByVal destPath As String, copyMoveType As CopyOrMoveImage, logsList As List(Of ConversionLog))
        Dim sImageFullPath As String
        Dim iPages As Integer

        Dim sSqlStmnt As String = String.Empty

        ' log carries the DocID and number for File_Not_Found entries and is filled only when
        ' iDocID is positive.
        Dim log As New ConversionLog
        Dim imagesValidator As New ImagesValidator
        Dim imagesList As New List(Of Image)
        Dim bIsTaxDocument As Boolean = False

        ' Any exception in this block ends work on the current document at that point and is
        ' logged for it. For example, CDate fails on a record date that is not a date.
        Try
            sImageFullPath = String.Empty
            Dim propertyType As String = ""
            Dim sDocVolume As String
            Dim sDocPage As String
            'setup the book and volume information

            sDocVolume = GetDataField(dataReader, docVolField)
            sDocPage = GetDataField(dataReader, docPageField)

            If iDocID > 0 Then
                log.DocID = iDocID
                log.DocNumber = sDocNum
                log.ConversionSection = ConversionSections.Images.ToString
                imagesValidator.setDocID(iDocID)

                Dim sImageFile As String = ""

                Dim arrImageFiles() As String = Nothing

                'check for image file reference and try to open
                If Not String.IsNullOrEmpty(imageFileName) Then

                    ' In file-name mode the folder is srcPath\docNum\.
                    sImageFullPath = srcPath + "\" + sDocNum + "\"

                    Dim sBang As String = ""
                    Dim sImageFile2 As String

                    'if image file has "!" in name then split string and try to open second file
                    If (imageFileName.Contains("!")) Then
                        ' Each part gets "_0001.tif", and the parts are rejoined with "!". For
                        ' example, "A!B" becomes "A_0001.tif!B_0001.tif".
                        arrImageFiles = imageFileName.Split("!"c)

                        'for each imageFile in arrImageFiles
                        For Each sImageFile2 In arrImageFiles
                            'create a file path
                            sImageFile = sImageFile & sBang & sImageFile2 & "_0001.tif"
                            sBang = "!"
                        Next
                    Else
                        sImageFile = imageFileName & "_0001.tif" ' original line of code
                    End If

                    'if image file doesn't exist try another path name
                    If Not File.Exists(sImageFullPath + sImageFile) Then

                        'try using history image folder rather than the real property folder
                        If srcPath.Contains("OPRS") Then

                            'but first preserve the path srcPath for comparison
                            Dim originalSrcPath As String = srcPath
                            ' The history fallback applies only to paths containing "OPRS". It
                            ' swaps the real-property folder for the history folder and adds the
                            ' book field as a subfolder, giving history\book\docNum\. If that also
                            ' fails, srcPath is restored, but sImageFullPath keeps the history
                            ' folder for the checks that follow.
                            srcPath = srcPath.Replace(realPropertySourceImageFolder, historySourceImageFolder)

                            propertyType = GlobalMethods.GetDataField(dataReader, docBookField)

                            'add zone folder to PropImageFolder
                            sImageFullPath = srcPath + "\" + propertyType + "\" + sDocNum + "\"

                            If Not File.Exists(sImageFullPath + sImageFile) Then
                                'reset image folder to original setting if it let us down on two tries
                                srcPath = originalSrcPath
                            End If

                        End If

                    End If

                Else

                    'if not image file name, then try to link by looking for appropriate file from scratch
                    Dim numPages As String = "1"

                    If srcPath.Contains("OPRS") Then
                        Try
                            ' The book and page count are read only for OPRS paths. Any failure
                            ' while reading them leaves numPages at "1".
                            propertyType = GlobalMethods.GetDataField(dataReader, docBookField)
                            numPages = GlobalMethods.GetDataField(dataReader, pagesField)
                        Catch ex As Exception
                            numPages = "1"
                        End Try
                    End If


                    ' This flag marks volume/page mode, so that missing files are written to the
                    ' text log instead of being added as conversion log entries.
                    bIsTaxDocument = True

                    ' For example, volume "12" and page "7" give the folder "0012\" and the first
                    ' file "00120007_0001.tif".
                    sDocVolume = sDocVolume.PadLeft(4, "0"c)
                    sDocPage = sDocPage.PadLeft(4, "0"c)

                    sImageFullPath = srcPath + "\" + sDocVolume + "\"
                    sImageFile = sDocVolume + sDocPage + "_0001.tif"

                    ' Additional pages are listed only when the first page file exists.
                    If File.Exists(sImageFullPath + sImageFile) Then
                        'JIRA THEM-333
                        'Add the code to multiple pages
                        frmMain.WriteLogEntry("No Image File Name (ImageKey) for Doc#: " & sDocNum & " Linking by Vol/Page Book/Vol/Page: " & propertyType & "/" & sDocVolume & "/" & sDocPage)

                        If String.IsNullOrEmpty(numPages) Then
                            frmMain.WriteLogEntry("    Num Pages has no value: " + numPages)
                        End If

                        Dim intPages As Integer = 1 'number of pages for this document

                        If IsNumeric(numPages) Then
                            Try
                                intPages = Val(numPages) 'number of pages for this iDocID value
                                Dim intNumPage As Integer = 0 'page counter from VolPage Table
                                If intPages > 1 Then
                                    Try
                                        Dim strCurrentPage As String = ""

                                        'create the image name
                                        intNumPage = Val(sDocPage) 'set Page number before creating the page number
                                        ' With page "0007" and numPages "3", i runs from 8 to 9,
                                        ' and sImageFile becomes
                                        ' "00120007_0001.tif!00120008_0001.tif!00120009_0001.tif".
                                        For i = intNumPage + 1 To intNumPage + intPages - 1 'only get images for pages after the first page.
                                            strCurrentPage = i.ToString
                                            strCurrentPage = strCurrentPage.PadLeft(4, "0"c)
                                            sImageFile += "!" + sDocVolume + strCurrentPage + "_0001.tif" 'variable is filled with full image path and file name
                                        Next
                                    Catch ex As Exception
                                        frmMain.WriteLogEntry("    Page not Numeric Page: " + sDocPage)
                                    End Try
                                End If
                            Catch ex As Exception
                                frmMain.WriteLogEntry("    NumPages not Numeric NunPages: " + numPages)
                            End Try
                        Else
                            frmMain.WriteLogEntry("    NumPages not Numeric NunPages: " + numPages)
                        End If

                        ' Flushes mLogFileStreamWriter so that buffered log text is written out
                        ' after this document's entries.
                        mLogFileStreamWriter.Flush()
                    End If
                End If

                'test whether image file(s) exist in directory
                Dim sImageFileVar() As String = sImageFile.Split("!"c)

                ' Each "!"-separated name is checked in sImageFullPath. Each one that exists
                ' triggers its own wildcard search for page files.
                For Each sFile In sImageFileVar
                    If File.Exists(sImageFullPath + sFile) Then
                        sImageFile = sFile 'change
                        ' get destination department name
                        sSqlStmnt = "SELECT DepartmentID FROM Documents WHERE DocID = " & iDocID
                        cmdDest.CommandText = sSqlStmnt
                        ' Val of an empty result gives department ID 0 when the document row has
                        ' no DepartmentID.
                        Dim iDeptId As Integer = Val(cmdDest.ExecuteScalar & "")
                        Dim sdeptName As String = GetDeptName(sqlDestConnection, iDeptId)

                        'set the destination path
                        Dim sDestPath As String = sdeptName + "\" + Format(CDate(GetRecordDate(sqlDestConnection, iDocID)), "yyyy\\MMM\\dd")

                        ' Everything from the first "_" onward is replaced with "_*.tif", so all
                        ' page files sharing the base name are found. For example,
                        ' "00120007_0001.tif" becomes "00120007_*.tif", while "A_B_0001.tif"
                        ' becomes "A_*.tif".
                        sImageFile = sImageFile.Substring(0, sImageFile.IndexOf("_")) + "_*.tif"
                        Dim pagesFilesList() As String = Directory.GetFiles(sImageFullPath, sImageFile)
                        Dim currentFile As String = ""

                        ' Page numbers continue from the destination's current page count. For
                        ' example, a document with 2 pages and two files found produces
                        ' docNum_0003.tif and docNum_0004.tif.
                        iPages = GetDocPages(sqlDestConnection, iDocID)

                        If pagesFilesList.Length > 0 Then

                            For Each currentFile In pagesFilesList
                                'JIRA THEM-333
                                'Manage for multiple files
                                'check file's existence
                                If Not File.Exists(currentFile) Then
                                    Continue For
                                End If

                                'increment page count 
                                iPages = iPages + 1

                                'JIRA THEM-333
                                'Create Image Name
                                Dim imageName As String = sDocNum + "_" + iPages.ToString().PadLeft(4, "0"c) + ".tif"

                                ' A fresh validator is built for each page. When Validate returns
                                ' Nothing, that file is neither moved nor stored.
                                imagesValidator = New ImagesValidator()
                                imagesValidator.setDocID(iDocID)
                                imagesValidator.setFileName(imageName)
                                imagesValidator.setPageNumber(iPages)
                                imagesValidator.setRelativePath(sDestPath)

                                Dim newImage As Image = New Image()
                                newImage = imagesValidator.Validate()

                                If Not IsNothing(newImage) Then
                                    ' The target directory is the resource root plus the relative
                                    ' path. destPath already ends in "\Images\".
                                    SetAndMoveImages(newImage, currentFile, destPath & sDestPath, sqlDestConnection, copyMoveType)
                                End If

                            Next
                        End If
                    Else
                        ' Missing files are reported only when the application is network
                        ' deployed. Otherwise they pass silently.
                        If Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
                            If bIsTaxDocument Then
                                'JIRA THEM-333 add the images for tax image
                                frmMain.WriteLogEntry("No Image File Name (ImageKey) for Doc#: " & sDocNum & " Linking by Vol/Page Book/Vol/Page: " & propertyType & "/" & sDocVolume & "/" & sDocPage)
                            Else
                                Call logsList.Add(ConversionLogWriter.CreateLogEntry(log, "Missing image File", Nothing, sImageFullPath,
                                    sImageFile, GlobalMethods.EventType.File_Not_Found))
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' The exception message and any inner message are logged against this DocID and
            ' number.
            logsList.Add(ConversionLogWriter.CreateLogEntry(iDocID, sDocNum, ConversionSections.Images, "Exception occurred processing images", ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message), String.Empty, String.Empty, EventType.Exception))
        End Try

        ' Storing and clearing after each document keeps the shared list from carrying entries
        ' into the next call.
        If logsList.Any() Then
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Creates the target directory when needed and does nothing when the source file is missing.
    ''' Move and CopySkip failures are written to the text log, and the database step still runs
    ''' afterward.
    ''' </summary>
    Public Sub SetAndMoveImages(image As Image, srcPathFile As String, destPath As String, sqlDestConnection As SqlConnection, copyMoveType As CopyOrMoveImage)
        Dim iDocID As Integer = image.DocID, iPage As Integer

        Dim sRelativePath As String = image.RelativePath

        iPage = image.PageNumber

        Dim sImageFile As String = image.FileName

        'check for existance of destination path
        If Not Directory.Exists(destPath) Then Directory.CreateDirectory(destPath)

        If File.Exists(srcPathFile) Then
            If copyMoveType = CopyOrMoveImage.Move Then
                Try
                    File.Move(srcPathFile, destPath + "\" + sImageFile)
                Catch ex As Exception
                    frmMain.WriteLogEntry(sImageFile + " image file already exists")
                End Try

            ElseIf copyMoveType = CopyOrMoveImage.CopySkip Then
                Try
                    File.Copy(srcPathFile, destPath + "\" + sImageFile, False)
                Catch ex As Exception
                    frmMain.WriteLogEntry(sImageFile + " image file already exists")
                End Try
            Else
                ' In CopyOverwrite, a failed copy over an existing target is logged. A failed copy
                ' to a new target is not caught here and goes up to the caller.
                If File.Exists(destPath + "\" + sImageFile) Then
                    Try
                        File.Copy(srcPathFile, destPath + "\" + sImageFile, True)
                    Catch ex As Exception
                        frmMain.WriteLogEntry("Overwriting file " + sImageFile)
                    End Try
                Else
                    File.Copy(srcPathFile, destPath + "\" + sImageFile, True)
                End If

            End If

            ' The row is stored and the page count updated only when no image exists for this
            ' DocID and page. A rerun may copy the file again but does not add a second row.
            If Not ImageExists(sqlDestConnection, iDocID, iPage) Then
                Call Images.StoreImage(image)
                Call UpdateDocPages(sqlDestConnection, iDocID, GetDocPages(sqlDestConnection, iDocID))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Source files are named by an eight-digit running number starting at srcFileVal, and the next
    ''' record in the list uses the next number. For example, 41 gives 00000041.tif, 00000042.tif
    ''' and so on. srcPath is concatenated directly, so it must end with a separator.
    ''' </summary>
    Public Sub SetAndMoveImages(imagesList As List(Of Image), srcFileVal As Integer, srcPath As String, destPath As String, sqlDestConnection As SqlConnection, copyMoveType As CopyOrMoveImage)
        Dim iDocID As Integer, iPage As Integer
        Dim sImageFile As String


        ' The counter starts one below srcFileVal because it is incremented before first use.
        Dim thisFile As Integer = srcFileVal - 1

        For Each image As Image In imagesList
            thisFile += 1

            Dim filePrefix = thisFile.ToString.PadLeft(8, "0"c)

            Dim srcImgFile = filePrefix + ".tif"

            iDocID = image.DocID

            Dim sRelativePath As String = image.RelativePath

            iPage = image.PageNumber

            sImageFile = image.FileName

            'check for existance of destination path
            If Not Directory.Exists(destPath) Then Directory.CreateDirectory(destPath)

            ' A missing source file is skipped silently, and the running number still advances for
            ' the next image.
            If File.Exists(srcPath + srcImgFile) Then
                If copyMoveType = CopyOrMoveImage.Move Then
                    Try
                        File.Move(srcPath + srcImgFile, destPath + "\" + sImageFile)
                    Catch ex As Exception
                        frmMain.WriteLogEntry(sImageFile + " image file already exists")
                    End Try

                ElseIf copyMoveType = CopyOrMoveImage.CopySkip Then
                    Try
                        File.Copy(srcPath + srcImgFile, destPath + "\" + sImageFile, False)
                    Catch ex As Exception
                        frmMain.WriteLogEntry(sImageFile + " image file already exists")
                    End Try
                Else
                    If File.Exists(destPath + "\" + sImageFile) Then
                        Try
                            File.Copy(srcPath + srcImgFile, destPath + "\" + sImageFile, True)
                        Catch ex As Exception
                            frmMain.WriteLogEntry("Overwriting file " + sImageFile)
                        End Try
                    Else
                        File.Copy(srcPath + srcImgFile, destPath + "\" + sImageFile, True)
                    End If

                End If

                ' As in the single-image overload, storing is guarded by ImageExists, and the page
                ' count is rewritten from GetDocPages after each store.
                If Not ImageExists(sqlDestConnection, iDocID, iPage) Then
                    Call Images.StoreImage(image)
                    Call UpdateDocPages(sqlDestConnection, iDocID, GetDocPages(sqlDestConnection, iDocID))
                End If
            End If
        Next
    End Sub

End Module
