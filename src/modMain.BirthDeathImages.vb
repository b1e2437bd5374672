' Places the TIFF image of one document row into the image store under the resource path, and
' reads a source brands table row by row. ProcessBDImages looks up the document's department and
' record date to build a dated target folder. It then either splits a multi-page TIFF into
' numbered page files or sends the single file on, and passes each page through an ImagesValidator
' before SetAndMoveImages. New page numbers start one past the pages already recorded for the
' document. ConvertMarksNBrands picks OleDb or ODBC from a form option, counts the rows to size a
' Status, then streams each row to ProcessMarksNBrands.
Option Strict Off
Option Explicit On

Imports System.IO
Imports BrilaLio.ZENRATORImaging
Imports System.Drawing.Imaging
Imports ConversionStorage.Domain

Imports System.Deployment.Application

Partial Module modMain
    ''' <summary>
    ''' Resolves the row's document number to a key and places its image pages. The copy or move
    ''' mode used for a single-frame file is taken from the form's option buttons.
    ''' </summary>
    Sub ProcessBDImages(datareader As Object, sqlConnection As SqlClient.SqlConnection, commandDestination As SqlClient.SqlCommand, srcFolder As String, destFolder As String, copyOrMove As GlobalMethods.CopyOrMoveImage, logs As List(Of ConversionLog))
        Dim copyOrMoveImages As GlobalMethods.CopyOrMoveImage
        Dim RecordDate As Date
        Dim iDeptID As Integer
        Dim img As List(Of ConversionStorage.Domain.Image)
        Dim deptname As String
        Dim imagesPath As String
        Dim srcImagesRoot As String
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sSQL As String
        ' The document of this row of the images table, named by its number as the caller names it.
        Dim sDocIDs() As String = {GetDataField(datareader, sImageDocumentNumField)}
        Dim iDocID As Integer

        sqlCmd.Connection = sqlConnection

        ' Appending String.Empty turns a Nothing text into an empty string before the checks
        ' below.
        srcImagesRoot = frmMain.txtSrcImages.Text & String.Empty
        Dim iAddSlash As Integer

        ' A backslash is added only when the root is non-empty and lacks one, so "C:\Imgs" becomes
        ' "C:\Imgs\" while an empty root stays empty.
        If String.IsNullOrEmpty(srcImagesRoot) OrElse srcImagesRoot.EndsWith("\") Then
            iAddSlash = 0
        Else
            iAddSlash = 1
        End If

        Dim ImportPgName As String
        Dim imgFN As String
        Dim iPageCount As Integer
        Dim sSourceFolder As String
        Dim oTiff As ZENRATORImaging.TIFFUtility
        Dim iFrameCount As Integer
        Dim bmpTemp As Bitmap
        Dim sRelFilepath As String
        Dim iTmpPg As Integer
        Dim pageImageValidator As BrilaLio.ImagesValidator
        Dim pageImage As ConversionStorage.Domain.Image
        Dim sPgFileName As String
        Dim sSingleRelFilepath As String
        Dim singleImageValidator As BrilaLio.ImagesValidator
        Dim singleImage As ConversionStorage.Domain.Image
        Dim sSinglePgFileName As String

        If iAddSlash <> 0 Then srcImagesRoot = srcImagesRoot & "\"

        If frmMain.radMove.Checked Then
            copyOrMoveImages = GlobalMethods.CopyOrMoveImage.Move
        ElseIf frmMain.radCopySkip.Checked Then
            copyOrMoveImages = GlobalMethods.CopyOrMoveImage.CopySkip
        Else
            copyOrMoveImages = GlobalMethods.CopyOrMoveImage.CopyOverwrite
        End If

        sSQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        sqlCmd.CommandText = sSQL
        ' If the query returns no row, the concatenation still yields "\Images\" rather than
        ' raising an error.
        imagesPath = sqlCmd.ExecuteScalar & "\Images\"

        iDocID = GlobalMethods.GetKeyId(sqlConnection, sDocIDs(0))
        sSQL = "SELECT DepartmentID FROM Documents WHERE DocID = @DocID"
        sqlCmd.CommandText = sSQL
        sqlCmd.Parameters.AddWithValue("@DocID", iDocID)

        img = New List(Of ConversionStorage.Domain.Image)

        ' Val of the scalar plus an empty string gives 0 when the document has no department
        ' value, instead of failing the conversion.
        iDeptID = CInt(Val(sqlCmd.ExecuteScalar & ""))

        deptname = GlobalMethods.GetDeptName(sqlConnection, iDeptID)
        RecordDate = GlobalMethods.GetRecordDate(sqlConnection, iDocID)
        ' The escaped backslashes in the format build nested folders, so day 5 of March gives
        ' deptname\year\Mar\05.
        ImportPgName = deptname & "\" & Format(RecordDate, "yyyy\\MMM\\dd")

        ' The array holds one number, so this body runs once per row.
        For Each sDocID In sDocIDs    'for each file copy the corresponding image(s) and import it for the preprocessor

            imgFN = sDocID
            iPageCount = GlobalMethods.GetDocPages(sqlConnection, iDocID)
            imgFN = imgFN & ".TIF"
            ' New pages follow those already stored: a document with 3 pages gets 4 as its first
            ' new page.
            iPageCount = iPageCount + 1
            oTiff = New ZENRATORImaging.TIFFUtility

            sSourceFolder = srcImagesRoot & srcFolder & "\"

            If File.Exists(sSourceFolder & imgFN) Then
                bmpTemp = Bitmap.FromFile(srcImagesRoot & srcFolder & "\" & imgFN)
                ' The bitmap is opened only to count its frames, and it is disposed at once so the
                ' file is not held open while it is split or moved.
                iFrameCount = bmpTemp.GetFrameCount(FrameDimension.Page)
                bmpTemp.Dispose()

                If iFrameCount > 1 Then
                    ' The split starts numbering at iPageCount in the source folder, and the loop
                    ' below looks for page files from that number upward.
                    oTiff.SplitMultiPageTiff(sSourceFolder & imgFN, srcFolder, iPageCount, sSourceFolder)
                    For iTmpPg = iPageCount To iPageCount + (iFrameCount - 1)
                        ' The relative name is the part of srcFolder after its first backslash, or
                        ' all of it when there is none, since IndexOf then returns -1. For
                        ' example, "Births\Box12" and page 4 give "Box12-0004.tif".
                        sRelFilepath = srcFolder.Substring(srcFolder.IndexOf("\") + 1, srcFolder.Length - (srcFolder.IndexOf("\") + 1))
                        sPgFileName = sRelFilepath & "-" & iTmpPg.ToString.PadLeft(4, "0") & ".tif"
                        pageImageValidator = New BrilaLio.ImagesValidator
                        pageImageValidator.setDocID(iDocID)
                        pageImageValidator.setPageNumber(iTmpPg)
                        pageImageValidator.setFileName(sPgFileName)
                        pageImageValidator.setRelativePath(ImportPgName)
                        pageImage = New ConversionStorage.Domain.Image

                        pageImage = pageImageValidator.Validate()
                        ' Each split page is moved whatever mode was chosen, and only when its
                        ' page file exists.
                        If File.Exists(sSourceFolder & sPgFileName) Then SetAndMoveImages(pageImage, sSourceFolder & sPgFileName, imagesPath & ImportPgName, sqlConnection, GlobalMethods.CopyOrMoveImage.Move)
                    Next
                Else
                    sSingleRelFilepath = srcFolder.Substring(srcFolder.IndexOf("\") + 1, srcFolder.Length - (srcFolder.IndexOf("\") + 1))
                    sSinglePgFileName = sSingleRelFilepath & "-" & iPageCount.ToString.PadLeft(4, "0") & ".tif"
                    singleImageValidator = New BrilaLio.ImagesValidator
                    singleImageValidator.setDocID(iDocID)
                    singleImageValidator.setPageNumber(iPageCount)
                    singleImageValidator.setFileName(sSinglePgFileName)
                    singleImageValidator.setRelativePath(ImportPgName)
                    singleImage = New ConversionStorage.Domain.Image

                    singleImage = singleImageValidator.Validate()

                    ' The source is the original .TIF, while the image record passed with it
                    ' carries the numbered page name.
                    SetAndMoveImages(singleImage, sSourceFolder & imgFN, imagesPath & ImportPgName, sqlConnection, copyOrMoveImages)

                End If

            End If
        Next

    End Sub


    ''' <summary>
    ''' Reads every row of the brands table from the source connection and hands each row to
    ''' ProcessMarksNBrands with a shared Status.
    ''' </summary>
    Sub ConvertMarksNBrands(conSrc As Object, sqlDestConnection As SqlClient.SqlConnection)
        Dim sqlDestCMD As SqlClient.SqlCommand
        Dim sqlCommand As Object
        Dim count As Integer
        Dim adoAdapter As Object
        Dim datasetSRC As New DataTable
        sqlDestCMD = New SqlClient.SqlCommand
        Dim logs As List(Of ConversionLog)
        Dim sTableName As String = String.Empty
        logs = New List(Of ConversionLog)
        Dim sSelect As String
        Dim st As Status
        Dim RowsCount As Integer
        Dim oleReader As OleDb.OleDbDataReader
        Dim odbcReader As Odbc.OdbcDataReader

        ' radDb selects OleDb and anything else selects ODBC. Late binding through Object lets the
        ' same calls below serve both providers.
        If frmMain.radDb.Checked = True Then
            sqlCommand = New OleDb.OleDbCommand
            adoAdapter = New OleDb.OleDbDataAdapter
        Else
            sqlCommand = New Odbc.OdbcCommand
            adoAdapter = New Odbc.OdbcDataAdapter
        End If

        sTableName = brandsTable

        sqlCommand.Connection = conSrc
        sqlDestCMD.Connection = sqlDestConnection
        count = 0
        RowsCount = 0
        sSelect = "SELECT * FROM " & sTableName

        sqlCommand.CommandText = sSelect

        adoAdapter.SelectCommand = sqlCommand
        ' The fill serves only to count rows for the Status total, and the rows are read again
        ' through a reader below.
        adoAdapter.Fill(datasetSRC)
        RowsCount = datasetSRC.Rows.Count
        st = New Status(RowsCount)

        If frmMain.radDb.Checked = True Then
            oleReader = sqlCommand.executeReader()
            While oleReader.Read
                ' The count is raised before each row is processed, so the row in progress is
                ' already counted.
                st.incrementCount()
                ProcessMarksNBrands(oleReader, sqlDestConnection, st, Nothing)
            End While
            oleReader.Close()
        Else
            odbcReader = sqlCommand.executeReader()
            While odbcReader.Read
                st.incrementCount()
                ProcessMarksNBrands(odbcReader, sqlDestConnection, st, logs)
            End While
            odbcReader.Close()
        End If

        sqlCommand.Dispose()
        sqlDestCMD.Dispose()
    End Sub

End Module
